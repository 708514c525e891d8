''' <summary>A copper trace on a layer, and the vias it connects to.</summary>
<Serializable>
Public Class clsTrace
    Inherits clsBaseComponent

    Public Vias As clsVia() = New clsVia() {}

    ''' <summary>Connects ViaIn to this trace. Unless AllowDuplicate is True, a via at a position already
    ''' connected (compared rounded to Decimals places) is not added again.</summary>
    Public Sub AddVia(ByVal ViaIn As clsVia, ByVal AllowDuplicate As Boolean, Optional ByVal Decimals As Integer = 6)
        If ViaIn Is Nothing Then Exit Sub
        If Not AllowDuplicate Then
            For Each objVia As clsVia In Vias
                If objVia Is ViaIn Then Exit Sub
                If Math.Round(objVia.Xpos, Decimals) = Math.Round(ViaIn.Xpos, Decimals) AndAlso
                   Math.Round(objVia.Ypos, Decimals) = Math.Round(ViaIn.Ypos, Decimals) Then Exit Sub
            Next
        End If
        ReDim Preserve Vias(Vias.Length)
        Vias(Vias.Length - 1) = ViaIn
    End Sub

    ''' <summary>The connected vias are shared with the source (they are the board's vias); the list itself
    ''' is copied.</summary>
    Protected Overrides Sub CopyOwnedState()
        MyBase.CopyOwnedState()
        Vias = CType(Vias.Clone(), clsVia())
    End Sub

    Public Shadows Function CopyOf() As clsTrace
        Return CType(MyBase.CopyOf(), clsTrace)
    End Function

End Class
