' Turns SolidWorks pattern, slot and hole features into arrays of clsLineSegment records holding
' 2D points, lines and arcs. The shared AssyAlignment setting decides how ConvertTo3DPlanePoint
' reorders 3D coordinates, so that elements 0 and 1 can then be read as plane X and Y. The slot
' path runs GetLineSegmentsFromSlots, which filters faces with IsValidFaceToConsider and takes
' geometry from GetStartEndPtsFromEdges. The pattern path moves the seed points through each
' instance transform, using IsSkippedItem to drop skipped instances and IsSeedObjectIncluded to
' avoid duplicating the seed. Result arrays grow by one slot at a time with ReDim Preserve and are
' trimmed at the end.
Option Strict Off
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorksTools
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports cwUDTDEF.clsBaseComponent.enumHoleType

Partial Public Class clsSWFunc

#Region " Private parts of the Class "

    ''' <summary>
    ''' Picks the body whose bounding-box area, measured for the current AssyAlignment, is largest.
    ''' It reads the component's bodies when a component is given, and otherwise the bodies of the
    ''' active part. It returns Nothing when there are no bodies, or when there is no component and
    ''' the model is not a part.
    ''' </summary>
    Private Function GetLargestBodyByExtents(comp As Component2) As Body2
        Dim swBody As Body2 = Nothing
        Dim swbodies As Object = Nothing
        If comp IsNot Nothing Then
            swbodies = comp.GetBodies2(-1)
        ElseIf objSWModel.GetType = swDocumentTypes_e.swDocPART Then
            swbodies = CType(objSWModel, PartDoc).GetBodies2(-1, True)
        End If
        ' maxArea starts at 0 and the test below is >=, so a body with zero area is still chosen.
        ' When two bodies have equal area, the later one wins.
        Dim currentBoundingBoxArea As Double, maxArea As Double
        If swbodies IsNot Nothing Then
            For Each body As Body2 In swbodies
                currentBoundingBoxArea = GetBoundingBoxAreaByOrientation(body.GetBodyBox, AssyAlignment)
                If currentBoundingBoxArea >= maxArea Then
                    swBody = body
                    maxArea = currentBoundingBoxArea
                End If
            Next
        End If
        Return swBody
    End Function

    ''' <summary>
    ''' Reorders the point in place so that elements 0 and 1 become the 2D plane coordinates. For
    ''' the point (1, 2, 3), the top alignment leaves it as (1, 2, 3). The front alignment gives (1,
    ''' -3, -2), and any other alignment gives (3, 2, 1).
    ''' </summary>
    Private Sub ConvertTo3DPlanePoint(ByRef CoordsStart() As Double)
        Select Case AssyAlignment
            ' With the top alignment the model XY plane is already the working plane, so the
            ' values are written back unchanged.
            Case swArbitaryAlignment.ZX_top_Yaxis
                Dim tmpX As Double = CoordsStart(0)
                Dim tmpY As Double = CoordsStart(1)
                Dim tmpZ As Double = CoordsStart(2)
                CoordsStart(0) = tmpX
                CoordsStart(1) = tmpY
                CoordsStart(2) = tmpZ
            Case swArbitaryAlignment.XZ_Front_Zaxis
                Dim tmpX As Double = CoordsStart(0)
                Dim tmpY As Double = CoordsStart(1)
                Dim tmpZ As Double = CoordsStart(2)
                CoordsStart(0) = tmpX
                CoordsStart(1) = -tmpZ
                CoordsStart(2) = -tmpY
            Case Else
                Dim tmpX As Double = CoordsStart(0)
                Dim tmpY As Double = CoordsStart(1)
                Dim tmpZ As Double = CoordsStart(2)

                CoordsStart(0) = tmpZ
                CoordsStart(1) = tmpY
                CoordsStart(2) = tmpX
        End Select
    End Sub

    ''' <summary>
    ''' Returns True when any line segment of any extrusion in objGeometries has the same x1, y1 and
    ''' segType as objLineSegment. A Nothing array, or one with no extrusions, gives False.
    ''' </summary>
    Private Function IsSeedObjectIncluded(ByVal objGeometries() As cwUDTDEF.clsBaseComponent, objLineSegment As cwUDTDEF.clsLineSegment) As Boolean
        If objGeometries IsNot Nothing Then
            For Each objBaseComponent As cwUDTDEF.clsBaseComponent In objGeometries
                If objBaseComponent.Shape.nExtrusions > 0 Then
                    For nCounter As Integer = 0 To objBaseComponent.Shape.Extrusions.Count - 1
                        For nCounter1 As Integer = 0 To objBaseComponent.Shape.Extrusions(nCounter).nLineSegments - 1
                            ' The coordinates are compared exactly, with no tolerance, and x2/y2
                            ' are not part of the match.
                            If objBaseComponent.Shape.Extrusions(nCounter).LineSegments(nCounter1).x1 = objLineSegment.x1 And _
                               objBaseComponent.Shape.Extrusions(nCounter).LineSegments(nCounter1).y1 = objLineSegment.y1 And _
                               objBaseComponent.Shape.Extrusions(nCounter).LineSegments(nCounter1).segType = objLineSegment.segType Then
                                Return True
                            End If
                        Next
                    Next
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns True if any element of the skipped-items array equals index after conversion with
    ''' CInt. A Nothing array means that nothing is skipped.
    ''' </summary>
    Private Function IsSkippedItem(ByVal skippedItems As Object, ByVal index As Integer) As Boolean
        If skippedItems Is Nothing Then Return False
        For Each item As Object In CType(skippedItems, Array)
            If CInt(item) = index Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' For each pattern instance, transforms the seed's start, end and centre points by the
    ''' instance transform and converts them to global coordinates. Each instance becomes a
    ''' full-circle point segment at the transformed centre. Instance 0 is dropped when an identical
    ''' point already exists in objGeometries. The result can be a zero-length array but is never
    ''' Nothing.
    ''' </summary>
    Private Function GetLineSegmentsFromPatternInstances(ByRef objGeometries() As cwUDTDEF.clsBaseComponent, ByRef objComponent As Component2, ByRef objFeature As Feature, ByRef objSketch As Sketch, ByRef CoordsStart() As Double, ByRef CoordsEnd() As Double, ByRef CoordsCenter() As Double, ByRef TotalInstances As Double, ByRef Diameter As Double) As cwUDTDEF.clsLineSegment()
        Dim totalSegs As Integer
        ' totalSegs is 0 here, so the array starts with one slot, ready for the first instance.
        Dim objLineSegments() As cwUDTDEF.clsLineSegment = New cwUDTDEF.clsLineSegment(totalSegs) {}
        Dim swFeatureData As Object = objFeature.GetDefinition
        Dim swMathUtility As MathUtility = objSWApp.GetMathUtility
        Dim TotalArcs As Integer = objSketch.GetArcCount
        Dim swMathPointDirection As MathPoint
        Dim swMathPointStart As MathPoint
        Dim swMathTransform As MathTransform
        Dim ghighlightedgeareapt(2) As Double
        Dim i As Integer
        ' TotalInstances is a Double; the loop bound is converted to an integer. Instances are
        ' numbered from 0, the same index used in the skip check.
        For i = 0 To TotalInstances - 1
            If TypeOf swFeatureData Is CircularPatternFeatureData Then
                Dim swCircularPatternFeatureData As CircularPatternFeatureData = swFeatureData
                Dim skippedItemArray As Object = swCircularPatternFeatureData.GetSkippedItemArray
                Dim skippedItemCount As Integer = swCircularPatternFeatureData.GetSkippedItemCount
                If skippedItemCount > 0 AndAlso IsSkippedItem(skippedItemArray, i) Then Continue For
                swMathTransform = swCircularPatternFeatureData.GetTransform(i)
            End If

            If TypeOf swFeatureData Is LinearPatternFeatureData Then
                Dim swLinearPatternFeatureData As LinearPatternFeatureData = swFeatureData
                Dim skippedItemArray As Object = swLinearPatternFeatureData.GetSkippedItemArray
                Dim skippedItemCount As Integer = swLinearPatternFeatureData.GetSkippedItemCount
                ' Besides reading the definition, this sets a property on the linear pattern's
                ' definition object.
                swLinearPatternFeatureData.PropagateVisualProperty = True
                If skippedItemCount > 0 AndAlso IsSkippedItem(skippedItemArray, i) Then Continue For
                swMathTransform = swLinearPatternFeatureData.GetTransform(i)
            End If

            If TypeOf swFeatureData Is CurveDrivenPatternFeatureData Then
                Dim swCurveDrivenPatternFeatureData As CurveDrivenPatternFeatureData = swFeatureData
                Dim skippedItemArray As Object = swCurveDrivenPatternFeatureData.GetSkippedItemArray
                Dim skippedItemCount As Integer = swCurveDrivenPatternFeatureData.GetSkippedItemCount
                If skippedItemCount > 0 AndAlso IsSkippedItem(skippedItemArray, i) Then Continue For
                swMathTransform = swCurveDrivenPatternFeatureData.GetTransform(i)
            End If

            ' Sketch-driven patterns are not checked for skipped instances, so every index up to
            ' TotalInstances takes a transform.
            If TypeOf swFeatureData Is SketchPatternFeatureData Then
                swMathTransform = CType(swFeatureData, SketchPatternFeatureData).GetTransform(i)
            End If

            swMathPointDirection = swMathUtility.CreatePoint(CoordsStart)
            swMathPointDirection = swMathPointDirection.MultiplyTransform(swMathTransform)
            Dim LineX1 As Double = swMathPointDirection.ArrayData(0)
            Dim LineY1 As Double = swMathPointDirection.ArrayData(1)
            Dim LineZ1 As Double = swMathPointDirection.ArrayData(2)
            swMathPointStart = swMathUtility.CreatePoint(CoordsStart)
            swMathPointStart = swMathPointDirection.MultiplyTransform(swMathTransform)
            ' The highlight seed is the transformed start point in model coordinates. It is taken
            ' before ModeltoGlobalCoords, which is applied only to the three points below.
            ghighlightedgeareapt(0) = swMathPointDirection.ArrayData(0)
            ghighlightedgeareapt(1) = swMathPointDirection.ArrayData(1)
            ghighlightedgeareapt(2) = swMathPointDirection.ArrayData(2)
            swMathPointDirection = swMathUtility.CreatePoint(CoordsEnd)
            swMathPointDirection = swMathPointDirection.MultiplyTransform(swMathTransform)
            Dim LineX2 As Double = swMathPointDirection.ArrayData(0)
            Dim LineY2 As Double = swMathPointDirection.ArrayData(1)
            Dim LineZ2 As Double = swMathPointDirection.ArrayData(2)
            swMathPointDirection = swMathUtility.CreatePoint(CoordsCenter)
            swMathPointDirection = swMathPointDirection.MultiplyTransform(swMathTransform)
            Dim PointX As Double = swMathPointDirection.ArrayData(0)
            Dim PointY As Double = swMathPointDirection.ArrayData(1)
            Dim PointZ As Double = swMathPointDirection.ArrayData(2)

            ModeltoGlobalCoords(objComponent, LineX1, LineY1, LineZ1, 0)
            ModeltoGlobalCoords(objComponent, LineX2, LineY2, LineZ2, 0)
            ModeltoGlobalCoords(objComponent, PointX, PointY, PointZ, 0)

            Dim objLineSegment As New cwUDTDEF.clsLineSegment
            ' The new segment takes slot totalSegs. If the instance is not kept, totalSegs does
            ' not advance, and the next instance overwrites this slot.
            ReDim Preserve objLineSegments(totalSegs)
            objLineSegments(totalSegs) = objLineSegment
            objLineSegment.x1 = PointX
            objLineSegment.y1 = PointY
            ' With no diameter given, it is derived as twice the XY distance from the transformed
            ' start to the transformed centre. For example, start (0.005, 0) and centre (0, 0)
            ' give 0.005 × 2 = 0.01.
            If Diameter = 0 Then
                objLineSegment.Diameter = New Point(LineX1, LineY1).GetDistance(New Point(PointX, PointY)) * 2
            Else
                objLineSegment.Diameter = Diameter
            End If

            objLineSegment.x2 = 0
            objLineSegment.y2 = 0
            objLineSegment.IncludeAngle = 360
            objLineSegment.segType = cwUDTDEF.clsLineSegment.enumsegType.segPoint

            ' Every instance after the first is kept. Instance 0, the seed, is kept only if no
            ' matching point is already in objGeometries, so it is not counted twice.
            If Not i = 0 OrElse Not IsSeedObjectIncluded(objGeometries, objLineSegment) Then
                GetHighLightPoint(objSketch, ghighlightedgeareapt(0), ghighlightedgeareapt(1), 0.0, ghighlightedgeareapt)
                ConvertTo3DPlanePoint(ghighlightedgeareapt)
                objLineSegment.highlightX = ghighlightedgeareapt(0)
                objLineSegment.highlightY = ghighlightedgeareapt(1)
                objLineSegment.highlightZ = ghighlightedgeareapt(2)
                totalSegs += 1
            End If
        Next
        ' Cuts off the unused trailing slot. When nothing was kept, totalSegs is 0, and resizing
        ' to -1 leaves an empty array.
        If objLineSegments.Length > totalSegs Then ReDim Preserve objLineSegments(totalSegs - 1)
        Return objLineSegments
    End Function

    ''' <summary>
    ''' Takes the geometry from the first edge that gives a usable line or arc. Points are mapped to
    ''' the working plane, rounded to 4 decimals and scaled by 1000, with the comment below calling
    ''' the result mm. If no edge qualifies, the outputs keep the values the caller passed in.
    ''' </summary>
    Private Sub GetStartEndPtsFromEdges(ByRef swEdges As Object, ByRef startPt As Point, ByRef EndPt As Point, ByRef centerPt As Point, ByRef IsArc As Boolean, ByRef radius As Double, ByRef Anticlockwise As Boolean)
        Dim digits As Integer = 4
        Dim swEdge As Edge
        Dim objCurve As Curve
        Dim Params As Object
        Dim linePt1(0 To 2) As Double
        Dim linePt2(0 To 2) As Double
        Dim CirclePt1(0 To 2) As Double
        Dim startVtx As Object
        Dim endVtx As Object
        For Each swEdge In swEdges
            objCurve = swEdge.IGetCurve
            If objCurve.IsLine() = True Then
                If objCurve.LineParams Is Nothing Then Continue For
                startVtx = swEdge.GetStartVertex
                endVtx = swEdge.GetEndVertex
                linePt1 = startVtx.GetPoint
                linePt2 = endVtx.GetPoint
                ConvertTo3DPlanePoint(linePt1)
                ConvertTo3DPlanePoint(linePt2)
                'Round the coordinates to 4 decimal for a better number comparision
                linePt1(0) = Math.Round(linePt1(0), digits)
                linePt1(1) = Math.Round(linePt1(1), digits)
                linePt2(0) = Math.Round(linePt2(0), digits)
                linePt2(1) = Math.Round(linePt2(1), digits)
                ' A line whose ends match after rounding is seen end-on in the plane, for example
                ' an edge along the extrusion direction, so it is skipped.
                If linePt1(0) = linePt2(0) And linePt1(1) = linePt2(1) Then Continue For
                startPt.X = linePt1(0) * 1000
                startPt.Y = linePt1(1) * 1000
                EndPt.X = linePt2(0) * 1000
                EndPt.Y = linePt2(1) * 1000
                IsArc = False
                Exit Sub
            Else
                ' Of the circle data, elements 0–2 are read as the centre, 3–5 as the axis and 6
                ' as the radius. A curve that is neither a line nor a circle gives Nothing and is
                ' skipped.
                Params = objCurve.CircleParams
                If Params IsNot Nothing Then
                    CirclePt1(0) = Params(0)
                    CirclePt1(1) = Params(1)
                    CirclePt1(2) = Params(2)
                    radius = Params(6)
                    startVtx = swEdge.GetStartVertex
                    endVtx = swEdge.GetEndVertex

                    If startVtx IsNot Nothing Then
                        linePt1 = startVtx.GetPoint
                        ConvertTo3DPlanePoint(linePt1)
                        linePt1(0) = Math.Round(linePt1(0), digits)
                        linePt1(1) = Math.Round(linePt1(1), digits)
                    End If
                    If endVtx IsNot Nothing Then
                        linePt2 = endVtx.GetPoint
                        ConvertTo3DPlanePoint(linePt2)
                        linePt2(0) = Math.Round(linePt2(0), digits)
                        linePt2(1) = Math.Round(linePt2(1), digits)
                    End If
                    ConvertTo3DPlanePoint(CirclePt1)

                    ' A partial arc whose ends coincide in the plane gives no usable chord, so it
                    ' is skipped. A true circle passes on to the checks below.
                    If linePt1(0) = linePt2(0) And linePt1(1) = linePt2(1) And Not objCurve.IsCircle() Then Continue For
                    ' A closed circle with no vertices has no start or end, so only the centre and
                    ' radius are filled in. startPt and EndPt keep their incoming values.
                    If objCurve.IsCircle() And startVtx Is Nothing And endVtx Is Nothing Then
                        centerPt.X = CirclePt1(0) * 1000
                        centerPt.Y = CirclePt1(1) * 1000
                        radius = radius * 1000 'convert to M.M units
                        IsArc = True
                        Exit Sub
                    End If
                    startPt.X = linePt1(0) * 1000
                    startPt.Y = linePt1(1) * 1000
                    EndPt.X = linePt2(0) * 1000
                    EndPt.Y = linePt2(1) * 1000
                    centerPt.X = CirclePt1(0) * 1000
                    centerPt.Y = CirclePt1(1) * 1000
                    radius = radius * 1000

                    IsArc = True
                    ' The arc direction comes from the sign of the axis component along the
                    ' direction that the plane mapping drops. That is Z for the top alignment, Y
                    ' for the front alignment and X otherwise. A positive value means
                    ' anticlockwise.
                    If AssyAlignment = swArbitaryAlignment.ZX_top_Yaxis Then
                        If Params(5) > 0 Then '---ArcDirection
                            Anticlockwise = True
                        Else
                            Anticlockwise = False
                        End If
                    ElseIf AssyAlignment = swArbitaryAlignment.XZ_Front_Zaxis Then
                        If Params(4) > 0 Then '---ArcDirection
                            Anticlockwise = True
                        Else
                            Anticlockwise = False
                        End If
                    Else
                        If Params(3) > 0 Then '---ArcDirection
                            Anticlockwise = True
                        Else
                            Anticlockwise = False
                        End If
                    End If
                    Exit Sub
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds one segment per qualifying slot face: a line, an arc, or a centre point for a closed
    ''' circle. It returns Nothing when no face is kept.
    ''' </summary>
    Private Function GetLineSegmentsFromSlots(ByRef swFeature As Feature, ByRef slotDirection As Boolean) As cwUDTDEF.clsLineSegment()
        Dim swFaces As Object
        Dim swFace As Face2
        Dim totalSegs As Integer = 0
        Dim objLineSegments() As cwUDTDEF.clsLineSegment = Nothing
        Dim swEdges As Object
        Dim topPt As Point
        Dim bottomPt As Point
        Dim centerPt As Point
        Dim digits As Integer = 4
        Dim IsArc As Boolean = False
        Dim radiuis As Double
        Dim Anticlockwise As Boolean
        Dim slotFacecount As Integer = swFeature.GetFaceCount
        swFaces = swFeature.GetFaces
        For Each swFace In swFaces
            If IsValidFaceToConsider(swFace) = True Then
                swEdges = swFace.GetEdges
                ' Resets the outputs for each face, because GetStartEndPtsFromEdges leaves them
                ' untouched when it finds no usable edge.
                topPt = New Point(0, 0)
                bottomPt = New Point(0, 0)
                centerPt = New Point(0, 0)
                IsArc = False
                radiuis = 0
                Anticlockwise = False
                GetStartEndPtsFromEdges(swEdges, topPt, bottomPt, centerPt, IsArc, radiuis, Anticlockwise)

                ' slotDirection is overwritten for every qualifying face, so the caller sees the
                ' direction of the last one. That includes a face that is dropped further down.
                slotDirection = Anticlockwise
                Dim objLineSegment As New cwUDTDEF.clsLineSegment
                ReDim Preserve objLineSegments(totalSegs)
                objLineSegments(totalSegs) = objLineSegment
                objLineSegment.x1 = topPt.X
                objLineSegment.y1 = topPt.Y
                objLineSegment.x2 = bottomPt.X
                objLineSegment.y2 = bottomPt.Y

                ' For line segments the arc centre stays at (0, 0), because centerPt was reset for
                ' this face.
                objLineSegment.ArcCenterX = centerPt.X
                objLineSegment.ArcCenterY = centerPt.Y
                If IsArc = True Then
                    objLineSegment.segType = cwUDTDEF.clsLineSegment.enumsegType.segARC
                    objLineSegment.Diameter = radiuis * 2
                    objLineSegment.IncludeAngle = Math.Round(objLineSegment.CalcIncludeAngle(centerPt.X, centerPt.Y, Anticlockwise), digits)
                    ' An include angle of 360 or 0 means the arc closes on itself, so the segment
                    ' becomes a point at the arc centre.
                    If objLineSegment.IncludeAngle = 360 Or objLineSegment.IncludeAngle = 0 Then
                        ' A closed arc on a face with a single loop is dropped. totalSegs does not
                        ' advance, so the next face reuses this slot.
                        If swFace.GetLoopCount = 1 Then Continue For
                        objLineSegment.x1 = centerPt.X
                        objLineSegment.y1 = centerPt.Y
                        objLineSegment.x2 = centerPt.X
                        objLineSegment.y2 = centerPt.Y
                        objLineSegment.segType = cwUDTDEF.clsLineSegment.enumsegType.segPoint
                    End If
                Else
                    objLineSegment.segType = cwUDTDEF.clsLineSegment.enumsegType.segLINE
                End If
                totalSegs += 1
            End If
        Next
        ' A face dropped last still holds its slot, which is cut off here. With no face kept the
        ' result is Nothing, as when no face qualifies.
        If totalSegs = 0 Then Return Nothing
        If objLineSegments.Length > totalSegs Then ReDim Preserve objLineSegments(totalSegs - 1)
        Return objLineSegments
    End Function

    ''' <summary>
    ''' A face qualifies if any of its edges either has a missing vertex, as with a closed circular
    ''' edge, or has ends that coincide in the working plane after rounding. A slot's side wall
    ''' qualifies this way, because its edges along the cut direction are seen end-on. A face whose
    ''' edges all have distinct ends in the plane does not qualify.
    ''' </summary>
    Private Function IsValidFaceToConsider(ByRef swFace As Face2) As Boolean
        Dim swedges As Object = swFace.GetEdges
        Dim swEdge As Edge
        Dim startVtx As Object
        Dim endVtx As Object
        Dim linePt1(0 To 2) As Double
        Dim linePt2(0 To 2) As Double
        Dim digits As Integer = 4
        Dim IsValid As Boolean = False
        For edgecounter = 0 To UBound(swedges)
            swEdge = swedges(edgecounter)
            Dim vertexbox1 As New Point(0.0, 0.0)
            Dim vertexbox2 As New Point(0.0, 0.0)
            startVtx = swEdge.GetStartVertex
            endVtx = swEdge.GetEndVertex
            ' A missing start or end vertex is enough to accept the face; no coordinates are
            ' compared.
            If startVtx IsNot Nothing And endVtx IsNot Nothing Then
                linePt1 = startVtx.GetPoint
                linePt2 = endVtx.GetPoint
            Else
                IsValid = True
                Exit For
            End If
            ConvertTo3DPlanePoint(linePt1)
            linePt1(0) = Math.Round(linePt1(0), digits)
            linePt1(1) = Math.Round(linePt1(1), digits)

            ConvertTo3DPlanePoint(linePt2)
            linePt2(0) = Math.Round(linePt2(0), digits)
            linePt2(1) = Math.Round(linePt2(1), digits)

            ' Ends that are equal after the 4-decimal rounding count as seen end-on, which accepts
            ' the face.
            If linePt1(0) = linePt2(0) And linePt1(1) = linePt2(1) Then
                IsValid = True
                Exit For
            End If
        Next
        Return IsValid
    End Function

    ''' <summary>
    ''' Makes one full-circle point segment for each distinct hole centre found on the feature's
    ''' faces, with diameter equal to twice the radius from GetCircleParamsFromEdges.
    ''' </summary>
    Private Function GetLineSegmentsForCircularFeature(ByRef swFeature As Feature) As cwUDTDEF.clsLineSegment()
        Dim swEdges As Object
        Dim swFace As Face2
        Dim ghotObjBox As Object
        Dim centerPt As Point
        Dim objLineSegments() As cwUDTDEF.clsLineSegment = Nothing
        Dim totalSegs As Integer = 0
        Dim CircleRadius As Double
        Dim holecount As Integer = swFeature.GetFaceCount
        swEdges = swFeature.GetFaces

        For Each swFace In swEdges
            ghotObjBox = swFace.GetEdges
            centerPt = New Point(0, 0)
            GetCircleParamsFromEdges(ghotObjBox, centerPt, CircleRadius)
            Dim alreadyUpdated As Boolean = False
            ' Faces that report a centre with exactly the same X and Y as a segment already added
            ' are skipped. For example, two faces of one hole give a single point.
            If Not objLineSegments Is Nothing Then
                For itr = 0 To UBound(objLineSegments)
                    If objLineSegments(itr).x1 = centerPt.X And _
                       objLineSegments(itr).y1 = centerPt.Y Then alreadyUpdated = True : Exit For
                Next
            End If
            If alreadyUpdated Then Continue For
            ReDim Preserve objLineSegments(totalSegs)
            Dim objLineSegment As New cwUDTDEF.clsLineSegment
            objLineSegments(totalSegs) = objLineSegment
            objLineSegment.x1 = centerPt.X
            objLineSegment.y1 = centerPt.Y
            objLineSegment.Diameter = CircleRadius * 2
            objLineSegment.x2 = 0
            objLineSegment.y2 = 0
            objLineSegment.IncludeAngle = 360
            objLineSegment.segType = cwUDTDEF.clsLineSegment.enumsegType.segPoint
            totalSegs += 1
        Next
        ' The array is sized exactly by the ReDim above, so no trimming is needed. It stays
        ' Nothing when the feature has no faces.
        Return objLineSegments
    End Function

#End Region

End Class
