' Converts SolidWorks geometry into 2D clsLineSegment lists and edits those lists where fillets
' and chamfers cut a corner. Table-driven pattern points become circles offset from a base point,
' and circular edges yield a rounded centre and radius. AdjustChamferOrFilletLineSegsToSketch
' drives the corner path: it reads the feature definition, gets each face's corner points through
' GetFilletOrChamferCenterAndEndPoints, and passes them to EliminateAndAddLineSegsToSketch. That
' method trims the neighbouring segments to those points and appends one arc or line, relying on
' PointDistance, CalculateAngle, IsPointOnCurve, IsTwoPointsSame and CompareValues. Coordinates
' read from the API here are multiplied by 1000, from metres to millimetres, before use.
Imports SolidWorks.Interop.sldworks
Imports swconst
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports SolidWorksTools
Imports SolidWorksTools.File
Imports System.Math
Imports System.Reflection
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports cwDatabaseVB6
Imports cwLanguageVB6
Imports cwCommonVB6
Imports cwUDTDEF
Imports cwOPTDEF
Imports cwPropertiesCtlVB6
Imports cwUDTTreeCtl
Imports cwEDMDUDT
Imports DevComponents.DotNetBar
Imports cwDPIHelper.Windows.Forms.DpiAwareness
Imports System.Runtime.CompilerServices
Imports System.Reflection.Emit

Partial Public Class clsSWFunc

    ''' <summary>
    ''' Builds one CIRCLE segment per instance of a table-driven pattern, placing each at the
    ''' pattern's base point plus the instance's X/Y offset, in millimetres. The base is the
    ''' supplied CoordsCenter when UseCentroid is False, otherwise the coordinate-system origin
    ''' mapped through CorSysTransform; it is scaled and passed through ConvertTo3DPlanePoint once,
    ''' before the loop. CoordsCenter is ByRef and is reused as scratch, so the caller gets back the
    ''' last instance's centre. With zero points the loop never runs and the returned array is
    ''' Nothing.
    ''' </summary>
    Private Function GetLineSegmentsForTableDrivenPatternInstances(ByRef objGeometries() As clsBaseComponent, _
                                                      ByRef objComponent As Component2, _
                                                      ByRef tableDrivenPattern As TablePatternFeatureData, _
                                                      ByRef CorSysTransform As MathTransform, _
                                                      ByRef CoordsStart() As Double, _
                                                      ByRef CoordsEnd() As Double, _
                                                      ByRef CoordsCenter() As Double, _
                                                      ByRef Diameter As Double) As clsLineSegment()
        Dim IrregularLineSegs() As clsLineSegment
        Dim objMathUtil As MathUtility
        Dim DataValueArray
        Dim NoOfCoords As Integer
        Dim CenterCoordinates(2) As Double
        Dim NoOfInstances As Integer
        Dim i As Integer
        Dim ii As Integer = 0
        Dim LineSegCount As Integer = 0
        Dim ObjMathpoint As MathPoint
        Dim ArrayPoint() As Double = {0.0#, 0.0#, 0.0#}

        'Get all Points from the Table Driven Pattern Instances
        'Add the center coordinates of the Component to each Point

        objMathUtil = objSWApp.GetMathUtility
        ' PointArray is read as a late-bound array and indexed in pairs below; its values are
        ' scaled by 1000 in the loop, matching the scaling of the base point.
        DataValueArray = tableDrivenPattern.PointArray
        NoOfCoords = tableDrivenPattern.GetPointCount

        ' GetPointCount counts points, one per instance. PointArray holds an X and a Y per
        ' point, so 3 instances give 6 values.
        NoOfInstances = NoOfCoords

        ' The base point must be copied into CenterCoordinates before the loop, because the loop
        ' overwrites CoordsCenter with each instance's position; reading CoordsCenter inside the
        ' loop would chain the offsets together.
        If tableDrivenPattern.UseCentroid = False Then
            CenterCoordinates(0) = CoordsCenter(0)
            CenterCoordinates(1) = CoordsCenter(1)
            CenterCoordinates(2) = CoordsCenter(2)
        Else
            ' ArrayPoint is the origin (0,0,0), so transforming it by CorSysTransform gives where
            ' that coordinate system's origin sits, which becomes the base point.
            ObjMathpoint = objMathUtil.CreatePoint(ArrayPoint)
            ObjMathpoint = ObjMathpoint.MultiplyTransform(CorSysTransform)
            CenterCoordinates(0) = ObjMathpoint.ArrayData(0)
            CenterCoordinates(1) = ObjMathpoint.ArrayData(1)
            CenterCoordinates(2) = ObjMathpoint.ArrayData(2)
        End If

        ' Metres to millimetres, e.g. a base of (0.1, 0.05, 0) becomes (100, 50, 0).
        CenterCoordinates(0) = CenterCoordinates(0) * 1000
        CenterCoordinates(1) = CenterCoordinates(1) * 1000
        CenterCoordinates(2) = CenterCoordinates(2) * 1000

        ConvertTo3DPlanePoint(CenterCoordinates)

        ' ii walks PointArray two values per instance: instance 0 reads indices 0 and 1, instance
        ' 1 reads 2 and 3, and so on. E.g. with a converted base of (100, 50, 0) and an offset
        ' pair (0.02, 0.03), the circle centre is (120, 80).
        For i = 0 To NoOfInstances - 1

            CoordsCenter(0) = DataValueArray(ii + 0)
            CoordsCenter(1) = DataValueArray(ii + 1)
            ' Pattern offsets are planar, so Z is fixed at 0 and each instance keeps the base's Z.
            CoordsCenter(2) = 0
            CoordsCenter(0) = CoordsCenter(0) * 1000
            CoordsCenter(1) = CoordsCenter(1) * 1000
            CoordsCenter(2) = CoordsCenter(2) * 1000

            CoordsCenter(0) = CenterCoordinates(0) + CoordsCenter(0)
            CoordsCenter(1) = CenterCoordinates(1) + CoordsCenter(1)
            CoordsCenter(2) = CenterCoordinates(2) + CoordsCenter(2)

            Dim ObjSketchLine As New clsLineSegment
            ReDim Preserve IrregularLineSegs(LineSegCount)
            IrregularLineSegs(LineSegCount) = ObjSketchLine
            ' Only x1/y1 carry the circle centre; x2/y2 are zeroed and IncludeAngle 360 marks a
            ' full circle. Every instance gets the same Diameter.
            ObjSketchLine.x1 = CoordsCenter(0)
            ObjSketchLine.y1 = CoordsCenter(1)
            ObjSketchLine.Diameter = Diameter
            ObjSketchLine.x2 = 0
            ObjSketchLine.y2 = 0
            ObjSketchLine.IncludeAngle = 360
            ObjSketchLine.segType = clsLineSegment.enumsegType.CIRCLE

            ii = ii + 2

            LineSegCount = LineSegCount + 1

        Next

        Return IrregularLineSegs

    End Function

    ''' <summary>
    ''' Handles the wizard's IsSelectedObjectIsSlot event by answering through the ByRef flag with
    ''' the result of IsSeedSlotFeature.
    ''' </summary>
    Private Sub IsSelectedObjectIsSlot(ByVal SelObj As Object, ByRef bSlot As Boolean) Handles objExpWizard.IsSelectedObjectIsSlot

        bSlot = IsSeedSlotFeature(SelObj)

    End Sub

    ''' <summary>
    ''' Reads the centre and radius of circular edges into centerPt and radius, converted to
    ''' millimetres and rounded to noDps places. Each circular edge in swEdges overwrites the
    ''' outputs, so the last one wins; if none is circular, centerPt and radius keep the values
    ''' passed in. The function declares no return type and sets none, so results come only through
    ''' the ByRef arguments.
    ''' </summary>
    Public Function GetCircleParamsFromEdges(ByRef swEdges As Object, ByRef centerPt As Point, ByRef radius As Double)
        Dim curve As Curve
        Dim circleParams As Object

        'centerpt coordinates were being rounded to 2 dps. This was found to cause the missing hole problem
        'when casting the database (ie. the casting database search option "*100, +500, +500" missed a hole
        'with "exact" center coordinates x=5050, y=499.999984689392. If we increase the dps to 4 of the
        'Point coordinates, we can obviate this problem - at the expense of a bigger database!
        Dim noDps As Integer = 4

        Dim coordsCircleCenter(2) As Double

        For Each iEdge As Edge In swEdges
            curve = iEdge.IGetCurve()
            If curve.IsCircle() Then
                ' CircleParams holds the centre X, Y, Z at indices 0 to 2 and the radius at index
                ' 6, in metres; e.g. a radius of 0.0125 becomes 12.5 mm below.
                circleParams = curve.CircleParams
                If circleParams IsNot Nothing Then
                    coordsCircleCenter(0) = circleParams(0)
                    coordsCircleCenter(1) = circleParams(1)
                    coordsCircleCenter(2) = circleParams(2)
                    radius = circleParams(6)
                    ' The centre goes through ConvertTo3DPlanePoint before scaling; only X and Y
                    ' are kept afterwards, so Z is dropped.
                    ConvertTo3DPlanePoint(coordsCircleCenter)

                    centerPt.X = coordsCircleCenter(0) * 1000
                    centerPt.Y = coordsCircleCenter(1) * 1000
                    centerPt.X = System.Math.Round(centerPt.X, noDps)
                    centerPt.Y = System.Math.Round(centerPt.Y, noDps)
                    'convert radius to mms and round it to remove e-graph precision error
                    radius = radius * 1000
                    radius = System.Math.Round(radius, noDps)

                End If

            End If
        Next
    End Function

    'Use this function to compare two values and round the difference of the two values to the precision passed (default:4dps)
    Public Function CompareValues(ByRef v1 As Double, ByRef v2 As Double,
                                 ByRef Tolerance As Double,
                                 Optional ByRef NoDp As Integer = 4)

        ' Rounds both values to NoDp places, takes their absolute values and compares the rounded
        ' gap with Tolerance, so the sign of the inputs has no effect: -5 and 5 compare equal.
        ' E.g. v1 = 10.00004, v2 = 10.0, NoDp 4 gives 10.0 and 10.0, a gap of 0, so True. Without
        ' an As clause the Boolean is returned boxed as Object.
        Return (System.Math.Round(
                System.Math.Abs(System.Math.Abs(System.Math.Round(v1, NoDp)) -
                    System.Math.Abs(System.Math.Round(v2, NoDp))), NoDp)) <= Tolerance

    End Function

    'This function compares the difference between two double values for coordinates np to DPs
    'returns true if Pt1 equals Pt2 and false if Pt1 not equals Pt2
    Public Function IsTwoPointsSame(ByRef Pt1X As Double, ByRef Pt1Y As Double,
                                    ByRef Pt2X As Double, ByRef Pt2Y As Double,
                                    ByRef Tolerance As Double,
                                    Optional ByRef NoDp As Integer = 4)

        ' Each coordinate is rounded before subtracting and the difference is rounded again, so
        ' noise below the NoDp-th place cannot push a gap over Tolerance. E.g. (1.00001, 2)
        ' against (1.0, 2.005) with Tolerance 0.01 gives gaps 0 and 0.005, so the points count as
        ' the same.
        Dim DiffX = System.Math.Round(System.Math.Round(Pt1X, NoDp) - System.Math.Round(Pt2X, NoDp), NoDp)
        Dim DiffY = System.Math.Round(System.Math.Round(Pt1Y, NoDp) - System.Math.Round(Pt2Y, NoDp), NoDp)

        DiffX = System.Math.Abs(DiffX) : DiffY = System.Math.Abs(DiffY)

        ' Each axis must pass on its own; this is a square box test, not a distance test, so a
        ' point 0.01 off in both X and Y still matches.
        If DiffX <= Tolerance And DiffY <= Tolerance Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' True when Pt lies within 0.01 of the circle of the given radius around centerPt and its
    ''' direction from the centre falls strictly between the directions to RangeBound1 and
    ''' RangeBound2. Angles come from CalculateAngle in radians from 0 up to 2π, so the arc is taken
    ''' counterclockwise from bound 1 to bound 2. A point exactly at a bound returns False, and so
    ''' does any point when both bounds have the same angle.
    ''' </summary>
    Public Function IsPointOnCurve(ByRef Pt As System.Drawing.PointF, ByRef centerPt As System.Drawing.PointF, ByRef RangeBound1 As System.Drawing.PointF,
                                  ByRef RangeBound2 As System.Drawing.PointF, ByRef radius As Double) As Boolean

        Dim DistBetweenPts As Double
        Dim angleCircle1, angleCircle2, angleFromPt As Double
        IsPointOnCurve = False

        DistBetweenPts = PointDistance(Pt, centerPt)

        If CompareValues(DistBetweenPts, radius, 0.01) = True Then
            'the point (Pt) is somewhere on the circle due to the distance from the center point matching
            'the radius of the circle. If it is within range of the arc, then return true. This is necessary
            'as it could be on the circle but on either the major or minor segment of the circle.
            angleCircle1 = CalculateAngle(centerPt, RangeBound1)
            angleCircle2 = CalculateAngle(centerPt, RangeBound2)
            angleFromPt = CalculateAngle(centerPt, Pt)

            If angleCircle1 < angleCircle2 Then
                If angleCircle1 < angleFromPt And angleFromPt < angleCircle2 Then
                    IsPointOnCurve = True
                End If
            Else
                If angleCircle1 > angleCircle2 Then
                    ' Bound 1 above bound 2 means the arc crosses angle 0, so the point may lie on
                    ' either side of it; e.g. bounds at 350° and 10° accept a point at 5° or 355°
                    ' but not one at 180°.
                    If angleCircle1 < angleFromPt Or angleFromPt < angleCircle2 Then
                        IsPointOnCurve = True
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Reshapes a sketch outline around a corner cut from startPt to endPt and appends one new
    ''' segment for the cut. The first pass collects LineSeg1 and LineSeg2, the straight segments
    ''' leading to each end of the cut, and for arcs moves their nearer end to the cut point. The
    ''' two lines are then intersected to find the old corner, and a second pass moves the corner
    ''' end of each touching segment onto startPt or endPt. bFillet chooses whether the appended
    ''' segment is an arc around centerPt or a straight line; the result is also written back
    ''' through the ByRef array, one element longer.
    ''' </summary>
    Public Function EliminateAndAddLineSegsToSketch(ByRef objSketchLineSegments() As clsLineSegment,
                                                    ByRef startPt As Point,
                                                    ByRef endPt As Point,
                                                    ByRef centerPt As Point,
                                                    ByRef radius As Double,
                                                    ByRef bFillet As Boolean) As clsLineSegment()

        Dim EndPointOnLine As Boolean = False, StartPtOnLine As Boolean = False, EndPointOnArc As Boolean = False
        Dim StartPtOnArc As Boolean = False, IsIntersectPtOnLine As Boolean = False
        Dim lineSegIndex As Integer = 0, ArrayIndex As Integer = 0
        Dim decPlaces As Integer = 4

        Dim LineSeg1 As New clsLineSegment, LineSeg2 As New clsLineSegment

        Dim IntersectPt As New System.Drawing.PointF

        ' FilletFeatureLineSeg is the segment appended at the end; it is wrapped in a one-element
        ' array so that CopyTo can place it after the existing segments.
        Dim FilletFeatureLineSeg As New clsLineSegment
        Dim FilletFeatureLineSegArr() As clsLineSegment
        ReDim Preserve FilletFeatureLineSegArr(ArrayIndex)
        FilletFeatureLineSegArr(ArrayIndex) = FilletFeatureLineSeg

        'This function assumes that only one of the start or end point of the line will be contained in the arc
        For lineSegIndex = 0 To UBound(objSketchLineSegments)
            If objSketchLineSegments(lineSegIndex).segType = clsLineSegment.enumsegType.ARC Then
                Dim ActualDist As Double = 0.0
                Dim arcPt1 As New System.Drawing.PointF(objSketchLineSegments(lineSegIndex).x1, objSketchLineSegments(lineSegIndex).y1)
                Dim arcPt2 As New System.Drawing.PointF(objSketchLineSegments(lineSegIndex).x2, objSketchLineSegments(lineSegIndex).y2)
                Dim CenterX, CenterY As Double
                Dim cenPt As System.Drawing.PointF
                ' A Diameter of 0 means the arc's centre has not been worked out yet: it is
                ' computed by GetCentre, rounded to 2 places and cached on the segment, with
                ' Diameter set to twice the distance to the first arc point, so later calls take
                ' the Else branch.
                If objSketchLineSegments(lineSegIndex).Diameter = 0 Then
                    objSketchLineSegments(lineSegIndex).GetCentre(CenterX, CenterY)
                    cenPt = New System.Drawing.PointF(Math.Round(CenterX, 2), Math.Round(CenterY, 2))
                    ActualDist = PointDistance(arcPt1, cenPt)
                    objSketchLineSegments(lineSegIndex).Diameter = ActualDist * 2
                    objSketchLineSegments(lineSegIndex).ArcCenterX = cenPt.X
                    objSketchLineSegments(lineSegIndex).ArcCenterY = cenPt.Y
                Else
                    cenPt.X = objSketchLineSegments(lineSegIndex).ArcCenterX
                    cenPt.Y = objSketchLineSegments(lineSegIndex).ArcCenterY
                    ActualDist = objSketchLineSegments(lineSegIndex).Diameter / 2
                End If

                Dim ActualStartPt As New System.Drawing.PointF(startPt.X, startPt.Y)
                Dim ActualEndPt As New System.Drawing.PointF(endPt.X, endPt.Y)
                ' EndPointOnArc reports whether startPt lies on this arc and StartPtOnArc whether
                ' endPt does; the If below pairs each flag with that same point.
                EndPointOnArc = IsPointOnCurve(ActualStartPt, cenPt, arcPt1, arcPt2, ActualDist)
                StartPtOnArc = IsPointOnCurve(ActualEndPt, cenPt, arcPt1, arcPt2, ActualDist)
                ' These fields get the same values on every iteration, so the appended segment
                ' runs from startPt to endPt around centerPt whichever segment matched.
                FilletFeatureLineSeg.x1 = startPt.X
                FilletFeatureLineSeg.y1 = startPt.Y
                FilletFeatureLineSeg.x2 = endPt.X
                FilletFeatureLineSeg.y2 = endPt.Y
                FilletFeatureLineSeg.ArcCenterX = centerPt.X
                FilletFeatureLineSeg.ArcCenterY = centerPt.Y

                'This code compares which of the arc's points are equal to the line's endpoint and assigns that point to the
                'fillet feature area end point. This code cannot accept true for the EndPointOnArc and StartPtOnArc conditions in the IF statement below.
                'Only one condition can return true!
                If EndPointOnArc Then
                    Dim ActLineErr As Double = PointDistance(ActualStartPt, arcPt1)
                    Dim ArcErr As Double = PointDistance(ActualStartPt, arcPt2)
                    Dim ClosestArcPt As System.Drawing.PointF
                    ' The arc end nearer to startPt is taken as the one the cut replaces; e.g.
                    ' with startPt 0.3 from arcPt1 and 4.0 from arcPt2, arcPt1 is chosen.
                    If ActLineErr < ArcErr Then
                        ClosestArcPt = arcPt1
                    Else
                        ClosestArcPt = arcPt2
                    End If
                    'Ensure start point of line connects to the fillet area i.e. replace the startPt
                    LineSeg1.x1 = startPt.X
                    LineSeg1.y1 = startPt.Y
                    LineSeg1.x2 = ClosestArcPt.X
                    LineSeg1.y2 = ClosestArcPt.Y

                    ' Whichever stored end of the arc matches the chosen point within 0.01 is
                    ' moved onto startPt; if x1/y1 does not match, x2/y2 is moved.
                    If IsTwoPointsSame(ClosestArcPt.X, ClosestArcPt.Y, objSketchLineSegments(lineSegIndex).x1, objSketchLineSegments(lineSegIndex).y1, 0.01, 4) = True Then
                        objSketchLineSegments(lineSegIndex).x1 = startPt.X
                        objSketchLineSegments(lineSegIndex).y1 = startPt.Y
                    Else
                        objSketchLineSegments(lineSegIndex).x2 = startPt.X
                        objSketchLineSegments(lineSegIndex).y2 = startPt.Y
                    End If
                    'Ensure end point of line connects to the fillet area i.e. replace the curve pt
                ElseIf StartPtOnArc Then
                    Dim ActLineErr As Double = PointDistance(ActualEndPt, arcPt1)
                    Dim ArcErr As Double = PointDistance(ActualEndPt, arcPt2)
                    Dim IntersectPt1 As System.Drawing.PointF
                    If ActLineErr < ArcErr Then
                        IntersectPt1 = arcPt1
                    Else
                        IntersectPt1 = arcPt2
                    End If
                    LineSeg2.x1 = endPt.X
                    LineSeg2.y1 = endPt.Y
                    LineSeg2.x2 = IntersectPt1.X
                    LineSeg2.y2 = IntersectPt1.Y

                    If IsTwoPointsSame(IntersectPt1.X, IntersectPt1.Y, objSketchLineSegments(lineSegIndex).x1, objSketchLineSegments(lineSegIndex).y1, 0.01, 4) = True Then
                        objSketchLineSegments(lineSegIndex).x1 = endPt.X
                        objSketchLineSegments(lineSegIndex).y1 = endPt.Y
                    Else
                        objSketchLineSegments(lineSegIndex).x2 = endPt.X
                        objSketchLineSegments(lineSegIndex).y2 = endPt.Y
                    End If
                End If
            Else
                'Objects are only lines
                EndPointOnLine = objSketchLineSegments(lineSegIndex).IsPointOnLine(startPt.X, startPt.Y)
                StartPtOnLine = objSketchLineSegments(lineSegIndex).IsPointOnLine(endPt.X, endPt.Y)
                FilletFeatureLineSeg.x1 = startPt.X
                FilletFeatureLineSeg.y1 = startPt.Y
                FilletFeatureLineSeg.x2 = endPt.X
                FilletFeatureLineSeg.y2 = endPt.Y
                FilletFeatureLineSeg.ArcCenterX = centerPt.X
                FilletFeatureLineSeg.ArcCenterY = centerPt.Y
                'Get the line that contains one of either the start or end point of the pline 2 that
                'intersects with the fillet area and assign it to be connected to the fillet.
                If EndPointOnLine Then
                    'Ensure start point of line connects to the fillet area i.e. replace the startPt
                    LineSeg1.x1 = objSketchLineSegments(lineSegIndex).x1
                    LineSeg1.y1 = objSketchLineSegments(lineSegIndex).y1
                    LineSeg1.x2 = objSketchLineSegments(lineSegIndex).x2
                    LineSeg1.y2 = objSketchLineSegments(lineSegIndex).y2
                ElseIf StartPtOnLine Then
                    'Ensure start point of line connects to the fillet area i.e. replace the endPt
                    LineSeg2.x1 = objSketchLineSegments(lineSegIndex).x1
                    LineSeg2.y1 = objSketchLineSegments(lineSegIndex).y1
                    LineSeg2.x2 = objSketchLineSegments(lineSegIndex).x2
                    LineSeg2.y2 = objSketchLineSegments(lineSegIndex).y2
                End If
            End If
        Next
        'find intersection pt between the two polyline segments.
        LineSeg1.Intersect(LineSeg2, IntersectPt)
        ' Second pass: each segment that holds a cut point and the corner has its corner end moved
        ' onto that cut point. Arcs are treated as always holding the corner, so only their own
        ' IsPointOnCurve tests decide.
        For lineSegIndex = 0 To UBound(objSketchLineSegments)
            Dim ArcStartPtToLine1 As Double, ArcStartPtToLine2 As Double, ArcEndPtToLine1 As Double, ArcEndPtToLine2 As Double
            Dim tolValue As Double = 0.00001
            If objSketchLineSegments(lineSegIndex).segType = clsLineSegment.enumsegType.ARC Then
                EndPointOnLine = objSketchLineSegments(lineSegIndex).IsPointOnCurve(startPt.X, startPt.Y)
                StartPtOnLine = objSketchLineSegments(lineSegIndex).IsPointOnCurve(endPt.X, endPt.Y)
                IsIntersectPtOnLine = True
            Else
                EndPointOnLine = objSketchLineSegments(lineSegIndex).IsPointOnLine(startPt.X, startPt.Y)
                StartPtOnLine = objSketchLineSegments(lineSegIndex).IsPointOnLine(endPt.X, endPt.Y)
                IsIntersectPtOnLine = objSketchLineSegments(lineSegIndex).IsPointOnLine(IntersectPt.X, IntersectPt.Y)
            End If
            ' Each gap is rounded to decPlaces (4) before comparing with tolValue 0.00001, so both
            ' gaps must round to zero: x1/y1 is moved only when it equals the corner to 4 places,
            ' otherwise x2/y2 is moved. E.g. a corner at (50, 20) and x1/y1 at (50.00003, 20)
            ' counts as a match.
            If IsIntersectPtOnLine = True And EndPointOnLine = True Then
                'Ensure start point of line connects to the fillet area
                ArcStartPtToLine1 = Math.Abs(IntersectPt.X - objSketchLineSegments(lineSegIndex).x1)
                ArcStartPtToLine2 = Math.Abs(IntersectPt.Y - objSketchLineSegments(lineSegIndex).y1)
                ArcEndPtToLine1 = Math.Abs(IntersectPt.X - objSketchLineSegments(lineSegIndex).x2)
                ArcEndPtToLine2 = Math.Abs(IntersectPt.Y - objSketchLineSegments(lineSegIndex).y2)
                'Replace the point closest to the fillet area
                ArcStartPtToLine1 = Math.Round(ArcStartPtToLine1, decPlaces)
                ArcStartPtToLine2 = Math.Round(ArcStartPtToLine2, decPlaces)
                ArcEndPtToLine1 = Math.Round(ArcEndPtToLine1, decPlaces)
                ArcEndPtToLine2 = Math.Round(ArcEndPtToLine2, decPlaces)
                If ArcStartPtToLine1 <= tolValue And ArcStartPtToLine2 <= tolValue Then
                    'Connect the arc to the startPt of the intersection poly  - replace the curve pt
                    objSketchLineSegments(lineSegIndex).x1 = startPt.X
                    objSketchLineSegments(lineSegIndex).y1 = startPt.Y
                Else
                    objSketchLineSegments(lineSegIndex).x2 = startPt.X
                    objSketchLineSegments(lineSegIndex).y2 = startPt.Y
                End If
            ElseIf IsIntersectPtOnLine = True And StartPtOnLine = True Then
                'Ensure start point of line connects to the fillet area
                ArcStartPtToLine1 = Math.Abs(IntersectPt.X - objSketchLineSegments(lineSegIndex).x1)
                ArcStartPtToLine2 = Math.Abs(IntersectPt.Y - objSketchLineSegments(lineSegIndex).y1)
                ArcEndPtToLine1 = Math.Abs(IntersectPt.X - objSketchLineSegments(lineSegIndex).x2)
                ArcEndPtToLine2 = Math.Abs(IntersectPt.Y - objSketchLineSegments(lineSegIndex).y2)
                'Replace the point closest to the fillet area
                ArcStartPtToLine1 = Math.Round(ArcStartPtToLine1, decPlaces)
                ArcStartPtToLine2 = Math.Round(ArcStartPtToLine2, decPlaces)
                ArcEndPtToLine1 = Math.Round(ArcEndPtToLine1, decPlaces)
                ArcEndPtToLine2 = Math.Round(ArcEndPtToLine2, decPlaces)
                If ArcStartPtToLine1 <= tolValue And ArcStartPtToLine2 <= tolValue Then
                    objSketchLineSegments(lineSegIndex).x1 = endPt.X
                    objSketchLineSegments(lineSegIndex).y1 = endPt.Y
                Else
                    objSketchLineSegments(lineSegIndex).x2 = endPt.X
                    objSketchLineSegments(lineSegIndex).y2 = endPt.Y
                End If
            End If
        Next

        ' For a fillet the appended segment becomes an arc; CalcIncludeAngle is called with the
        ' flag True and, when that result exceeds 180, again with False, and the later result is
        ' stored.
        If bFillet = True Then
            'add ARC to objSketchLineSegments for the fillets/arcs
            FilletFeatureLineSeg.segType = clsLineSegment.enumsegType.ARC
            Dim dIncAngle As Double

            dIncAngle = FilletFeatureLineSeg.CalcIncludeAngle(FilletFeatureLineSeg.ArcCenterX, FilletFeatureLineSeg.ArcCenterY, True)
            If dIncAngle > 180 Then
                dIncAngle = FilletFeatureLineSeg.CalcIncludeAngle(FilletFeatureLineSeg.ArcCenterX, FilletFeatureLineSeg.ArcCenterY, False)
            End If
            FilletFeatureLineSeg.IncludeAngle = dIncAngle

            ArrayIndex = ArrayIndex + 1
        Else
            ' A chamfer is stored as a straight LINE from startPt to endPt with no included angle.
            FilletFeatureLineSeg.segType = clsLineSegment.enumsegType.LINE
            FilletFeatureLineSeg.IncludeAngle = 0
            ArrayIndex = ArrayIndex + 1
        End If

        ' After the second For loop lineSegIndex equals UBound + 1, so this grows the array by
        ' exactly one slot and CopyTo writes the new segment there. E.g. four segments (0 to 3)
        ' leave lineSegIndex at 4, giving five elements with the new one at index 4.
        ReDim Preserve objSketchLineSegments(lineSegIndex)
        FilletFeatureLineSegArr.CopyTo(objSketchLineSegments, lineSegIndex)

        Return objSketchLineSegments

    End Function

    ''' <summary>
    ''' Finds the centre of an arc of the given radius through P1 and P2 and returns it through
    ''' CenterX and CenterY. Direction 2 swaps the endpoints and a negative Radius turns to the
    ''' other side, each choosing between the two possible centres. The centre is reached from ptA
    ''' by turning away from the chord direction by v, the base angle of the isosceles triangle
    ''' formed by the chord and two radii.
    ''' </summary>
    Private Function GetArcCenter(ByRef P1 As System.Drawing.PointF, ByRef P2 As System.Drawing.PointF, ByRef Radius As Double, ByRef Direction As Integer, ByRef CenterX As Double, ByRef CenterY As Double)

        Dim Angle As Double
        Dim v As Double
        Dim dist As Double
        Dim halfbase As Double
        Dim ptA, ptB, Pt3 As System.Drawing.PointF

        If Direction = 2 Then
            ptA = New System.Drawing.PointF(P2.X, P2.Y)
            ptB = New System.Drawing.PointF(P1.X, P1.Y)
        Else
            ptA = New System.Drawing.PointF(P1.X, P1.Y)
            ptB = New System.Drawing.PointF(P2.X, P2.Y)
        End If

        Angle = CalculateAngle(ptA, ptB)
        dist = PointDistance(ptA, ptB) / 2

        v = Math.Abs(Radius)

        ' Math.Abs keeps the square root defined when |Radius| is less than half the chord length.
        halfbase = Math.Sqrt(Math.Abs(Radius ^ 2 - dist ^ 2))

        ' Coincident endpoints give dist 0, which would divide by zero in the Atan, so a right
        ' angle is used instead.
        If dist = 0 Then
            v = Math.PI / 2
        Else
            v = Math.Atan(halfbase / dist)
        End If

        If Radius < 0 Then
            Angle = Angle - v
        Else
            Angle = Angle + v
        End If

        ' E.g. P1 (0,0), P2 (2,0), Radius 2, Direction 1: Angle 0, dist 1, halfbase √3, v = π/3,
        ' so the centre is (1, 1.732), which is 2 from both points.
        Pt3 = New System.Drawing.PointF(ptA.X + Math.Abs(Radius) * Math.Cos(Angle), ptA.Y + Math.Abs(Radius) * Math.Sin(Angle))

        CenterX = Pt3.X
        CenterY = Pt3.Y

    End Function

    ''' <summary>
    ''' Returns the direction from P1 to P2 in radians, counterclockwise from +X, from 0 up to but
    ''' not including 2π; identical points give 0. Vertical and horizontal cases are handled first
    ''' so the slope below never divides by zero.
    ''' </summary>
    Private Function CalculateAngle(ByRef P1 As System.Drawing.PointF, ByRef P2 As System.Drawing.PointF) As Double


        If P1 = P2 Then
            CalculateAngle = 0
        Else
            Dim Angle As Double

            If P1.X = P2.X Then

                Angle = Math.PI / 2

                If P1.Y > P2.Y Then
                    Angle = Angle + Math.PI
                End If

            ElseIf P1.Y = P2.Y Then

                Angle = 0

                If P1.X > P2.X Then
                    Angle = Angle + Math.PI
                End If

            Else
                ' Atan of the absolute slope gives a first-quadrant angle, which the branches
                ' below map into the right quadrant. E.g. P1 (0,0), P2 (-1,-1): atan(1) = π/4, and
                ' P1 is right of and above P2, so Quadrant III gives 5π/4.
                Angle = Math.Atan(Math.Abs((P2.Y - P1.Y) / (P2.X - P1.X)))

                'Adjust for quadrant

                If P1.X > P2.X And P1.Y < P2.Y Then

                    'Quadrant II

                    Angle = Math.PI - Angle

                ElseIf P1.X > P2.X And P1.Y > P2.Y Then

                    'Quadrant III

                    Angle = Angle + Math.PI

                ElseIf P1.X < P2.X And P1.Y > P2.Y Then
                    'Quadrant IV

                    Angle = (2 * Math.PI) - Angle

                End If
            End If

            CalculateAngle = Angle

        End If


    End Function

    Public Function PointDistance(ByRef P1 As System.Drawing.PointF, ByRef P2 As System.Drawing.PointF) As Double

        ' Euclidean distance between the two points, e.g. (0,0) to (3,4) gives 5.
        PointDistance = Math.Sqrt((P2.X - P1.X) ^ 2 + (P2.Y - P1.Y) ^ 2)

    End Function


    ''' <summary>
    ''' Applies a fillet or chamfer feature to a sketch outline: for each face of the feature it
    ''' reads the corner's start, end and centre points and hands them to
    ''' EliminateAndAddLineSegsToSketch. Simple fillets pass their DefaultRadius in millimetres with
    ''' bFillet True; chamfers pass bFillet False, so the added segment is a straight line. A
    ''' definition of any other type returns the array as it came in. Any exception is caught
    ''' without action and the function then returns Nothing.
    ''' </summary>
    Private Function AdjustChamferOrFilletLineSegsToSketch(ByRef objSketchLineSegments() As clsLineSegment, ByRef ObjFeature As Feature, ByRef objComponent As Component2, ByVal InAssy As Boolean) As clsLineSegment()
        Dim Chmfrdef As IChamferFeatureData2
        Dim FilletTyp, FaceEdgObjFeature, FaceEdges As Object
        Dim ActFilletRadius As Double
        Dim ObjFilletEdgeStartCen, ObjFilletEdgeEndPt, ObjFilletEdgeCenPt As Point
        Dim OrigLineSegs() As clsLineSegment

        ' OrigLineSegs is a separate array holding the incoming segments; objSketchLineSegments
        ' must not be Nothing here because its Length is read outside the Try.
        ReDim Preserve OrigLineSegs(objSketchLineSegments.Length - 1)
        objSketchLineSegments.CopyTo(OrigLineSegs, 0)

        Try
            FilletTyp = ObjFeature.GetDefinition

            If TypeOf (FilletTyp) Is ISimpleFilletFeatureData2 Then
                ActFilletRadius = CType(FilletTyp, ISimpleFilletFeatureData2).DefaultRadius
                ActFilletRadius = ActFilletRadius * 1000
                'Replace existing FilletFeatEnd1Pts with Fillet End point
                'Replace existing FilletFeatCenPts with Fillet Center point
                FaceEdgObjFeature = ObjFeature.GetFaces
                For Each ObjFeatFace As Face2 In FaceEdgObjFeature
                    FaceEdges = ObjFeatFace.GetEdges
                    ObjFilletEdgeStartCen = New Point(0.0#, 0.0#)
                    ObjFilletEdgeEndPt = New Point(0.0#, 0.0#)
                    ObjFilletEdgeCenPt = New Point(0.0#, 0.0#)
                    'Assign original fillet end point parameters for the Base Sketch of the Fillet Feature
                    GetFilletOrChamferCenterAndEndPoints(FaceEdges, ObjFilletEdgeStartCen, ObjFilletEdgeEndPt, ObjFilletEdgeCenPt)
                    ' OrigLineSegs goes in ByRef and is resized inside the call, so each face's
                    ' new segment is appended to the same array and the next face works on the
                    ' enlarged outline; after the loop both variables hold the result of the last
                    ' face.
                    objSketchLineSegments = EliminateAndAddLineSegsToSketch(OrigLineSegs, ObjFilletEdgeStartCen, ObjFilletEdgeEndPt, ObjFilletEdgeCenPt, ActFilletRadius, True)
                Next

            ElseIf TypeOf (FilletTyp) Is IChamferFeatureData2 Then
                ' ActFilletRadius is not assigned in this branch, so it keeps its default of 0.
                Chmfrdef = FilletTyp
                FaceEdgObjFeature = ObjFeature.GetFaces
                For Each ObjFeatFace As Face2 In FaceEdgObjFeature
                    FaceEdges = ObjFeatFace.GetEdges
                    ObjFilletEdgeStartCen = New Point(0.0#, 0.0#)
                    ObjFilletEdgeEndPt = New Point(0.0#, 0.0#)
                    ObjFilletEdgeCenPt = New Point(0.0#, 0.0#)
                    'Assign original fillet end point parameters for the Base Sketch of the Fillet Feature
                    GetFilletOrChamferCenterAndEndPoints(FaceEdges, ObjFilletEdgeStartCen, ObjFilletEdgeEndPt, ObjFilletEdgeCenPt)
                    objSketchLineSegments = EliminateAndAddLineSegsToSketch(OrigLineSegs, ObjFilletEdgeStartCen, ObjFilletEdgeEndPt, ObjFilletEdgeCenPt, ActFilletRadius, False)
                Next
            End If
            Return objSketchLineSegments
        Catch ex As Exception
        End Try

    End Function

End Class 'clsSWFunc
