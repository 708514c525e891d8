''' <summary>One piece of an outline: a straight line from (x1, y1) to (x2, y2); an arc from (x1, y1) to
''' (x2, y2) turning IncludeAngle degrees (positive counter-clockwise); or a circle with centre (x1, y1)
''' and Diameter.</summary>
<Serializable>
Public Class clsLineSegment

    Public Enum enumsegType
        [LINE] = 0
        LineSeg = [LINE]
        SEGTYPE_straightLine = [LINE]
        SEG_LINE = [LINE]
        linear = [LINE]
        segLINE = [LINE]
        segType_LINE = [LINE]
        senLine = [LINE]
        stLine = [LINE]
        stStraight = [LINE]
        straight = [LINE]
        cwCurve = [LINE]
        Arc = 1
        ArcSeg = Arc
        ArcSegment = Arc
        SEG_ANGLE = Arc
        segARC = Arc
        senArc = Arc
        stArc = Arc
        cwCurveArc = Arc
        includeangle = Arc
        Circle = 2
        SEG_CIRCLE = Circle
        eSegTypeCircle = Circle
        stCirle = Circle
        cwCurveRing = Circle
        senBall = Circle
        Dot = 3
        segPoint = Dot
        Hole = 4
        CentreArc = 5
        LSEG_CENTRE = CentreArc
        midpoint = CentreArc
        Start = 6
        stStart = Start
    End Enum

    Public Name As String = ""
    Public exportedName As String = ""
    Public segType As enumsegType = enumsegType.Line
    Public x1 As Double = 0
    Public y1 As Double = 0
    Public x2 As Double = 0
    Public y2 As Double = 0
    Public IncludeAngle As Double = 0
    Public Diameter As Double = 0
    Public highlightX As Double = 0
    Public highlightY As Double = 0
    Public highlightZ As Double = 0
    Public SWSketchId As String = ""

    Public Sub SetSketchId(ByVal IdIn As String)
        SWSketchId = IdIn
    End Sub

    Public ReadOnly Property IsCircle() As Boolean
        Get
            Return segType = enumsegType.Circle OrElse Math.Abs(IncludeAngle) >= 360
        End Get
    End Property

    Public ReadOnly Property IsArc() As Boolean
        Get
            Return Not IsCircle AndAlso (segType = enumsegType.Arc OrElse IncludeAngle <> 0)
        End Get
    End Property

    ''' <summary>Straight distance between the end points.</summary>
    Private Function Chord() As Double
        Return Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
    End Function

    ''' <summary>Radius of an arc or circle, 0 for a line.</summary>
    Public Function Radius() As Double
        If IsCircle Then Return Diameter / 2
        If Not IsArc Then Return 0
        Return Chord() / (2 * Math.Sin(Math.Abs(IncludeAngle) * Math.PI / 360))
    End Function

    ''' <summary>Length along the segment: the line, the arc, or the circumference.</summary>
    Public ReadOnly Property Length() As Double
        Get
            If IsCircle Then Return Math.PI * Diameter
            If IsArc Then Return Radius() * Math.Abs(IncludeAngle) * Math.PI / 180
            Return Chord()
        End Get
    End Property

    ''' <summary>A point in double precision.</summary>
    Private Structure XY
        Public X As Double
        Public Y As Double
        Public Sub New(ByVal xIn As Double, ByVal yIn As Double)
            X = xIn
            Y = yIn
        End Sub
    End Structure

    ''' <summary>Centre of an arc or circle; the mid point of a line.</summary>
    Private Function Centre() As XY
        If IsCircle Then Return New XY(x1, y1)
        If Not IsArc Then Return New XY((x1 + x2) / 2, (y1 + y2) / 2)
        Dim mx As Double = (x1 + x2) / 2
        Dim my As Double = (y1 + y2) / 2
        Dim c As Double = Chord()
        If c = 0 Then Return New XY(x1, y1)
        ' Distance from the chord's mid point to the centre, on the left of the chord for a
        ' counter-clockwise (positive) arc of less than 180 degrees.
        Dim d As Double = (c / 2) / Math.Tan(IncludeAngle * Math.PI / 360)
        Return New XY(mx - d * (y2 - y1) / c, my + d * (x2 - x1) / c)
    End Function

    ''' <summary>Centre of an arc or circle into (x, y); True for an arc or circle, False for a line (whose mid
    ''' point is given).</summary>
    Public Function GetCentre(ByRef x As Double, ByRef y As Double) As Boolean
        Dim c As XY = Centre()
        x = c.X
        y = c.Y
        Return IsCircle OrElse IsArc
    End Function

    Public ReadOnly Property CenterX() As Double
        Get
            Return Centre().X
        End Get
    End Property

    Public ReadOnly Property CenterY() As Double
        Get
            Return Centre().Y
        End Get
    End Property

    ''' <summary>The include angle in degrees of an arc about the centre (cx, cy) from (x1, y1) to (x2, y2);
    ''' Clockwise gives a negative angle.</summary>
    Public Function CalcIncludeAngle(ByVal cx As Double, ByVal cy As Double, ByVal Clockwise As Boolean) As Double
        Dim a1 As Double = Math.Atan2(y1 - cy, x1 - cx)
        Dim a2 As Double = Math.Atan2(y2 - cy, x2 - cx)
        Dim sweep As Double = (a2 - a1) * 180 / Math.PI
        If Clockwise Then
            While sweep >= 0 : sweep -= 360 : End While
        Else
            While sweep <= 0 : sweep += 360 : End While
        End If
        Return sweep
    End Function

    ''' <summary>Bounding box of the segment: a line by its end points, a circle by its full extent, an arc
    ''' by its end points and the points where it crosses the axes through its centre.</summary>
    Public Sub GetBounds(ByRef xMin As Double, ByRef yMin As Double, ByRef xMax As Double, ByRef yMax As Double)
        xMin = Math.Min(x1, x2) : xMax = Math.Max(x1, x2)
        yMin = Math.Min(y1, y2) : yMax = Math.Max(y1, y2)
        If Not (IsCircle OrElse IsArc) Then Exit Sub
        Dim c As XY = Centre()
        Dim r As Double = Radius()
        If IsCircle Then
            xMin = c.X - r : xMax = c.X + r : yMin = c.Y - r : yMax = c.Y + r
            Exit Sub
        End If
        ' Walk from the start angle through the sweep and take in every quarter point passed.
        Dim StartAngle As Double = Math.Atan2(y1 - c.Y, x1 - c.X) * 180 / Math.PI
        For q As Integer = 0 To 3
            Dim a As Double = q * 90
            Dim Offset As Double = (a - StartAngle) Mod 360
            If IncludeAngle > 0 Then
                If Offset < 0 Then Offset += 360
                If Offset > IncludeAngle Then Continue For
            Else
                If Offset > 0 Then Offset -= 360
                If Offset < IncludeAngle Then Continue For
            End If
            Dim px As Double = c.X + r * Math.Cos(a * Math.PI / 180)
            Dim py As Double = c.Y + r * Math.Sin(a * Math.PI / 180)
            xMin = Math.Min(xMin, px) : xMax = Math.Max(xMax, px)
            yMin = Math.Min(yMin, py) : yMax = Math.Max(yMax, py)
        Next
    End Sub

    ''' <summary>Angle in degrees (0 to 360) from the negative X axis, turning clockwise, to the direction from the
    ''' first to the second point, i.e. 180 less that direction's angle: a component's turn and a slot's angle are
    ''' read back from it.</summary>
    Public Function AbsAngle() As Double
        Dim a As Double = Math.Atan2(y2 - y1, x1 - x2) * 180 / Math.PI
        If a < 0 Then a += 360
        Return a
    End Function

    ''' <summary>Distance between the point (x, y) and the nearest point of the segment.</summary>
    Public Function GetDistance(ByVal x As Double, ByVal y As Double) As Double
        If IsCircle OrElse IsArc Then
            Dim c As XY = Centre()
            Dim ToCircle As Double = Math.Abs(Math.Sqrt((x - c.X) ^ 2 + (y - c.Y) ^ 2) - Radius())
            If IsCircle Then Return ToCircle
            ' Inside the sweep the nearest point is on the arc, outside it is one of the end points.
            Dim Offset As Double = (Math.Atan2(y - c.Y, x - c.X) - Math.Atan2(y1 - c.Y, x1 - c.X)) * 180 / Math.PI
            If IncludeAngle > 0 Then
                If Offset < 0 Then Offset += 360
                If Offset <= IncludeAngle Then Return ToCircle
            Else
                If Offset > 0 Then Offset -= 360
                If Offset >= IncludeAngle Then Return ToCircle
            End If
            Return Math.Min(Math.Sqrt((x - x1) ^ 2 + (y - y1) ^ 2), Math.Sqrt((x - x2) ^ 2 + (y - y2) ^ 2))
        End If
        Dim dx As Double = x2 - x1
        Dim dy As Double = y2 - y1
        Dim l2 As Double = dx * dx + dy * dy
        Dim t As Double = 0
        If l2 > 0 Then t = Math.Max(0, Math.Min(1, ((x - x1) * dx + (y - y1) * dy) / l2))
        Return Math.Sqrt((x - (x1 + t * dx)) ^ 2 + (y - (y1 + t * dy)) ^ 2)
    End Function

    ''' <summary>True when (x, y) lies on the straight segment within ToleranceIn.</summary>
    Public Function IsPointOnLine(ByVal x As Double, ByVal y As Double, Optional ByVal ToleranceIn As Double = 0.000001) As Boolean
        Return GetDistance(x, y) <= ToleranceIn
    End Function

    ''' <summary>True when (x, y) lies on the arc or circle within ToleranceIn.</summary>
    Public Function IsPointOnCurve(ByVal x As Double, ByVal y As Double, Optional ByVal ToleranceIn As Double = 0.000001) As Boolean
        Return GetDistance(x, y) <= ToleranceIn
    End Function

    ''' <summary>True when (x, y) is one of the end points (to within 0.0001).</summary>
    Public Function isEndPoint(ByVal x As Single, ByVal y As Single) As Boolean
        Const Tolerance As Double = 0.0001
        Return (Math.Abs(x - x1) < Tolerance AndAlso Math.Abs(y - y1) < Tolerance) OrElse
               (Math.Abs(x - x2) < Tolerance AndAlso Math.Abs(y - y2) < Tolerance)
    End Function

    ''' <summary>Intersection of the straight lines through this segment and OtherIn. False when they are
    ''' parallel.</summary>
    Public Function GetIntersect(ByVal OtherIn As clsLineSegment, ByRef x As Double, ByRef y As Double) As Boolean
        Dim d1x As Double = x2 - x1
        Dim d1y As Double = y2 - y1
        Dim d2x As Double = OtherIn.x2 - OtherIn.x1
        Dim d2y As Double = OtherIn.y2 - OtherIn.y1
        Dim Denominator As Double = d1x * d2y - d1y * d2x
        If Math.Abs(Denominator) < 0.000000001 Then Return False
        Dim t As Double = ((OtherIn.x1 - x1) * d2y - (OtherIn.y1 - y1) * d2x) / Denominator
        x = x1 + t * d1x
        y = y1 + t * d1y
        Return True
    End Function

    ''' <summary>Intersection of the straight lines through this segment and OtherIn, in PointIn. False when
    ''' they are parallel.</summary>
    Public Function Intersect(ByVal OtherIn As clsLineSegment, ByRef PointIn As PointF) As Boolean
        Dim x, y As Double
        If Not GetIntersect(OtherIn, x, y) Then Return False
        PointIn = New PointF(CSng(x), CSng(y))
        Return True
    End Function

    ''' <summary>Turns the segment by AngleIn degrees (counter-clockwise) about the point (cx, cy), by
    ''' default the origin.</summary>
    Public Sub Rotate(ByVal AngleIn As Double, Optional ByVal cx As Double = 0, Optional ByVal cy As Double = 0)
        Dim r As Double = AngleIn * Math.PI / 180
        Dim c As Double = Math.Cos(r)
        Dim s As Double = Math.Sin(r)
        Dim nx1 As Double = cx + (x1 - cx) * c - (y1 - cy) * s
        Dim ny1 As Double = cy + (x1 - cx) * s + (y1 - cy) * c
        Dim nx2 As Double = cx + (x2 - cx) * c - (y2 - cy) * s
        Dim ny2 As Double = cy + (x2 - cx) * s + (y2 - cy) * c
        x1 = nx1 : y1 = ny1 : x2 = nx2 : y2 = ny2
    End Sub

    ''' <summary>Mirrors the segment about the Y axis, as a bottom-side placement does; an arc then turns the other way.</summary>
    Public Sub Reflect()
        x1 = -x1
        x2 = -x2
        If Not IsCircle Then IncludeAngle = -IncludeAngle
    End Sub

    ''' <summary>Swaps the end points; an arc then turns the other way.</summary>
    Public Sub Reverse()
        Dim tx As Double = x1
        Dim ty As Double = y1
        x1 = x2 : y1 = y2
        x2 = tx : y2 = ty
        If Not IsCircle Then IncludeAngle = -IncludeAngle
    End Sub

    ''' <summary>This segment's share of the signed area of a closed outline (positive when the outline runs
    ''' counter-clockwise): the trapezoid under the chord plus the circular segment an arc adds; a circle
    ''' gives its full area.</summary>
    Public Function SignedAreaPart() As Double
        If IsCircle Then Return Math.PI * Diameter * Diameter / 4
        Dim Area As Double = (x1 * y2 - x2 * y1) / 2
        If IsArc Then
            Dim r As Double = Radius()
            Dim a As Double = Math.Abs(IncludeAngle) * Math.PI / 180
            Area += Math.Sign(IncludeAngle) * r * r * (a - Math.Sin(a)) / 2
        End If
        Return Area
    End Function

    ''' <summary>Puts a copy of this segment into ArrayIn at IndexIn.</summary>
    Public Sub CopyTo(ByVal ArrayIn As clsLineSegment(), ByVal IndexIn As Integer)
        ArrayIn(IndexIn) = Copy()
    End Sub

    Public Function Copy() As clsLineSegment
        Return CType(MemberwiseClone(), clsLineSegment)
    End Function

End Class
