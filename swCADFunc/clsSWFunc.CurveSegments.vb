' Turns SolidWorks body geometry into flat line segments for one of six view orientations.
' GetLineSegmentsFromComponent picks the bodies to use: the given body, the component's bodies, or
' the active part's bodies. It asks the modeler for their outlines along the view axis, groups the
' returned curves by outline index and passes the groups to GetLineSegmentsFromOutlines.
' LineSegmentFromSwCurve maps one curve's end points into the view plane, classifies it as line,
' arc or hole, and scales the result by 1000 into millimetres. GetLargestBodyByExtents uses
' GetBoundingBoxAreaByOrientation to choose the body whose bounding box covers the most area in
' that view plane.
Imports cwLanguage
Imports cwSWEventHandler
Imports cwUDTDEF
Imports cwUDTTreeCtl
Imports cwCodeEvaluator
Imports cwCOMSpider
Imports cwSWSpace
Imports cwOPTDEF
Imports cwSWTreeLocal
Imports cwUDTRecogDoc
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports cwErrorDef

Partial Public Class clsSWFunc

#Region "private Functions"

    ''' <summary>
    ''' Projects a curve onto the view plane given by Orientation, classifies it as line, arc or
    ''' hole, and returns coordinates in millimetres. If any API call throws, the error is passed
    ''' on to the caller.
    ''' </summary>
    Private Function LineSegmentFromSwCurve(ByVal swCurve As SolidWorks.Interop.sldworks.Curve, ByVal Orientation As Byte) As clsLineSegment
        Dim StartParam As Double
        Dim EndParam As Double
        ' GetEndParams fills these ByRef; the third output is read below as a closed flag, where
        ' True turns a circle into a hole.
        Dim validity As Boolean
        Dim periodic As Boolean
        Dim epStartPt As Object
        Dim epEndPt As Object

        ' Tolerances for GetTessPts, used only when a curve goes through the arc-or-line test.
        Dim resNumericTol As Double = 0.00001
        Dim resAngularTol As Double = 1.0E-10
        Dim arcPts As Object

        Dim newSegment As New clsLineSegment

        Try
            ' Evaluate returns an array whose first three entries are the x, y, z of the point in
            ' model units.
            swCurve.GetEndParams(StartParam, EndParam, validity, periodic)
            epStartPt = swCurve.Evaluate(StartParam)
            epEndPt = swCurve.Evaluate(EndParam)

            ' Each orientation keeps two model axes and flips signs so the view plane becomes X/Y,
            ' e.g. DXnegZ maps (0.01, 0.02, 0.03) to (0.01, -0.03), which becomes (10, -30) after
            ' the final scaling. Any other value leaves the coordinates unset.
            Select Case Orientation
                Case LineSegmentOrientation.DXY
                    newSegment.X1 = epStartPt(0)
                    newSegment.Y1 = epStartPt(1)
                    newSegment.X2 = epEndPt(0)
                    newSegment.Y2 = epEndPt(1)
                Case LineSegmentOrientation.DXnegZ
                    newSegment.X1 = epStartPt(0)
                    newSegment.Y1 = -epStartPt(2)
                    newSegment.X2 = epEndPt(0)
                    newSegment.Y2 = -epEndPt(2)
                Case LineSegmentOrientation.DYnegZ
                    newSegment.X1 = -epStartPt(2)
                    newSegment.Y1 = epStartPt(1)
                    newSegment.X2 = -epEndPt(2)
                    newSegment.Y2 = epEndPt(1)
                Case LineSegmentOrientation.NDX
                    newSegment.X1 = -epStartPt(0)
                    newSegment.Y1 = epStartPt(1)
                    newSegment.X2 = -epEndPt(0)
                    newSegment.Y2 = epEndPt(1)
                Case LineSegmentOrientation.NDXnegZ
                    newSegment.X1 = -epStartPt(0)
                    newSegment.Y1 = -epStartPt(2)
                    newSegment.X2 = -epEndPt(0)
                    newSegment.Y2 = -epEndPt(2)
                Case LineSegmentOrientation.NDYnegZ
                    newSegment.X1 = epStartPt(2)
                    newSegment.Y1 = epStartPt(1)
                    newSegment.X2 = epEndPt(2)
                    newSegment.Y2 = epEndPt(1)
            End Select

            Dim bIsArc As Boolean = False

            ' Lines are final here; non-B-curve circles are either holes or go to the arc test,
            ' and SPCURVE_TYPE always goes to the arc test.
            Select Case swCurve.Identity
                Case swCurveTypes_e.LINE_TYPE
                    newSegment.segType = clsLineSegment.enumsegType.Line
                    newSegment.IncludeAngle = 0
                Case swCurveTypes_e.CIRCLE_TYPE
                    If Not swCurve.IsBcurve Then
                        If Not validity Then
                            bIsArc = True
                        Else
                            'This curve is closed circle
                            newSegment.X2 = 0
                            newSegment.Y2 = 0
                            newSegment.IncludeAngle = 360.0
                            newSegment.segType = clsLineSegment.enumsegType.Hole

                            Dim arrCurveParam As Object
                            arrCurveParam = swCurve.CircleParams
                            ' CircleParams index 6 is the radius, so a radius of 0.005 gives a
                            ' diameter of 0.005 * 2 * 1000 = 10; it is scaled here, while the
                            ' centre is scaled with the other coordinates at the end.
                            newSegment.Diameter = arrCurveParam(6) * 2 * 1000

                            ' The centre uses the same axis and sign mapping as the end points so
                            ' that the hole sits in the same 2D frame as the other segments.
                            Select Case Orientation
                                Case LineSegmentOrientation.DXY
                                    newSegment.X1 = arrCurveParam(0)
                                    newSegment.Y1 = arrCurveParam(1)
                                Case LineSegmentOrientation.DXnegZ
                                    newSegment.X1 = arrCurveParam(0)
                                    newSegment.Y1 = -arrCurveParam(2)
                                Case LineSegmentOrientation.DYnegZ
                                    newSegment.X1 = -arrCurveParam(2)
                                    newSegment.Y1 = arrCurveParam(1)
                                Case LineSegmentOrientation.NDX
                                    newSegment.X1 = -arrCurveParam(0)
                                    newSegment.Y1 = arrCurveParam(1)
                                Case LineSegmentOrientation.NDXnegZ
                                    newSegment.X1 = -arrCurveParam(0)
                                    newSegment.Y1 = -arrCurveParam(2)
                                Case LineSegmentOrientation.NDYnegZ
                                    newSegment.X1 = arrCurveParam(2)
                                    newSegment.Y1 = arrCurveParam(1)
                            End Select
                        End If
                    End If
                Case swCurveTypes_e.SPCURVE_TYPE
                    bIsArc = True
            End Select

            If bIsArc Then
                'Check that the arc is approximately a line.
                arcPts = swCurve.GetTessPts(resNumericTol, resAngularTol, epStartPt, epEndPt)
                If IsProjectedArcALine(arcPts, Orientation) Then
                    newSegment.segType = clsLineSegment.enumsegType.Line
                    newSegment.IncludeAngle = 0
                Else
                    newSegment.segType = clsLineSegment.enumsegType.Arc

                    ' CircleParams gives the centre in indices 0-2 and the axis direction in
                    ' indices 3-5.
                    Dim arcParams As Object = swCurve.CircleParams

                    ' The axis component along the view direction (index 5 for Z, 4 for Y, 3 for
                    ' X) must equal exactly 1 to take the first branch, so an axis of -1 or a
                    ' tilted axis takes the Else branch. The mirrored N orientations pass the
                    ' opposite flag because negating one axis reverses the arc's sense. The centre
                    ' is still in model units, like the end points, which are not yet scaled.
                    Select Case Orientation
                        Case LineSegmentOrientation.DXY
                            If arcParams(5) = 1 Then
                                newSegment.IncludeAngle = newSegment.CalcIncludeAngle(arcParams(0), arcParams(1), True)
                            Else
                                newSegment.IncludeAngle = newSegment.CalcIncludeAngle(arcParams(0), arcParams(1), False)
                            End If
                        Case LineSegmentOrientation.DXnegZ
                            If arcParams(4) = 1 Then
                                newSegment.IncludeAngle = newSegment.CalcIncludeAngle(arcParams(0), -arcParams(2), True)
                            Else
                                newSegment.IncludeAngle = newSegment.CalcIncludeAngle(arcParams(0), -arcParams(2), False)
                            End If
                        Case LineSegmentOrientation.DYnegZ
                            If arcParams(3) = 1 Then
                                newSegment.IncludeAngle = newSegment.CalcIncludeAngle(-arcParams(2), arcParams(1), True)
                            Else
                                newSegment.IncludeAngle = newSegment.CalcIncludeAngle(-arcParams(2), arcParams(1), False)
                            End If
                        Case LineSegmentOrientation.NDX
                            If arcParams(5) = 1 Then
                                newSegment.IncludeAngle = newSegment.CalcIncludeAngle(-arcParams(0), arcParams(1), False)
                            Else
                                newSegment.IncludeAngle = newSegment.CalcIncludeAngle(-arcParams(0), arcParams(1), True)
                            End If
                        Case LineSegmentOrientation.NDXnegZ
                            If arcParams(4) = 1 Then
                                newSegment.IncludeAngle = newSegment.CalcIncludeAngle(-arcParams(0), -arcParams(2), False)
                            Else
                                newSegment.IncludeAngle = newSegment.CalcIncludeAngle(-arcParams(0), -arcParams(2), True)
                            End If
                        Case LineSegmentOrientation.NDYnegZ
                            If arcParams(3) = 1 Then
                                newSegment.IncludeAngle = newSegment.CalcIncludeAngle(arcParams(2), arcParams(1), False)
                            Else
                                newSegment.IncludeAngle = newSegment.CalcIncludeAngle(arcParams(2), arcParams(1), True)
                            End If
                    End Select

                End If
            End If
            ' Scaling is done last so that every branch above works in model units; Diameter is
            ' already in millimetres and is left alone.
            newSegment.X1 *= 1000
            newSegment.Y1 *= 1000
            newSegment.X2 *= 1000
            newSegment.Y2 *= 1000
            Return newSegment
        Catch ex As Exception
            ' Rethrows the original exception unchanged, so callers see the API error as raised.
            Throw
        End Try

    End Function

    ''' <summary>
    ''' To get lines segments from each outlines
    ''' </summary>
    ''' <param name="Orientation">DXY = 1, DXnegZ = 2, DYnegZ = 3, NDX = 4, NDXnegZ = 5, NDYnegZ = 6</param>
    ''' <param name="swBody">The normal body to be processed. If not specified, use first solidbody found.</param>
    Private Function GetLineSegmentsFromComponent(ByVal Orientation As Integer, ByVal objComponent As Component2, Optional ByVal swBody As Body2 = Nothing, Optional ByRef objHoles() As clsLineSegment = Nothing) As clsLineSegment()
        'get line segments object from outlines

        Dim swComp As Component2 = Nothing
        Dim swPart As SolidWorks.Interop.sldworks.PartDoc

        Dim swModeler As Modeler
        Dim swMath As SolidWorks.Interop.sldworks.MathUtility
        ' The modeler computes the outlines and the math utility builds the view-axis vector it
        ' needs.
        swModeler = objSWApp.GetModeler
        swMath = objSWApp.GetMathUtility
        Dim swSldVectorViewAxis As SolidWorks.Interop.sldworks.MathVector
        Dim swBodies As Object
        Dim resBodyOutlines() As Object = Nothing
        Dim resOutlineType() As Object = Nothing
        Dim resIdInfo() As Double = Nothing
        Dim myOutlines() As DispatchWrapper
        Dim resNumericTol As Double = 0.00001
        Dim nOutlineCount As Long
        Dim nAAOutlines As Long
        Dim swOutlineCurve As clsOutlineCurve
        Dim swOutline As clsOutline = Nothing
        Dim swOutlines As New clsSWFunc.OutlineHashtable
        Dim lOldOutlineIndex As Long = -1
        Dim lOutlineIndex As Long

        Dim swEdge As SolidWorks.Interop.sldworks.Edge
        Dim swFace As SolidWorks.Interop.sldworks.Face2
        Dim myViewAxis As Object
        Dim aViewAxis(2) As Double

        swComp = objComponent

        ' The view axis points into the screen for each orientation: -Z for the XY views, -Y for
        ' the X/-Z views and -X for the Y/-Z views. An orientation outside these leaves a zero
        ' vector.
        Select Case Orientation
            Case LineSegmentOrientation.DXY, LineSegmentOrientation.NDX
                aViewAxis(0) = 0 : aViewAxis(1) = 0 : aViewAxis(2) = -1
            Case LineSegmentOrientation.DXnegZ, LineSegmentOrientation.NDXnegZ
                aViewAxis(0) = 0 : aViewAxis(1) = -1 : aViewAxis(2) = 0
            Case LineSegmentOrientation.DYnegZ, LineSegmentOrientation.NDYnegZ
                aViewAxis(0) = -1 : aViewAxis(1) = 0 : aViewAxis(2) = 0
        End Select

        myViewAxis = aViewAxis
        swSldVectorViewAxis = swMath.CreateVector(myViewAxis)

        ' Body source in priority order: the explicit body, then every body of the component, then
        ' the active document cast as a part.
        If swBody Is Nothing Then
            If Not swComp Is Nothing Then
                swBodies = swComp.GetBodies2(-1)
            Else
                swPart = objSWApp.ActiveDoc
                swBodies = swPart.GetBodies2(-1, True)
            End If
        Else
            Dim newArray(0) As Body2
            newArray(0) = swBody
            swBodies = newArray
        End If

        ' With no bodies the function returns Nothing before touching objHoles.
        If swBodies Is Nothing Then Return Nothing

        ' Each body is wrapped in a DispatchWrapper so that COM marshals the array as IDispatch
        ' objects, which GetBodyOutline expects.
        ReDim myOutlines(UBound(swBodies))
        For nCount = LBound(swBodies) To UBound(swBodies)
            myOutlines(nCount) = New DispatchWrapper(swBodies(nCount))
        Next

        ' GetBodyOutline fills three parallel arrays (curve, source entity, outline id) and
        ' returns how many entries they hold.
        nOutlineCount = swModeler.GetBodyOutline(myOutlines, swSldVectorViewAxis, resNumericTol, resBodyOutlines, resOutlineType, resIdInfo)

        If nOutlineCount > 0 Then
            For nAAOutlines = 0 To CType(nOutlineCount - 1, Long)

                ' A new outline starts only when the id differs from the previous entry, so curves
                ' of one outline are grouped only while they arrive consecutively.
                lOutlineIndex = CLng(resIdInfo(nAAOutlines))

                If lOutlineIndex <> lOldOutlineIndex Then
                    lOldOutlineIndex = lOutlineIndex
                    swOutline = New clsOutline(Orientation)
                    swOutline.lIndex = lOutlineIndex
                    swOutlines.Add(lOutlineIndex, swOutline)
                End If

                swOutlineCurve = New clsOutlineCurve

                ' The curve and its source entity come from the same index of the parallel arrays.
                swOutlineCurve.swCurve = resBodyOutlines(nAAOutlines)
                swOutlineCurve.swEntity = resOutlineType(nAAOutlines)

                ' Assigning a face to an Edge variable raises an error. The variable is cleared
                ' first so that a failed cast leaves it Nothing. This error mode stays active for
                ' the rest of the loop.
                On Error Resume Next
                swEdge = Nothing 'Suppress error if failed.
                ' If the entity is not an edge, the failed assignment is skipped and swEdge stays
                ' Nothing.
                swEdge = resOutlineType(nAAOutlines)
                If Not swEdge Is Nothing Then
                    swOutlineCurve.nType = swSelectType_e.swSelEDGES
                End If

                On Error Resume Next
                swFace = Nothing 'Suppress error if failed.
                ' The face test runs after the edge test, so if both casts succeed the face type
                ' wins; if neither does, nType keeps its default.
                swFace = resOutlineType(nAAOutlines)
                If Not swFace Is Nothing Then
                    swOutlineCurve.nType = swSelectType_e.swSelFACES
                End If

                swOutline.AddCurve(swOutlineCurve, swOutlineCurve)

            Next nAAOutlines
        End If

        ' Restores normal error handling so that errors from the conversion below reach the
        ' caller.
        On Error GoTo 0
        GetLineSegmentsFromComponent = GetLineSegmentsFromOutlines(swOutlines, 1, Orientation, objComponent, objHoles)

    End Function

    ''' <summary>
    ''' GetBodyBox gives (xmin, ymin, zmin, xmax, ymax, zmax), and the area is that of the box
    ''' projected onto the view plane, e.g. a DXY box (0, 0, 0, 0.1, 0.05, 0.02) gives 0.1 * 0.05 =
    ''' 0.005. A missing or short box, or an unknown orientation, gives 0.
    ''' </summary>
    Private Function GetBoundingBoxAreaByOrientation(ByVal boundingBox As Object, ByVal orientation As Byte) As Double
        If boundingBox Is Nothing Then Return 0.0
        If boundingBox.Length < 6 Then Return 0.0

        Select Case orientation
            Case LineSegmentOrientation.DYnegZ, LineSegmentOrientation.NDYnegZ
                Return Math.Abs(boundingBox(2) - boundingBox(5)) * Math.Abs(boundingBox(1) - boundingBox(4))
            Case LineSegmentOrientation.DXnegZ, LineSegmentOrientation.NDXnegZ
                Return Math.Abs(boundingBox(0) - boundingBox(3)) * Math.Abs(boundingBox(2) - boundingBox(5))
            Case LineSegmentOrientation.DXY, LineSegmentOrientation.NDX
                Return Math.Abs(boundingBox(0) - boundingBox(3)) * Math.Abs(boundingBox(1) - boundingBox(4))
            Case Else
                Return 0.0
        End Select
    End Function

    ''' <summary>
    ''' Get the largest body (with maximum bounding box area based on the view orientation) of a part
    ''' </summary>
    ''' <param name="part">The part containing the bodies to be processed.</param>
    ''' <param name="Orientation">DXY = 1, DXnegZ = 2, DYnegZ = 3, NDX = 4, NDXnegZ = 5, NDYnegZ = 6</param>
    Private Function GetLargestBodyByExtents(ByVal part As SolidWorks.Interop.sldworks.PartDoc, ByVal Orientation As Byte) As SolidWorks.Interop.sldworks.Body2
        'get the largest body
        Dim swBodies As Object = Nothing

        ' Stays Nothing when no part is given and the current model is not a part document, or
        ' when no bodies are found.
        GetLargestBodyByExtents = Nothing

        If part IsNot Nothing Then
            swBodies = part.GetBodies2(-1, True)
        Else
            If objSWModel.GetType = swDocumentTypes_e.swDocPART Then
                swBodies = CType(objSWModel, SolidWorks.Interop.sldworks.PartDoc).GetBodies2(-1, True)
            End If
        End If

        If swBodies Is Nothing Then Return GetLargestBodyByExtents

        Dim currentArea As Double
        Dim maxArea As Double
        ' maxArea starts at 0 and the test is >=, so the first body always qualifies, even with
        ' zero area, and on equal areas the later body wins.
        For Each swBody As Body2 In swBodies

            currentArea = GetBoundingBoxAreaByOrientation(swBody.GetBodyBox, Orientation)
            If currentArea >= maxArea Then
                GetLargestBodyByExtents = swBody
                maxArea = currentArea
            End If

        Next

    End Function

#End Region

End Class
