''' <summary>The shape of an entity: its position (from clsLocation) and the extrusions (outlines with a
''' height) that make it up.</summary>
<Serializable>
Public Class clsBaseGeometry
    Inherits clsLocation

    ''' <summary>Where the shape came from.</summary>
    Public Enum SourceType
        ECAD = 0
        SolidWorks = 1
        SWSketchFeature = 2
        Silhouette = 3
    End Enum

    ''' <summary>The extrusions that make up the shape.</summary>
    Public Extrusions As clsExtrusion() = New clsExtrusion() {}
    Public Source As SourceType = SourceType.ECAD
    Public parentComponent As clsBaseComponent = Nothing
    ''' <summary>Reference name of the shape in the file it was read from.</summary>
    Public Ref As String = ""

    ''' <summary>Number of extrusions; setting it cuts the list or pads it with empty places.</summary>
    Public Property nExtrusions() As Integer
        Get
            Return Extrusions.Length
        End Get
        Set(ByVal value As Integer)
            ReDim Preserve Extrusions(Math.Max(value, 0) - 1)
        End Set
    End Property

    ''' <summary>Bounding box of all extrusions (relative to the shape's position) and the highest zMaxLayer
    ''' among them. False when the shape has no segments.</summary>
    Public Function GetEnvelopeSize(ByRef xMin As Double, ByRef yMin As Double, ByRef xMax As Double, ByRef yMax As Double, ByRef maxLayer As Integer) As Boolean
        Dim Found As Boolean = False
        For Each objExtrusion As clsExtrusion In Extrusions
            If objExtrusion Is Nothing Then Continue For
            Dim exMin, eyMin, exMax, eyMax As Double
            If Not objExtrusion.GetBounds(exMin, eyMin, exMax, eyMax) Then Continue For
            If Not Found Then
                xMin = exMin : yMin = eyMin : xMax = exMax : yMax = eyMax
                maxLayer = objExtrusion.zMaxLayer
                Found = True
            Else
                xMin = Math.Min(xMin, exMin) : yMin = Math.Min(yMin, eyMin)
                xMax = Math.Max(xMax, exMax) : yMax = Math.Max(yMax, eyMax)
                maxLayer = Math.Max(maxLayer, objExtrusion.zMaxLayer)
            End If
        Next
        Return Found
    End Function

    ''' <summary>True when the entity the shape belongs to is filtered out.</summary>
    Public Function IsFilteredOut() As Boolean
        Return parentComponent IsNot Nothing AndAlso parentComponent.IsFilteredOut()
    End Function

    ''' <summary>Height of the shape: highest zMax less lowest zMin of its extrusions (0 without any).</summary>
    Public ReadOnly Property Height() As Double
        Get
            Dim Found As Boolean = False
            Dim zLow, zHigh As Double
            For Each objExtrusion As clsExtrusion In Extrusions
                If objExtrusion Is Nothing Then Continue For
                If Not Found Then
                    zLow = objExtrusion.zMin : zHigh = objExtrusion.zMax
                    Found = True
                Else
                    zLow = Math.Min(zLow, objExtrusion.zMin) : zHigh = Math.Max(zHigh, objExtrusion.zMax)
                End If
            Next
            If Not Found Then Return 0
            Return zHigh - zLow
        End Get
    End Property

    ''' <summary>Turns loose segments (e.g. from a sketch) into outlines: each closed chain of segments
    ''' (end point of one = start point of the next, segments turned round where needed) becomes one new
    ''' extrusion, of type Cut when CutExtruded is True. With KeepOrder True the segments are taken as they
    ''' come, a new extrusion starting after each that closes its loop or is a full circle.</summary>
    Public Sub AddAndSortLineSegments(ByVal SegmentsIn As clsLineSegment(), ByVal CutExtruded As Boolean, ByVal KeepOrder As Boolean)
        If SegmentsIn Is Nothing Then Exit Sub
        Const Tolerance As Double = 0.0001
        Dim Remaining As New List(Of clsLineSegment)
        For Each objSegment As clsLineSegment In SegmentsIn
            If objSegment IsNot Nothing Then Remaining.Add(objSegment)
        Next
        While Remaining.Count > 0
            Dim objExtrusion As clsExtrusion = AddExtrusion()
            If CutExtruded Then objExtrusion.ExtrudeType = clsExtrusion.enmExtrudeType.Cut
            If KeepOrder Then
                Dim Taken As Integer = 0
                For Each objSegment As clsLineSegment In Remaining
                    objExtrusion.AddExistingLineSegment(objSegment)
                    Taken += 1
                    If objSegment.IsCircle OrElse (Math.Abs(objSegment.x2 - Remaining(0).x1) < Tolerance AndAlso Math.Abs(objSegment.y2 - Remaining(0).y1) < Tolerance) Then Exit For
                Next
                Remaining.RemoveRange(0, Taken)
                Continue While
            End If
            Dim objLast As clsLineSegment = objExtrusion.AddExistingLineSegment(Remaining(0))
            Remaining.RemoveAt(0)
            If objLast.IsCircle Then Continue While
            Dim StartX As Double = objLast.x1
            Dim StartY As Double = objLast.y1
            Do
                If Math.Abs(objLast.x2 - StartX) < Tolerance AndAlso Math.Abs(objLast.y2 - StartY) < Tolerance Then Exit Do
                Dim Index As Integer = -1
                Dim Reverse As Boolean = False
                For i As Integer = 0 To Remaining.Count - 1
                    If Remaining(i).IsCircle Then Continue For
                    If Math.Abs(Remaining(i).x1 - objLast.x2) < Tolerance AndAlso Math.Abs(Remaining(i).y1 - objLast.y2) < Tolerance Then
                        Index = i
                        Exit For
                    End If
                    If Math.Abs(Remaining(i).x2 - objLast.x2) < Tolerance AndAlso Math.Abs(Remaining(i).y2 - objLast.y2) < Tolerance Then
                        Index = i
                        Reverse = True
                        Exit For
                    End If
                Next
                If Index < 0 Then Exit Do
                objLast = objExtrusion.AddExistingLineSegment(Remaining(Index))
                Remaining.RemoveAt(Index)
                If Reverse Then objLast.Reverse()
            Loop
            objExtrusion.ClosedProfile = Math.Abs(objLast.x2 - StartX) < Tolerance AndAlso Math.Abs(objLast.y2 - StartY) < Tolerance
        End While
    End Sub

    ''' <summary>Gives extrusions that have no height yet (zMin = zMax = 0) the Z range ZMinIn to ZMaxIn, and
    ''' names those without an identifier after NameIn.</summary>
    Public Sub AddZHeightData(ByVal NameIn As String, ByVal ZMinIn As Double, ByVal ZMaxIn As Double)
        For Each objExtrusion As clsExtrusion In Extrusions
            If objExtrusion Is Nothing Then Continue For
            If objExtrusion.zMin = 0 AndAlso objExtrusion.zMax = 0 Then
                objExtrusion.zMin = ZMinIn
                objExtrusion.zMax = ZMaxIn
            End If
            If objExtrusion.Identifier = "" Then objExtrusion.Identifier = NameIn
        Next
    End Sub

    ''' <summary>Turns every extrusion by AngleIn degrees about the shape's origin.</summary>
    Public Sub RotateExtrusions(ByVal AngleIn As Double)
        For Each objExtrusion As clsExtrusion In Extrusions
            If objExtrusion IsNot Nothing Then objExtrusion.Rotate(AngleIn)
        Next
    End Sub

    ''' <summary>The first circle of the shape's extrusions (a hole's or a via's size), Nothing when there is none.</summary>
    Public Function FirstCircle() As clsLineSegment
        For Each objExtrusion As clsExtrusion In Extrusions
            If objExtrusion Is Nothing Then Continue For
            For Each objSegment As clsLineSegment In objExtrusion.LineSegments
                If objSegment IsNot Nothing AndAlso objSegment.IsCircle Then Return objSegment
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>Adds a new empty extrusion and returns it.</summary>
    Public Function AddExtrusion() As clsExtrusion
        Dim objExtrusion As New clsExtrusion
        objExtrusion.parentGeometry = Me
        AddExistingExtrusion(objExtrusion)
        Return objExtrusion
    End Function

    ''' <summary>Appends an extrusion made elsewhere and returns it.</summary>
    Public Function AddExistingExtrusion(ByRef ExtrusionIn As clsExtrusion) As clsExtrusion
        ExtrusionIn.parentGeometry = Me
        ReDim Preserve Extrusions(Extrusions.Length)
        Extrusions(Extrusions.Length - 1) = ExtrusionIn
        Return ExtrusionIn
    End Function

    ''' <summary>A copy that shares no state with this shape.</summary>
    Public Function CopyOf() As clsBaseGeometry
        Dim objCopy As clsBaseGeometry = CType(MemberwiseClone(), clsBaseGeometry)
        ' A shape whose extrusions the readers cleared to Nothing is copied as it is.
        If Extrusions Is Nothing Then Return objCopy
        objCopy.Extrusions = CType(Extrusions.Clone(), clsExtrusion())
        For i As Integer = 0 To objCopy.Extrusions.Length - 1
            If objCopy.Extrusions(i) IsNot Nothing Then
                objCopy.Extrusions(i) = objCopy.Extrusions(i).Copy()
                objCopy.Extrusions(i).parentGeometry = objCopy
            End If
        Next
        Return objCopy
    End Function

End Class
