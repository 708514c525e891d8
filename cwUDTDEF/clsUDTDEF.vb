''' <summary>
''' One ECAD design: its boards and its layer stack, with the header data of the file it came from.
''' </summary>
<Serializable>
Public Class clsUDTDEF

    Public Boards As clsBoard() = New clsBoard() {}
    Public Layers As clsLayer() = New clsLayer() {}
    Public CreationDate As String = ""

    Public ReadOnly Property nBoards() As Integer
        Get
            Return If(Boards Is Nothing, 0, Boards.Length)
        End Get
    End Property

    ''' <summary>Number of layers; setting it resizes the stack, keeping the layers that fit.</summary>
    Public Property nLayers() As Integer
        Get
            Return If(Layers Is Nothing, 0, Layers.Length)
        End Get
        Set(ByVal value As Integer)
            If Layers Is Nothing Then Layers = New clsLayer() {}
            If value < 0 Then value = 0
            ReDim Preserve Layers(value - 1)
        End Set
    End Property

    Public Function AddBoard() As clsBoard
        Dim objBoard As New clsBoard
        AddExistingBoard(objBoard)
        Return objBoard
    End Function

    Public Sub AddExistingBoard(ByRef BoardIn As clsBoard)
        BoardIn.parentobjECAD = Me
        Append(Boards, BoardIn)
    End Sub

    ''' <summary>Adds a layer at the top of the stack.</summary>
    Public Function AddLayer() As clsLayer
        Dim objLayer As New clsLayer
        Append(Layers, objLayer)
        objLayer.number = Layers.Length
        Return objLayer
    End Function

    ''' <summary>Inserts a layer where its lower bound puts it in the stack (the stack runs from
    ''' the lowest layer up).</summary>
    Public Sub AddLayerAtHeight(ByVal LayerIn As clsLayer)
        Dim lst As New List(Of clsLayer)(If(Layers, New clsLayer() {}))
        Dim pos As Integer = lst.Count
        For i As Integer = 0 To lst.Count - 1
            If lst(i) IsNot Nothing AndAlso LayerIn.lowerBound < lst(i).lowerBound Then
                pos = i
                Exit For
            End If
        Next
        lst.Insert(pos, LayerIn)
        Layers = lst.ToArray()
        For i As Integer = 0 To Layers.Length - 1
            If Layers(i) IsNot Nothing Then Layers(i).number = i + 1
        Next
    End Sub

    ''' <summary>Lowest z of a layer: its lower bound, or the heights of the layers below it added up
    ''' when no bounds are set.</summary>
    Public Function LayerZmin(ByVal LayerIndex As Integer) As Double
        If LayerIndex < 0 OrElse LayerIndex >= nLayers Then Return 0
        Dim objLayer As clsLayer = Layers(LayerIndex)
        If objLayer.upperBound > objLayer.lowerBound Then Return objLayer.lowerBound
        Dim z As Double = 0
        For i As Integer = 0 To LayerIndex - 1
            z += Layers(i).height
        Next
        Return z
    End Function

    ''' <summary>Highest z of a layer.</summary>
    Public Function LayerZmax(ByVal LayerIndex As Integer) As Double
        If LayerIndex < 0 OrElse LayerIndex >= nLayers Then Return 0
        Dim objLayer As clsLayer = Layers(LayerIndex)
        If objLayer.upperBound > objLayer.lowerBound Then Return objLayer.upperBound
        Return LayerZmin(LayerIndex) + objLayer.height
    End Function

    Public Function nVisibleLayers() As Integer
        Dim n As Integer = 0
        For i As Integer = 0 To nLayers - 1
            If Layers(i) IsNot Nothing AndAlso Layers(i).visible Then n += 1
        Next
        Return n
    End Function

    Public Sub ShowAllLayers(ByVal Show As Boolean)
        For i As Integer = 0 To nLayers - 1
            If Layers(i) IsNot Nothing Then Layers(i).visible = Show
        Next
    End Sub

    ''' <summary>A copy of the design that shares no state with this one.</summary>
    Public Function CopyOf() As clsUDTDEF
        Dim objCopy As clsUDTDEF = CType(Me.MemberwiseClone(), clsUDTDEF)
        objCopy.Boards = New clsBoard() {}
        objCopy.Layers = New clsLayer() {}
        For i As Integer = 0 To nLayers - 1
            Append(objCopy.Layers, If(Layers(i) Is Nothing, Nothing, Layers(i).CopyOf()))
        Next
        For i As Integer = 0 To nBoards - 1
            If Boards(i) Is Nothing Then
                Append(objCopy.Boards, Nothing)
            Else
                Dim objBoard As clsBoard = Boards(i).CopyOf()
                objCopy.AddExistingBoard(objBoard)
            End If
        Next
        Return objCopy
    End Function

End Class
