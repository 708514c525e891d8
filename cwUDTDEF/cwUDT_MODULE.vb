''' <summary>Helpers shared by the board model.</summary>
Public Module cwUDT_MODULE

    ''' <summary>Change marks the compare gives instances and the board (see clsCWCompare).</summary>
    Public Const CW_CH_ADDED As clsInstance.InstanceChanged = clsInstance.InstanceChanged.ADDED
    Public Const CW_CH_DELETED As clsInstance.InstanceChanged = clsInstance.InstanceChanged.Deleted
    Public Const CW_CH_MOVED As clsInstance.InstanceChanged = clsInstance.InstanceChanged.MOVED
    Public Const CW_CH_SHAPE As clsInstance.InstanceChanged = clsInstance.InstanceChanged.Shape
    Public Const CW_CH_HEIGHT As clsInstance.InstanceChanged = clsInstance.InstanceChanged.HeightChanged
    ''' <summary>Adds an item at the end of an array, making the array when there is none.</summary>
    Friend Sub Append(Of T)(ByRef ArrayIn As T(), ByVal ItemIn As T)
        If ArrayIn Is Nothing Then ArrayIn = New T() {}
        ReDim Preserve ArrayIn(ArrayIn.Length)
        ArrayIn(ArrayIn.Length - 1) = ItemIn
    End Sub

    ''' <summary>Removes the item at an index from an array.</summary>
    Friend Sub RemoveAt(Of T)(ByRef ArrayIn As T(), ByVal IndexIn As Integer)
        If ArrayIn Is Nothing OrElse IndexIn < 0 OrElse IndexIn >= ArrayIn.Length Then Exit Sub
        Dim lst As New List(Of T)(ArrayIn)
        lst.RemoveAt(IndexIn)
        ArrayIn = lst.ToArray()
    End Sub

End Module
