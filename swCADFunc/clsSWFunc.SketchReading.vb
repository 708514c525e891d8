Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports cwUDTDEF

Partial Public Class clsSWFunc

#Region " Offset Planes "

    ''' <summary>
    ''' Adds a plane ZOffset mm from the sketch plane of the board orientation, names it PlaneName
    ''' and leaves it selected, so the next sketch is drawn on it.
    ''' </summary>
    Public Function CreateZOffsetPlane(ByVal ZOffset As Double, ByVal PlaneName As String) As Boolean
        Try
            If SketchPlaneName = "" Then
                SetSketchPlaneName(cwOPTDEF.clsOptions.Instance.Orientation)
            End If
            If Not SelectPlaneByName(SketchPlaneName) Then Return False

            Dim swPlane As Feature = objSWModel.FeatureManager.InsertRefPlane(swRefPlaneReferenceConstraints_e.swRefPlaneReferenceConstraint_Distance, ZOffset / 1000, 0, 0, 0, 0)
            If swPlane Is Nothing Then Return False
            swPlane.Name = PlaneName
            Return swPlane.Select2(False, 0)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Selects the plane at the top of the board, ZOffset mm above the sketch plane, making it
    ''' the first time.
    ''' </summary>
    Private Function SelectBoardTopPlane(ByVal ZOffset As Double) As Boolean
        Dim PlaneName As String = "z=" & ZOffset
        If SelectPlaneByName(PlaneName) Then Return True
        Return CreateZOffsetPlane(ZOffset, PlaneName)
    End Function

#End Region

#Region " Sketch Line Segments "

    ''' <summary>
    ''' The outline pieces of a sketch in board coordinates (mm): lines, arcs, and full circles as
    ''' arcs of 360 degrees with their centre in x1, y1 and their Diameter, as the other sketch
    ''' readers give them. Construction geometry is left out. Returns an empty array for a sketch
    ''' without segments.
    ''' </summary>
    Private Function GetLineSegmentsFromSketch(ByVal swSketch As Sketch, ByVal objCurrentComponent As Component2, ByVal InAssy As Boolean) As clsLineSegment()
        Return GetLineSegmentsFromSketch(swSketch, objCurrentComponent, InAssy, Nothing)
    End Function

    ''' <summary>
    ''' As above, with every point first moved by ModelTransform (a copy of a pattern) when one is
    ''' given.
    ''' </summary>
    Private Function GetLineSegmentsFromSketch(ByVal swSketch As Sketch, ByVal objCurrentComponent As Component2, ByVal InAssy As Boolean, ByVal ModelTransform As MathTransform) As clsLineSegment()
        Dim objSegments As New List(Of clsLineSegment)
        If swSketch Is Nothing Then Return objSegments.ToArray()

        Dim vSegments As Object = swSketch.GetSketchSegments
        If vSegments Is Nothing Then Return objSegments.ToArray()

        For Each swSegment As SketchSegment In vSegments
            If swSegment.ConstructionGeometry Then Continue For

            Dim swCurve As Curve = swSegment.GetCurve
            If swCurve Is Nothing Then Continue For
            Dim StartParam As Double, EndParam As Double
            Dim IsClosed As Boolean, IsPeriodic As Boolean
            swCurve.GetEndParams(StartParam, EndParam, IsClosed, IsPeriodic)

            Dim StartPt() As Double = SketchPointToBoard(swSketch, objCurrentComponent, InAssy, ModelTransform, swCurve.Evaluate(StartParam))
            Dim EndPt() As Double = SketchPointToBoard(swSketch, objCurrentComponent, InAssy, ModelTransform, swCurve.Evaluate(EndParam))
            Dim HighlightPt() As Double = SketchHighlightPoint(swSketch, ModelTransform, swCurve.Evaluate(StartParam))

            If swCurve.IsCircle() Then
                Dim vCircle As Object = swCurve.CircleParams
                Dim CentrePt() As Double = SketchPointToBoard(swSketch, objCurrentComponent, InAssy, ModelTransform, vCircle)
                Dim objSegment As New clsLineSegment
                If IsClosed Then
                    objSegment.x1 = CentrePt(0)
                    objSegment.y1 = CentrePt(1)
                    objSegment.x2 = 0
                    objSegment.y2 = 0
                    objSegment.Diameter = vCircle(6) * 2 * 1000
                    objSegment.IncludeAngle = 360
                Else
                    ' The turning sense is read in board coordinates from the arc's mid point, so a
                    ' mirrored board orientation gives the mirrored sense.
                    Dim MidPt() As Double = SketchPointToBoard(swSketch, objCurrentComponent, InAssy, ModelTransform, swCurve.Evaluate((StartParam + EndParam) / 2))
                    objSegment.x1 = StartPt(0)
                    objSegment.y1 = StartPt(1)
                    objSegment.x2 = EndPt(0)
                    objSegment.y2 = EndPt(1)
                    Dim ToMid As Double = SweepAngle(CentrePt, StartPt, MidPt)
                    Dim ToEnd As Double = SweepAngle(CentrePt, StartPt, EndPt)
                    objSegment.IncludeAngle = objSegment.CalcIncludeAngle(CentrePt(0), CentrePt(1), ToMid > ToEnd)
                End If
                objSegment.segType = clsLineSegment.enumsegType.Arc
                SetHighlight(objSegment, HighlightPt)
                objSegments.Add(objSegment)
            ElseIf swCurve.IsLine() Then
                Dim objSegment As New clsLineSegment
                objSegment.x1 = StartPt(0)
                objSegment.y1 = StartPt(1)
                objSegment.x2 = EndPt(0)
                objSegment.y2 = EndPt(1)
                objSegment.segType = clsLineSegment.enumsegType.Line
                SetHighlight(objSegment, HighlightPt)
                objSegments.Add(objSegment)
            Else
                ' Any other curve is followed by straight pieces between its tessellation points.
                Dim vPoints As Object = swCurve.GetTessPts(0.00001, 0.00001, swCurve.Evaluate(StartParam), swCurve.Evaluate(EndParam))
                Dim PrevPt() As Double = Nothing
                For i As Integer = 0 To UBound(vPoints) - 2 Step 3
                    Dim ThisPt() As Double = SketchPointToBoard(swSketch, objCurrentComponent, InAssy, ModelTransform, New Double() {vPoints(i), vPoints(i + 1), vPoints(i + 2)})
                    If PrevPt IsNot Nothing Then
                        Dim objSegment As New clsLineSegment
                        objSegment.x1 = PrevPt(0)
                        objSegment.y1 = PrevPt(1)
                        objSegment.x2 = ThisPt(0)
                        objSegment.y2 = ThisPt(1)
                        objSegment.segType = clsLineSegment.enumsegType.Line
                        SetHighlight(objSegment, HighlightPt)
                        objSegments.Add(objSegment)
                    End If
                    PrevPt = ThisPt
                Next
            End If
        Next

        Return objSegments.ToArray()
    End Function

    ''' <summary>
    ''' A point of the sketch's model, given as its first three values, in board coordinates
    ''' (mm): moved by ModelTransform when given, then through the sketch to the top assembly and
    ''' the board orientation.
    ''' </summary>
    Private Function SketchPointToBoard(ByVal swSketch As Sketch, ByVal objCurrentComponent As Component2, ByVal InAssy As Boolean, ByVal ModelTransform As MathTransform, ByVal vPoint As Object) As Double()
        Dim SketchPt() As Double = ModelToSketchPoint(swSketch, ModelTransform, vPoint)
        SketchtoGlobalCoords(InAssy, objCurrentComponent, swSketch, SketchPt(0), SketchPt(1), SketchPt(2))
        Return SketchPt
    End Function

    ''' <summary>
    ''' The point that selects the segment, as the other sketch readers give it.
    ''' </summary>
    Private Function SketchHighlightPoint(ByVal swSketch As Sketch, ByVal ModelTransform As MathTransform, ByVal vPoint As Object) As Double()
        Dim SketchPt() As Double = ModelToSketchPoint(swSketch, ModelTransform, vPoint)
        Dim HighlightPt(2) As Double
        GetHighLightPoint(swSketch, SketchPt(0), SketchPt(1), SketchPt(2), HighlightPt)
        ConvertTo3DPlanePoint(HighlightPt)
        Return HighlightPt
    End Function

    Private Function ModelToSketchPoint(ByVal swSketch As Sketch, ByVal ModelTransform As MathTransform, ByVal vPoint As Object) As Double()
        Dim swMath As MathUtility = objSWApp.GetMathUtility()
        Dim PointIn() As Double = {vPoint(0), vPoint(1), vPoint(2)}
        Dim swPoint As MathPoint = swMath.CreatePoint(PointIn)
        If ModelTransform IsNot Nothing Then swPoint = swPoint.MultiplyTransform(ModelTransform)
        swPoint = swPoint.MultiplyTransform(swSketch.ModelToSketchTransform)
        Dim vOut As Object = swPoint.ArrayData
        Return New Double() {vOut(0), vOut(1), vOut(2)}
    End Function

    Private Sub SetHighlight(ByVal objSegment As clsLineSegment, ByVal HighlightPt() As Double)
        objSegment.highlightX = HighlightPt(0)
        objSegment.highlightY = HighlightPt(1)
        objSegment.highlightZ = HighlightPt(2)
    End Sub

    ''' <summary>
    ''' The counter-clockwise angle in degrees (0 to 360) about Centre from FromPt to ToPt.
    ''' </summary>
    Private Function SweepAngle(ByVal Centre() As Double, ByVal FromPt() As Double, ByVal ToPt() As Double) As Double
        Dim Angle As Double = (Math.Atan2(ToPt(1) - Centre(1), ToPt(0) - Centre(0)) - Math.Atan2(FromPt(1) - Centre(1), FromPt(0) - Centre(0))) * 180 / Math.PI
        While Angle < 0
            Angle += 360
        End While
        Return Angle
    End Function

    ''' <summary>
    ''' The outline pieces of a pattern: those of the sketch of each seed feature, and again for
    ''' each copy that is not skipped, moved by the copy's transform. CutExtruded is set when a
    ''' seed is a cut. Returns Nothing when no seed has a sketch.
    ''' </summary>
    Private Function GetLineSegmentsFromPattens(ByRef CptList() As clsBaseComponent, ByRef objFeature As Feature, ByRef objCurrentComponent As Component2, ByVal InAssy As Boolean, ByRef CutExtruded As Boolean) As clsLineSegment()
        Dim objSegments As New List(Of clsLineSegment)
        Dim vSeeds As Object = objFeature.GetParents
        If vSeeds Is Nothing Then Return Nothing

        Dim swPatternData As Object = objFeature.GetDefinition
        Dim vSkipped As Object = Nothing
        If swPatternData IsNot Nothing AndAlso swPatternData.GetSkippedItemCount > 0 Then vSkipped = swPatternData.GetSkippedItemArray

        For Each swSeed As Feature In vSeeds
            Dim swSketch As Sketch = TryCast(swSeed.GetSpecificFeature2, Sketch)
            If swSketch Is Nothing Then
                Dim vParents As Object = swSeed.GetParents
                If vParents IsNot Nothing Then swSketch = TryCast(CType(vParents(0), Feature).GetSpecificFeature2, Sketch)
            End If
            If swSketch Is Nothing Then Continue For
            If swSeed.GetTypeName = "Cut" Then CutExtruded = True

            objSegments.AddRange(GetLineSegmentsFromSketch(swSketch, objCurrentComponent, InAssy, Nothing))
            If swPatternData Is Nothing Then Continue For
            Dim nCopy As Integer = 0
            Dim swTransform As MathTransform = swPatternData.GetTransform(nCopy)
            While swTransform IsNot Nothing
                If vSkipped Is Nothing OrElse Array.IndexOf(vSkipped, nCopy) < 0 Then
                    objSegments.AddRange(GetLineSegmentsFromSketch(swSketch, objCurrentComponent, InAssy, swTransform))
                End If
                nCopy += 1
                swTransform = swPatternData.GetTransform(nCopy)
            End While
        Next

        If objSegments.Count = 0 Then Return Nothing
        Return objSegments.ToArray()
    End Function

#End Region

#Region " Fillets, Chamfers and Slots "

    ''' <summary>
    ''' The ends and centre, in board coordinates (mm, 4 dp), of the trace a fillet or chamfer face
    ''' leaves on the board outline: its first arc edge, else its first straight edge whose ends
    ''' differ on the board (an edge across the thickness has both ends on one point). A chamfer's
    ''' centre is the middle of its edge. Points are left as they are when no such edge is found.
    ''' </summary>
    Private Sub GetFilletOrChamferCenterAndEndPoints(ByVal FaceEdges As Object, ByRef StartPt As Point, ByRef EndPt As Point, ByRef CenterPt As Point)
        If FaceEdges Is Nothing Then Exit Sub
        Dim swLineEdge As Edge = Nothing
        For Each swEdge As Edge In FaceEdges
            Dim swCurve As Curve = swEdge.IGetCurve()
            If swCurve.IsCircle() Then
                StartPt = EdgePointToBoard(swEdge.GetStartVertex.GetPoint)
                EndPt = EdgePointToBoard(swEdge.GetEndVertex.GetPoint)
                CenterPt = EdgePointToBoard(swCurve.CircleParams)
                Exit Sub
            End If
            If swLineEdge Is Nothing Then
                Dim LineStart As Point = EdgePointToBoard(swEdge.GetStartVertex.GetPoint)
                Dim LineEnd As Point = EdgePointToBoard(swEdge.GetEndVertex.GetPoint)
                If LineStart.X <> LineEnd.X Or LineStart.Y <> LineEnd.Y Then swLineEdge = swEdge
            End If
        Next
        If swLineEdge IsNot Nothing Then
            StartPt = EdgePointToBoard(swLineEdge.GetStartVertex.GetPoint)
            EndPt = EdgePointToBoard(swLineEdge.GetEndVertex.GetPoint)
            CenterPt = New Point((StartPt.X + EndPt.X) / 2, (StartPt.Y + EndPt.Y) / 2)
        End If
    End Sub

    ''' <summary>
    ''' A model point (metres, first three values) on the board plane in mm, rounded to 4 dp as
    ''' GetCircleParamsFromEdges does.
    ''' </summary>
    Private Function EdgePointToBoard(ByVal vPoint As Object) As Point
        Dim Coords() As Double = {vPoint(0), vPoint(1), vPoint(2)}
        ConvertTo3DPlanePoint(Coords)
        Return New Point(Math.Round(Coords(0) * 1000, 4), Math.Round(Coords(1) * 1000, 4))
    End Function

    ''' <summary>
    ''' True for a slot made by the hole wizard, or a pattern whose seed is one.
    ''' </summary>
    Private Function IsSeedSlotFeature(ByVal SelObj As Object) As Boolean
        Dim swFeature As Feature = TryCast(SelObj, Feature)
        If swFeature Is Nothing Then Return False

        Select Case swFeature.GetTypeName
            Case "HoleWzd"
                Dim swHoleData As WizardHoleFeatureData2 = TryCast(swFeature.GetDefinition, WizardHoleFeatureData2)
                ' The same range of slot types as GetLineSegmentsFromHoleWizard.
                Return swHoleData IsNot Nothing AndAlso swHoleData.Type >= 57 AndAlso swHoleData.Type <= 79
            Case "LPattern", "CirPattern", "SketchPattern", "CurvePattern", "TablePattern", "MirrorPattern"
                Dim vSeeds As Object = swFeature.GetParents
                If vSeeds Is Nothing Then Return False
                Return IsSeedSlotFeature(vSeeds(0))
        End Select
        Return False
    End Function

#End Region

End Class
