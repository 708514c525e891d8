''' <summary>
''' One layer of the board stack: its kind, name, height and the z range it takes, and the traces,
''' pads and filled areas that lie on it.
''' </summary>
<Serializable>
Public Class clsLayer

    ''' <summary>Kind of a layer.</summary>
    Public Enum layerType
        Undefined = 0
        Board = 1
        Conductor = 2
        Dielectric = 3
        SOLDERMASK = 4
        SilkScreen = 5
        SURFACE = 6
        PTH = 7
        SMD = 8
        SD = 9
        BOTH_PLANE = 10
        enMCAD = 11

        letBoard = Board
        cwBoardLayer = Board
        cuWorksBoard = Board
        CONDUCTIVE = Conductor
        ltConductive = Conductor
        enm_CONDUCTOR = Conductor
        cwCopperLayer = Conductor
        Signal = Conductor
        LAYERTYPE_ROUTING = Conductor
        INSULATOR = Dielectric
        LAYERTYPE_DIELECTRIC = Dielectric
        enm_DIELECTRIC = Dielectric
        layerTypeDielectric = Dielectric
        ltDielectric = Dielectric
        core = Dielectric
        Substrate_Layer = Dielectric
        eTypeSolderMaskLayer = SOLDERMASK
        eTypeSilkScreenLayer = SilkScreen
        Surface_Layer = SURFACE
        ecaOther = Undefined
    End Enum

    Public name As String = ""
    Public type As layerType = layerType.Undefined
    ''' <summary>Thickness of the layer.</summary>
    Public height As Double
    ''' <summary>Position of the layer in the stack, counted from 1.</summary>
    Public number As Integer
    Public visible As Boolean = True
    ''' <summary>Lowest and highest z of the layer.</summary>
    Public lowerBound As Double
    Public upperBound As Double
    ''' <summary>Name of the layer in an IDX file.</summary>
    Public idxName As String = ""
    Public Identifier As String = ""
    Public conductivePercentage As Double
    ''' <summary>First and last layer of the stack that this layer spans (for a span layer).</summary>
    Public zMinLayer As Integer
    Public zMaxLayer As Integer
    Public Changed As Boolean

    Public Traces As clsTrace() = New clsTrace() {}
    Public Pads As clsPad() = New clsPad() {}
    Public FilledAreas As clsFilledArea() = New clsFilledArea() {}

    Public ReadOnly Property nTraces() As Integer
        Get
            Return If(Traces Is Nothing, 0, Traces.Length)
        End Get
    End Property

    Public ReadOnly Property nPads() As Integer
        Get
            Return If(Pads Is Nothing, 0, Pads.Length)
        End Get
    End Property

    Public ReadOnly Property nFilledAreas() As Integer
        Get
            Return If(FilledAreas Is Nothing, 0, FilledAreas.Length)
        End Get
    End Property

    Public Sub AddExistingTrace(ByVal TraceIn As clsTrace)
        Append(Traces, TraceIn)
    End Sub

    Public Sub AddExistingPad(ByVal PadIn As clsPad)
        Append(Pads, PadIn)
    End Sub

    Public Sub AddExistingFilledArea(ByVal AreaIn As clsFilledArea)
        Append(FilledAreas, AreaIn)
    End Sub

    ''' <summary>A copy that shares no state with this layer (the entities on it are copied too).</summary>
    Public Function CopyOf() As clsLayer
        Dim objCopy As clsLayer = CType(Me.MemberwiseClone(), clsLayer)
        objCopy.Traces = New clsTrace() {}
        objCopy.Pads = New clsPad() {}
        objCopy.FilledAreas = New clsFilledArea() {}
        For i As Integer = 0 To nTraces - 1
            objCopy.AddExistingTrace(CType(Traces(i).CopyOf(), clsTrace))
        Next
        For i As Integer = 0 To nPads - 1
            objCopy.AddExistingPad(CType(Pads(i).CopyOf(), clsPad))
        Next
        For i As Integer = 0 To nFilledAreas - 1
            objCopy.AddExistingFilledArea(CType(FilledAreas(i).CopyOf(), clsFilledArea))
        Next
        Return objCopy
    End Function

End Class
