''' <summary>One closed or open outline (line segments and arcs) extruded between zMin and zMax.</summary>
<Serializable>
Public Class clsExtrusion

    ''' <summary>What the extrusion does to the model.</summary>
    Public Enum enmExtrudeType
        Extrude = 0
        Extruded = Extrude
        Extrusion = Extrude
        ADD = Extrude
        Add_Material = Extrude
        etNormal = Extrude
        etStandard = Extrude
        extrExtrudeStandard = Extrude
        cwBaseExtrusion = Extrude
        enm_Extrude = Extrude
        emExtruType_Blind = Extrude
        Primitive = Extrude
        ABSOLUTE = Extrude
        Cut = 1
        CutExtrusion = Cut
        Subtract = Cut
        Remove_Material = Cut
        cwSubtract = Cut
        VoidCut = Cut
        emtContourVoid = Cut
        emtPolygonVoid = Cut
        Pierce = Cut
        Cutout = Cut
        eCutOut = Cutout
        etCutout = Cutout
        eetCutout = Cutout
        cwCutout = Cutout
        EXTRUDETYPE_CUTOUTS = Cutout
        Hole = 3
        ET_HOLE = Hole
        etHole = Hole
        Conductive = 4
        Conductor = Extrude
        eFilledArea = Conductive
        OUTLINE = Extrude
        PROFILE = OUTLINE
        extBoardOutline = OUTLINE
        iExtrudeTypeExterior = OUTLINE
        ENT_OUTSIDE = OUTLINE
        [Line] = 6
        extLine = [Line]
        Path = [Line]
        OPEN = 7
        Flat = 8
        RING = 9
        Layer = 10
        DrcOnly = 11
        EXTRUDE_DRC_ONLY = DrcOnly
        Median = 12
        ET_MEDIAN = Median
        PadstackVertical = 13
        ePadstackVertical = PadstackVertical
        ZMinToPlane = 14
        enZMinToPlane = ZMinToPlane
        BothOf = 15
        exBothOf = BothOf
        BaseDefinition = 16
        AllegroDrill = 17
    End Enum

    ''' <summary>How zMin or zMax is given: a plain value or relative to a layer.</summary>
    Public Enum enmZdefinition
        NONE = 0
        cwNone = NONE
        noValue = NONE
        absolute = 1
        eAbsolute = absolute
        ValueZ = absolute
        emZdefinedByMM = absolute
        enmZ_Specified = absolute
        Z_DEFINITION_ASSIGNED = absolute
        [Auto] = 2
        eDefAuto = [Auto]
        fromLayer = 3
        Z_DEFINITION_LAYER = fromLayer
        ZDEF_LayerNo = fromLayer
        FromLayerBelow = 4
        fromBelowLayer = FromLayerBelow
        Z_DEFINITION_NEXT_LAYER = FromLayerBelow
        LayerTop = 5
        zLayerTop = LayerTop
        eLayer_Upper = LayerTop
        RELATIVE_TO_TOP_SURFACE = LayerTop
        cwTop = LayerTop
        LayerBottom = 6
        zLayerBottom = LayerBottom
        eLayer_Lower = LayerBottom
        RELATIVE_TO_BOTTOM_SURFACE = LayerBottom
        cwBack = LayerBottom
        LayerBase = 7
        ZDEF_LayerBase = LayerBase
        FiniteLayers = 8
        FaceOrPlane = 9
    End Enum

    Public Name As String = ""
    Public Identifier As String = ""
    Public ExtrudeType As enmExtrudeType = enmExtrudeType.Extrude
    Public zMin As Double = 0
    Public zMax As Double = 0
    Public zMinDef As enmZdefinition = enmZdefinition.None
    Public zMaxDef As enmZdefinition = enmZdefinition.None
    Public zMinLayer As Integer = 0
    Public zMaxLayer As Integer = 0
    Public zMaxOffset As Double = 0
    Public Rotation As Double = 0
    Public variableLineWidth As Boolean = False
    Public slotX As Double = 0
    Public slotY As Double = 0
    Public slotRotation As Double = 0
    Public SingleInstance As clsInstance = Nothing
    Public parentGeometry As clsBaseGeometry = Nothing
    Public ClosedProfile As Boolean = True
    ''' <summary>True when the extrusion goes up (+Z) from zMin, False when it goes down.</summary>
    Public ExtrudePositive As Boolean = True
    Public LineWidth As Double = 0
    ''' <summary>Width of each segment of a trace whose width changes along it (variableLineWidth).</summary>
    Public LineWidths As Double() = Nothing
    Private m_LineSegments As clsLineSegment() = New clsLineSegment() {}
    Private m_FilteredOut As Boolean = False

    ''' <summary>The segments of the outline, in order.</summary>
    Public Property LineSegments() As clsLineSegment()
        Get
            Return m_LineSegments
        End Get
        Set(ByVal value As clsLineSegment())
            m_LineSegments = value
        End Set
    End Property

    ''' <summary>Number of segments; setting it cuts the outline or pads it with empty places.</summary>
    Public Property nLineSegments() As Integer
        Get
            Return LineSegments.Length
        End Get
        Set(ByVal value As Integer)
            ReDim Preserve LineSegments(Math.Max(value, 0) - 1)
        End Set
    End Property

    ''' <summary>Centre of the outline's bounding box; for a single circle its centre. False when there are
    ''' no segments.</summary>
    Public Function GetCentre(ByRef x As Double, ByRef y As Double) As Boolean
        Dim xMin, yMin, xMax, yMax As Double
        If Not GetBounds(xMin, yMin, xMax, yMax) Then Return False
        x = (xMin + xMax) / 2
        y = (yMin + yMax) / 2
        Return True
    End Function

    ''' <summary>Bounding box of all segments. False when there are no segments.</summary>
    Public Function GetBounds(ByRef xMin As Double, ByRef yMin As Double, ByRef xMax As Double, ByRef yMax As Double) As Boolean
        Dim Found As Boolean = False
        For Each objSegment As clsLineSegment In LineSegments
            If objSegment Is Nothing Then Continue For
            Dim sx1, sy1, sx2, sy2 As Double
            objSegment.GetBounds(sx1, sy1, sx2, sy2)
            If Not Found Then
                xMin = sx1 : yMin = sy1 : xMax = sx2 : yMax = sy2
                Found = True
            Else
                xMin = Math.Min(xMin, sx1) : yMin = Math.Min(yMin, sy1)
                xMax = Math.Max(xMax, sx2) : yMax = Math.Max(yMax, sy2)
            End If
        Next
        Return Found
    End Function

    ''' <summary>Area the outline covers: the enclosed area of a closed outline, or for an open one (a trace
    ''' path) its length times LineWidth.</summary>
    Public Function GetSurfaceArea() As Double
        If Not ClosedProfile Then
            Dim Length As Double = 0
            For Each objSegment As clsLineSegment In LineSegments
                If objSegment IsNot Nothing Then Length += objSegment.Length
            Next
            Return Length * LineWidth
        End If
        Dim Area As Double = 0
        For Each objSegment As clsLineSegment In LineSegments
            If objSegment IsNot Nothing Then Area += objSegment.SignedAreaPart()
        Next
        Return Math.Abs(Area)
    End Function

    ''' <summary>zMax - zMin.</summary>
    Public Function Height() As Double
        Return zMax - zMin
    End Function

    ''' <summary>Adds a new segment of type TypeIn at the end of the outline and returns it.</summary>
    Public Function AddLineSegment(Optional ByVal TypeIn As clsLineSegment.enumsegType = clsLineSegment.enumsegType.Line) As clsLineSegment
        Dim objSegment As clsLineSegment = AddExistingLineSegment(New clsLineSegment)
        objSegment.segType = TypeIn
        Return objSegment
    End Function

    ''' <summary>Appends a copy of SegmentIn to the outline and returns the copy.</summary>
    Public Function AddExistingLineSegment(ByVal SegmentIn As clsLineSegment) As clsLineSegment
        Dim objSegment As clsLineSegment = SegmentIn.Copy()
        ReDim Preserve LineSegments(LineSegments.Length)
        LineSegments(LineSegments.Length - 1) = objSegment
        Return objSegment
    End Function

    Public Function IsFilteredOut() As Boolean
        Return m_FilteredOut
    End Function

    Public Sub FilterIn()
        m_FilteredOut = False
    End Sub

    Public Sub FilterOut()
        m_FilteredOut = True
    End Sub

    ''' <summary>Turns every segment by AngleIn degrees (counter-clockwise) about the point (cx, cy), by
    ''' default the origin.</summary>
    Public Sub Rotate(ByVal AngleIn As Double, Optional ByVal cx As Double = 0, Optional ByVal cy As Double = 0)
        For Each objSegment As clsLineSegment In LineSegments
            If objSegment IsNot Nothing Then objSegment.Rotate(AngleIn, cx, cy)
        Next
    End Sub

    ''' <summary>Mirrors the outline about the X axis (y becomes -y), as a part turned over to the bottom
    ''' side, whose rotation becomes 360 - rotation; arcs keep their shape by turning the other way. Only
    ''' outlines read from an assembly (AssemblyIn True) are mirrored.</summary>
    Public Sub Reflect(ByVal AssemblyIn As Boolean)
        If Not AssemblyIn Then Exit Sub
        For Each objSegment As clsLineSegment In LineSegments
            If objSegment IsNot Nothing Then objSegment.Reflect()
        Next
    End Sub

    ''' <summary>A copy that shares no state with this extrusion.</summary>
    Public Function Copy() As clsExtrusion
        Dim objCopy As clsExtrusion = CType(MemberwiseClone(), clsExtrusion)
        objCopy.LineSegments = New clsLineSegment(LineSegments.Length - 1) {}
        For i As Integer = 0 To LineSegments.Length - 1
            If LineSegments(i) IsNot Nothing Then objCopy.LineSegments(i) = LineSegments(i).Copy()
        Next
        If SingleInstance IsNot Nothing Then objCopy.SingleInstance = SingleInstance.CopyOf()
        If LineWidths IsNot Nothing Then objCopy.LineWidths = CType(LineWidths.Clone(), Double())
        Return objCopy
    End Function

End Class
