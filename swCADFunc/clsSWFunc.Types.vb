' Defines the geometry and naming helpers used by the partial clsSWFunc class. It provides a 2D
' point with distance and rotation, and an outline model that collects SolidWorks curves and
' tracks their extent in a chosen plane. A hashtable subclass picks the outer outline from a set
' of outlines. Each outline is built by constructing clsOutline with an orientation and then
' calling AddCurve once per curve. After the outlines are stored in an OutlineHashtable, SetOuter
' selects the largest one. Keyboard hook events are forwarded as SWKeypress, and feature names are
' split into name and number according to global options.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports swStd
Imports cwCollaboration
Imports cwOPTDEF.clsOptions
Imports cwUDTTreeCtl
Imports cwUDTDEF
Imports swCADFunc.clsTables
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst


Partial Public Class clsSWFunc



#Region "Supporting classes"

#Region "Point"
    Public Class Point
        Public X As Double
        Public Y As Double
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(x As Double, y As Double)
            Me.New()
            Me.X = x
            Me.Y = y
        End Sub

        ''' <summary>
        ''' Euclidean distance between the two points, e.g. (0,0) to (3,4) gives 5.
        ''' </summary>
        Public Function GetDistance(pt As Point) As Double
            Return Math.Sqrt(Math.Pow(Me.X - pt.X, 2) + Math.Pow(Me.Y - pt.Y, 2))
        End Function

        ''' <summary>
        ''' Rotates counterclockwise about Origin by an angle in degrees and returns a new point,
        ''' leaving Me unchanged. Only exactly 0 or 360 take the shortcut copy; other multiples of
        ''' 360 go through the trigonometry.
        ''' </summary>
        Public Function Rotate(Origin As Point, RotationAngle As Double) As Point

            If RotationAngle <> 360 And RotationAngle <> 0 Then
                RotationAngle = RotationAngle / 180 * Math.PI
                ' CSng rounds each rotated offset to single precision, so results keep about seven
                ' significant digits; rotating (1,0) by 90 about (0,0) yields roughly (6E-17, 1)
                ' rather than an exact 0.
                Dim X1 As Double = CSng((Me.X - Origin.X) * Math.Cos(RotationAngle) - (Me.Y - Origin.Y) * Math.Sin(RotationAngle))
                Dim Y1 As Double = CSng((Me.Y - Origin.Y) * Math.Cos(RotationAngle) + (Me.X - Origin.X) * Math.Sin(RotationAngle))
                Return (New Point(X1 + Origin.X, Y1 + Origin.Y))
            Else
                Return (New Point(Me.X, Me.Y))
            End If
        End Function

    End Class
#End Region

#Region "OutlineHashtable"
    Public Class OutlineHashtable
        Inherits Hashtable
        Private maxHorizontalLength As Double
        Private maxVerticalLength As Double
        Private mouterOutline As clsOutline

        Public ReadOnly Property OuterOutline() As clsOutline
            Get
                Return mouterOutline
            End Get
        End Property
        ''' <summary>
        ''' Values must be clsOutline, read here through late binding under Option Strict Off. The
        ''' maxima start at 0 and are never reset, so a later call only picks an outline larger than
        ''' the previous winner. If nothing qualifies, OuterOutline stays Nothing, and IsOuter is
        ''' not set here.
        ''' </summary>
        Public Sub SetOuter()
            For Each obj As Object In MyBase.Values
                ' Both lengths must strictly exceed the running maxima, so a wider but shorter
                ' outline does not replace the current one.
                If obj.HorizontalLength > maxHorizontalLength And obj.VerticalLength > maxVerticalLength Then
                    maxHorizontalLength = obj.HorizontalLength
                    maxVerticalLength = obj.VerticalLength
                    mouterOutline = DirectCast(obj, clsOutline)
                End If
            Next
        End Sub

        Public Overrides Sub Add(key As Object, value As Object)
            MyBase.Add(key, value)
        End Sub

    End Class

    Public Class clsOutlineCurve
        Public swCurve As Curve = Nothing
        Public nType As swSelectType_e = 0
        Public swEntity As Entity = Nothing
    End Class

    Public Class clsOutline

        Public lIndex As Long

        ''' <summary>
        ''' Selects the projection plane: 1 uses (X, Y), 2 uses (X, -Z), 3 uses (-Z, Y). Any other
        ''' value leaves both vertices at (0,0).
        ''' </summary>
        Private mOrientation As Integer
        Private hashCurves As Hashtable
        Private Leftmost As Double
        Private rightMost As Double
        Private topMost As Double
        Private bottomMost As Double
        ''' <summary>
        ''' Twice the largest radius of any closed circular curve added so far.
        ''' </summary>
        Private diameter As Double
        Private mIsOuter As Boolean
        Private mIsCircle As Boolean = False
        ''' <summary>
        ''' Stays True until the first curve that reaches the endpoint branch, which then seeds the
        ''' bounds instead of widening them.
        ''' </summary>
        Private firstCurve As Boolean = True
        Public ReadOnly Property IsCircle() As Boolean
            Get
                Return mIsCircle
            End Get
        End Property
        Public Property IsOuter() As Boolean
            Get
                Return mIsOuter
            End Get
            Set(value As Boolean)
                mIsOuter = value
            End Set
        End Property
        ''' <summary>
        ''' For a circle this is the diameter; otherwise it is the larger of the diameter and the
        ''' vertical span. For example, a circle of diameter 10 plus lines spanning 8 gives 10.
        ''' </summary>
        Public ReadOnly Property VerticalLength() As Double
            Get
                If mIsCircle And Me.diameter <> 0 Then
                    Return Me.diameter
                ElseIf Me.diameter > Me.topMost - Me.bottomMost Then
                    Return Me.diameter
                Else
                    Return Me.topMost - Me.bottomMost
                End If

            End Get
        End Property
        Public ReadOnly Property HorizontalLength() As Double
            Get
                If mIsCircle And Me.diameter <> 0 Then
                    Return Me.diameter
                ElseIf Me.diameter > Me.rightMost - Me.Leftmost Then
                    Return Me.diameter
                Else
                    Return Me.rightMost - Me.Leftmost
                End If
            End Get
        End Property

        Public ReadOnly Property Curves() As Hashtable
            Get
                Return hashCurves
            End Get
        End Property

        ''' <summary>
        ''' Only the curve's start and end points feed the bounds, so a partial arc that bulges past
        ''' its endpoints is not counted beyond them.
        ''' </summary>
        Private Sub SetExtremities(swCurve As Curve)
            Dim firstVertex As New Point
            Dim SecondVertex As New Point
            Dim dStartParam As Double
            Dim dEndParam As Double
            Dim vEndPts As Object
            Dim startPt As Object
            Dim endPt As Object
            Dim bClosed As Boolean
            Dim btmpPeriodic As Boolean
            swCurve.GetEndParams(dStartParam, dEndParam, bClosed, btmpPeriodic)
            ' Evaluate returns an array whose elements 0 to 2 are the x, y and z coordinates used
            ' by the orientation cases below.
            startPt = swCurve.Evaluate(dStartParam)
            endPt = swCurve.Evaluate(dEndParam)

            ' A closed curve with circle data contributes only to diameter and returns early,
            ' leaving the bounds and firstCurve untouched. Element 6 of CircleParams is the
            ' radius. A closed curve without circle data falls through to the endpoint logic.
            If bClosed Then
                vEndPts = swCurve.CircleParams
                If vEndPts IsNot Nothing Then
                    If vEndPts.Length > 6 Then
                        If diameter < vEndPts(6) * 2 Then
                            diameter = vEndPts(6) * 2
                        End If
                        Return
                    End If
                End If

            End If

            Select Case mOrientation
                Case 3
                    firstVertex.X = -startPt(2) : firstVertex.Y = startPt(1)
                    SecondVertex.X = -endPt(2) : SecondVertex.Y = endPt(1)
                Case 2
                    firstVertex.X = startPt(0) : firstVertex.Y = -startPt(2)
                    SecondVertex.X = endPt(0) : SecondVertex.Y = -endPt(2)
                Case 1
                    firstVertex.X = startPt(0) : firstVertex.Y = startPt(1)
                    SecondVertex.X = endPt(0) : SecondVertex.Y = endPt(1)
            End Select

            ' The first curve sets the box from its two endpoints, ordered so that Leftmost is at
            ' most rightMost and bottomMost is at most topMost.
            If Me.firstCurve = True Then
                If firstVertex.X < SecondVertex.X Then
                    Me.Leftmost = firstVertex.X : Me.rightMost = SecondVertex.X
                Else
                    Me.Leftmost = SecondVertex.X : Me.rightMost = firstVertex.X
                End If
                If firstVertex.Y < SecondVertex.Y Then
                    Me.bottomMost = firstVertex.Y : Me.topMost = SecondVertex.Y
                Else
                    Me.bottomMost = SecondVertex.Y : Me.topMost = firstVertex.Y
                End If
            Else
                ' Later curves can only widen the box, one coordinate at a time.
                If firstVertex.X < Me.Leftmost Then Me.Leftmost = firstVertex.X
                If SecondVertex.X < Me.Leftmost Then Me.Leftmost = SecondVertex.X
                If firstVertex.X > Me.rightMost Then Me.rightMost = firstVertex.X
                If SecondVertex.X > Me.rightMost Then Me.rightMost = SecondVertex.X
                If firstVertex.Y > Me.topMost Then Me.topMost = firstVertex.Y
                If SecondVertex.Y > Me.topMost Then Me.topMost = SecondVertex.Y
                If firstVertex.Y < Me.bottomMost Then Me.bottomMost = firstVertex.Y
                If SecondVertex.Y < Me.bottomMost Then Me.bottomMost = SecondVertex.Y

            End If
            Me.firstCurve = False
        End Sub
        ''' <summary>
        ''' A duplicate key makes Hashtable.Add throw before any state changes. mIsCircle is
        ''' overwritten on every call, so it reflects only the most recently added curve.
        ''' </summary>
        Public Sub AddCurve(key As Object, val As clsOutlineCurve)
            Me.hashCurves.Add(key, val)
            Dim swCurve As Curve = val.swCurve
            Dim dStartParam As Double
            Dim dEndParam As Double
            Dim bClosed As Boolean
            Dim btmpPeriodic As Boolean = False

            swCurve.GetEndParams(dStartParam, dEndParam, bClosed, btmpPeriodic)
            If val.swCurve.IsCircle And bClosed Then
                mIsCircle = True
            Else
                mIsCircle = False
            End If
            Me.SetExtremities(val.swCurve)


        End Sub

        Public Sub New(Orientation As Integer)
            MyBase.New()
            mOrientation = Orientation
            ' -1 means no index has been assigned yet.
            lIndex = -1
            hashCurves = New Hashtable
        End Sub

    End Class
#End Region

    Public Class RefDesData
        Public RefDes1 As String
        Public RefDes2 As String
        Public CompName As String
        Public InstanceNum As Integer
    End Class

    Public Class RefDesIndexer
        Public RefDesLetter As String
        Public HighestIndex As Integer
    End Class


#End Region

#Region "Custom Types"

    Private Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

#End Region

#Region "Events"
    Public Delegate Sub SWKeypressEventHandler(ByVal e As swCADFunc.WinHooks.HookEventArgs)
    Public Delegate Sub FillMainFormHolesListEventHandler(ByRef objHolesList As cwUDTDEF.clsHolesList)

    Public Delegate Sub FillModifiedHolesListEventHandler(ByRef objHolesList As cwUDTDEF.clsHolesList, ByRef ObjHoleParameterList As cwUDTDEF.clsHolesList)
    Public Delegate Sub FillModifiedKeepoutListEventHandler(ByRef ObjKeepoutList As cwUDTDEF.clsModifiedKeepouts)

    Public Delegate Sub HighlighFeatureEventHandler(ByRef HighlightPointArray As ArrayList)
    Public Delegate Sub SendFeedbackEventHandler(ByVal MessageIn As String, ByVal ImageNo As Integer)

    Public Delegate Sub GetBoardSideofCurrKeepoutEventHandler(ByRef curKeepoutName As String, ByRef currentIndex As Integer)

    Public Delegate Sub GetCustomNamesAndStateEventHandler()

    Public Delegate Sub WizardCompletedEventHandler()
    Public Delegate Sub SendProgressEventHandler(ByVal No As Integer, ByVal OutOf As Integer)

    Public Delegate Sub GenerateNamesForHoleFeaturesEventHandler()

    Public Delegate Sub ShowCollaborationUIInTaskPaneEventHandler()

    Public Delegate Sub ProgressBarValue(ByVal NoIn As Integer, ByVal OutOf As Integer)
    Public Delegate Sub ShowFeedback(ByVal MessageIn As String, ByVal ImageNo As Integer)


#End Region


    ''' <summary>
    ''' Forwards each keyboard hook notification to listeners of SWKeypress.
    ''' </summary>
    Private Sub objHook_HookInvoked(ByVal sender As Object,
    ByVal e As WinHooks.HookEventArgs) Handles objHook.HookInvoked
        RaiseEvent SWKeypress(e)
    End Sub

#Region "Private subs/functions"

    ''' <summary>
    ''' Splits at the last occurrence of Delimeter. For example, "Hole_12" with "_" returns "Hole"
    ''' and sets Suffix to "12". InStrRev is 1-based and Substring is 0-based, so for a
    ''' one-character delimiter Suffix starts just after it. Without a delimiter, the whole string
    ''' is returned and Suffix is empty.
    ''' </summary>
    Private Function StripSuffix(ByVal StringIn As String, ByVal Delimeter As String, Optional ByRef Suffix As String = "") As String
        Dim intDotPos = InStrRev(StringIn, Delimeter)

        If intDotPos > 0 Then
            StripSuffix = Left(StringIn, intDotPos - 1)
            Suffix = StringIn.Substring(intDotPos)
        Else
            StripSuffix = StringIn
            Suffix = ""
        End If

    End Function

    ''' <summary>
    ''' When SecondaryName is 0, the whole feature name is used for both outputs. Otherwise the name
    ''' is split at the last delimiter chosen by NameDelimiter (1 is "-", 2 is a space, any other
    ''' value is "_"). PrimaryName 0 puts the text before the delimiter into ComponentName; any
    ''' other value swaps the two parts. For example, "R_5" with defaults gives name "R" and number
    ''' "5".
    ''' </summary>
    Private Sub GetComponentDetailsFromSWName(FeatureNameIn As String, ByRef ComponentName As String, ByRef ComponentNumber As String)
        Dim outComponentName As String = ""
        Dim outComponentNumber As String = ""
        Dim NameDelimiter As String

        If cwOPTDEF.clsOptions.Instance.SecondaryName = 0 Then
            ComponentName = FeatureNameIn
            ComponentNumber = FeatureNameIn
            Exit Sub
        End If

        ' This function gets the Name and Number from the Feature name

        Select Case cwOPTDEF.clsOptions.Instance.NameDelimiter
            Case 1 : NameDelimiter = "-"
            Case 2 : NameDelimiter = " "
            Case Else : NameDelimiter = "_"
        End Select

        outComponentName = StripSuffix(FeatureNameIn, NameDelimiter, outComponentNumber)

        Select Case cwOPTDEF.clsOptions.Instance.PrimaryName
            Case 0
                ComponentName = outComponentName
                ComponentNumber = outComponentNumber
            Case Else
                ComponentName = outComponentNumber
                ComponentNumber = outComponentName
        End Select

        ' If either part is empty, such as when there is no delimiter, the other part is copied so
        ' that both outputs are filled.
        If ComponentNumber = "" Then ComponentNumber = ComponentName 'no number, name only
        If ComponentName = "" Then ComponentName = ComponentNumber 'no name, number only

    End Sub


    ''' <summary>
    ''' Finds the centre of an arc from its chord endpoints, its included angle in degrees and its
    ''' direction (1 means counterclockwise). The chord midpoint is held in dMAxDim and
    ''' dFrontRadius. The centre sits at half-chord divided by tan(halfAngle) from that midpoint,
    ''' perpendicular to the chord. For (0,0) to (2,0) at 90 degrees with dir 1, the midpoint is
    ''' (1,0), the offset is 1, and the centre is (1,1). Returns False only when an exception is
    ''' raised.
    ''' </summary>
    Private Function ArcCentre(x1 As Double, y1 As Double, x2 As Double, y2 As Double, dAngle As Double, dir As Integer, ByRef CtrX As Double, ByRef CtrY As Double) As Boolean

        Dim dHalfAngle, dFrontRadius, dMAxDim As Double
        Dim X As clsVector = New clsVector
        Dim Y As clsVector = New clsVector
        Dim xNew As clsVector = New clsVector
        Dim yNew As clsVector = New clsVector

        Try
            dHalfAngle = dAngle * Math.PI / 180 / 2

            X.dx = x2 - x1 : X.dy = y2 - y1
            dMAxDim = x1 + X.dx / 2 : dFrontRadius = y1 + X.dy / 2

            Y.dx = x1 - dMAxDim : Y.dy = y1 - dFrontRadius
            Dim dCenterToChord = (Y.dx ^ 2 + Y.dy ^ 2) ^ 0.5 / Math.Sin(dHalfAngle) * Math.Cos(dHalfAngle)

            ' Normalize Y and gets its normal
            xNew.dx = Y.dx / (Y.dx ^ 2 + Y.dy ^ 2) ^ 0.5
            xNew.dy = Y.dy / (Y.dx ^ 2 + Y.dy ^ 2) ^ 0.5
            ' The component swap here, combined with the signs applied below, gives (xNew.dy,
            ' -xNew.dx) or its negation, which is perpendicular to the chord.
            yNew.dx = xNew.dy : yNew.dy = xNew.dx

            If dir = 1 Then 'CCW'
                CtrX = dCenterToChord * yNew.dx + dMAxDim
                CtrY = dCenterToChord * -yNew.dy + dFrontRadius
            Else  'CW 
                CtrX = dCenterToChord * -yNew.dx + dMAxDim
                CtrY = dCenterToChord * yNew.dy + dFrontRadius
            End If

            Return True

        Catch ex As Exception

            Return False

        Finally
            yNew = Nothing
            xNew = Nothing
            Y = Nothing
            X = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the text before the first "." converted to Integer, e.g. "25.3" gives 25. Without a
    ''' dot, PointPos is 0 and Left receives -1, which raises an exception.
    ''' </summary>
    Private Function MajorRevision(StringIn As String) As Integer
        Dim PointPos As Integer
        PointPos = InStr(StringIn, ".")
        MajorRevision = Left(StringIn, PointPos - 1)
    End Function

#End Region

End Class

''' <summary>
''' A plain 2D vector used by ArcCentre for the chord direction and its perpendicular.
''' </summary>
Friend Class clsVector
    Friend dx As Double
    Friend dy As Double
End Class
