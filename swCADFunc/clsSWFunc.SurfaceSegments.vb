' Builds SolidWorks geometry for traces and vias and prepares the data it is built from.
' GetSurfaceSegment and GetSurfaceLineSegmentFromPoints turn a segment into a vertical rectangular
' sheet. They sweep a curve along an up vector and trim it with four straight edges. ThickenTrace
' unions such sheets and thickens them into solids, splitting into several solids where thickening
' fails. FilterLineSegments and CleanLineSegments first fold short or same-direction segments into
' the preceding one, changing end points on the caller's objects. GetExtrusionsByLayerNo selects
' extrusions by layer, and AddViasToBody uses it to pick via extrusions one layer beyond the trace
' and add them to a body.
Option Strict Off
Option Explicit On
Imports cwUDTDEF
Imports cwOPTDEF
Imports System.Drawing.Size
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports cwLanguage.clsLanguage

Partial Public Class clsSWFunc

    ''' <summary>
    ''' Builds a rectangular sheet standing on the start–end line and reaching up by the up vector.
    ''' Example: start (0,0,0), end (1,0,0) and up (0,0,0.5) give corners p3 = (1,0,0.5) and p4 =
    ''' (0,0,0.5), and the sheet is the 1 × 0.5 rectangle between the four points.
    ''' </summary>
    Private Function GetSurfaceLineSegmentFromPoints(ByVal startPt As Double(), ByVal endPt As Double(),
                                                 ByVal up As Double(), ByVal xvect As Double()) As SolidWorks.Interop.sldworks.Body2
        Dim swModeler As SolidWorks.Interop.sldworks.Modeler = objSWApp.GetModeler
        Dim swMath As SolidWorks.Interop.sldworks.MathUtility = objSWApp.GetMathUtility
        Dim p1 As SolidWorks.Interop.sldworks.MathPoint = swMath.CreatePoint(startPt)
        Dim p2 As SolidWorks.Interop.sldworks.MathPoint = swMath.CreatePoint(endPt)
        Dim lineVector As SolidWorks.Interop.sldworks.MathVector = p2.Subtract(p1)
        ' CreateLine gives an unbounded line through startPt, so sweeping it along up yields an
        ' unbounded surface that the trimming loop below cuts to size.
        Dim seg As SolidWorks.Interop.sldworks.Curve = swModeler.CreateLine(startPt, lineVector.ArrayData)
        Dim surf As SolidWorks.Interop.sldworks.Surface = swModeler.CreateSweptSurface(seg, up)
        Dim upvect As SolidWorks.Interop.sldworks.MathVector = swMath.CreateVector(up)
        Dim p3 As Double() = p2.AddVector(upvect).ArrayData
        Dim p4 As Double() = p1.AddVector(upvect).ArrayData

        ' The four edges form one closed loop, start → end → p3 → p4 → start. Each edge is a line
        ' trimmed between consecutive corners, and Scale(-1) reverses the direction so the loop
        ' keeps running the same way round for CreateTrimmedSheet4.
        Dim edges(0 To 3) As SolidWorks.Interop.sldworks.Curve
        edges(0) = swModeler.CreateLine(startPt, lineVector.ArrayData)
        edges(0) = edges(0).CreateTrimmedCurve2(startPt(0), startPt(1), startPt(2),
                                                endPt(0), endPt(1), endPt(2))
        edges(1) = swModeler.CreateLine(endPt, upvect.ArrayData)
        edges(1) = edges(1).CreateTrimmedCurve2(endPt(0), endPt(1), endPt(2),
                                                p3(0), p3(1), p3(2))
        edges(2) = swModeler.CreateLine(p3, lineVector.Scale(-1).ArrayData)
        edges(2) = edges(2).CreateTrimmedCurve2(p3(0), p3(1), p3(2),
                                                p4(0), p4(1), p4(2))
        edges(3) = swModeler.CreateLine(p4, upvect.Scale(-1).ArrayData)
        edges(3) = edges(3).CreateTrimmedCurve2(p4(0), p4(1), p4(2),
                                                startPt(0), startPt(1), startPt(2))
        GetSurfaceLineSegmentFromPoints = surf.CreateTrimmedSheet4(edges, False)
    End Function

    ''' <summary>
    ''' Builds a vertical sheet for one trace segment from the points GetPointsFromLineSegment
    ''' derives, swept along UpVector. It returns Nothing for a zero-length segment or when building
    ''' the boundary edges throws.
    ''' </summary>
    Private Function GetSurfaceSegment(ByVal lineSegment As clsLineSegment, ByVal Orientation As Byte,
                                      ByVal zOffset As Double, ByVal height As Double,
                                       ByRef swModeler As SolidWorks.Interop.sldworks.Modeler,
                                       ByRef swMath As SolidWorks.Interop.sldworks.MathUtility) As SolidWorks.Interop.sldworks.Body2

        Dim PtA(0 To 2) As Double
        Dim PtB(0 To 2) As Double
        Dim PtMiddle(0 To 2) As Double
        Dim Center(0 To 2) As Double
        Dim PtBOnCircle(0 To 2) As Double
        Dim UpVector(0 To 2) As Double
        Dim rightVector(0 To 2) As Double

        Dim returnVal As SolidWorks.Interop.sldworks.Surface

        ' A segment whose end points coincide has no direction to sweep, so no sheet is built.
        If lineSegment.x1 = lineSegment.x2 And lineSegment.y1 = lineSegment.y2 Then
            Return Nothing
        End If
        ' Fills PtA, Center, PtB, UpVector and rightVector in place, and everything below reads
        ' these arrays.
        GetPointsFromLineSegment(lineSegment, Orientation, zOffset, height, PtA, Center, PtB, UpVector,
                                 rightVector, 0.0, 0.0)

        Dim D1 As SolidWorks.Interop.sldworks.MathPoint = swMath.CreatePoint(PtA)
        Dim D2 As SolidWorks.Interop.sldworks.MathPoint = swMath.CreatePoint(PtB)
        Dim D As SolidWorks.Interop.sldworks.MathVector = D2.Subtract(D1)
        Dim startParam As Object = Nothing, endParam As Object = Nothing
        Dim seg As SolidWorks.Interop.sldworks.Curve
        If lineSegment.segType = clsLineSegment.enumsegType.LineSeg Then
            seg = (swModeler.CreateLine(PtA, D.ArrayData))
            returnVal = swModeler.CreateSweptSurface(seg, UpVector)
        ElseIf lineSegment.segType = clsLineSegment.enumsegType.ArcSeg Then
            ' The radius is Diameter / 2000, which is half the diameter scaled by 1/1000. The
            ' circle is first built with PtB as both start and end point. If that fails, a point
            ' from GetEdgePt is tried, and if that also fails, a straight line is used instead.
            seg = (swModeler.CreateArc(Center, UpVector, lineSegment.Diameter / 2000, PtB, PtB))
            If seg IsNot Nothing Then
                returnVal = swModeler.CreateSweptSurface(seg, UpVector)
            Else
                PtBOnCircle = GetEdgePt(Center, lineSegment.Diameter / 2000, Orientation)
                seg = (swModeler.CreateArc(Center, UpVector, lineSegment.Diameter / 2000, PtBOnCircle,
                                           PtBOnCircle))
                If seg Is Nothing Then
                    seg = (swModeler.CreateLine(PtA, D.ArrayData))
                Else

                    ' GetClosestPointOn returns the point's coordinates in its first three
                    ' entries. PtA and PtB are replaced by their projections onto the circle, and
                    ' D1/D2 are rebuilt so that the upper corners computed below sit above the
                    ' projected points.
                    startParam = seg.GetClosestPointOn(PtA(0), PtA(1), PtA(2))
                    endParam = seg.GetClosestPointOn(PtB(0), PtB(1), PtB(2))
                    PtMiddle(0) = startParam(0)
                    PtMiddle(1) = startParam(1)
                    PtMiddle(2) = startParam(2)
                    PtBOnCircle(0) = endParam(0)
                    PtBOnCircle(1) = endParam(1)
                    PtBOnCircle(2) = endParam(2)
                    PtA(0) = startParam(0)
                    PtA(1) = startParam(1)
                    PtA(2) = startParam(2)
                    PtB(0) = endParam(0)
                    PtB(1) = endParam(1)
                    PtB(2) = endParam(2)
                    D1 = swMath.CreatePoint(PtA)
                    D2 = swMath.CreatePoint(PtB)

                End If
                returnVal = swModeler.CreateSweptSurface(seg, UpVector)
            End If
        Else
            ' Any segment type other than line or arc gets a planar surface through Center, and
            ' segments then stays Nothing when the sheet is trimmed.
            returnVal = swModeler.CreatePlanarSurface2(Center, UpVector, rightVector)
        End If

        ' PtC and PtD are PtB and PtA raised by UpVector, giving the upper corners. The edges
        ' below run PtA → PtB → PtC → PtD → PtA, all as straight lines, also for arcs.
        Dim D3 As SolidWorks.Interop.sldworks.MathVector = swMath.CreateVector(UpVector)
        Dim PtC As Double() = D2.AddVector(D3).ArrayData
        Dim PtD As Double() = D1.AddVector(D3).ArrayData
        Dim segments As SolidWorks.Interop.sldworks.Curve() = Nothing

        Try


            If lineSegment.segType = clsLineSegment.enumsegType.LineSeg Or lineSegment.segType = clsLineSegment.enumsegType.ArcSeg Then

                ReDim segments(0 To 3)

                segments(0) = (swModeler.CreateLine(PtA, D.ArrayData))
                segments(0) = segments(0).CreateTrimmedCurve2(PtA(0), PtA(1), PtA(2), PtB(0), PtB(1), PtB(2))

                segments(1) = (swModeler.CreateLine(PtB, D3.ArrayData))
                segments(1) = segments(1).CreateTrimmedCurve2(PtB(0), PtB(1), PtB(2), PtC(0), PtC(1), PtC(2))

                segments(2) = (swModeler.CreateLine(PtC, D.Scale(-1.0).ArrayData))
                segments(2) = segments(2).CreateTrimmedCurve2(PtC(0), PtC(1), PtC(2), PtD(0), PtD(1), PtD(2))

                segments(3) = (swModeler.CreateLine(PtD, D3.Scale(-1.0).ArrayData))
                segments(3) = segments(3).CreateTrimmedCurve2(PtD(0), PtD(1), PtD(2), PtA(0), PtA(1), PtA(2))
            End If

        Catch ex As Exception
            ' Any exception while building the edges yields Nothing instead of a partial sheet.
            Return Nothing
        End Try

        Return returnVal.CreateTrimmedSheet4(segments, False)

    End Function

    ''' <summary>
    ''' Returns the extrusions that touch layerNo, or Nothing. Without getExact, an extrusion
    ''' matches when zMinLayer ≤ layerNo ≤ zMaxLayer. With getExact, it matches only when zMinLayer
    ''' or zMaxLayer equals layerNo. onlyHoles drops every Extrude-type entry first.
    ''' </summary>
    Private Function GetExtrusionsByLayerNo(ByVal extrusionsIn As clsExtrusion(),
                                             ByVal layerNo As Integer,
                                            Optional ByVal getExact As Boolean = False,
                                            Optional ByVal onlyHoles As Boolean = False) As clsExtrusion()
        'nun auf basis layerNos
        Dim extrusionsOut As clsExtrusion() = Nothing
        Dim extNo As Integer = 0
        ' Counts only entries accepted by a layer test. Entries taken merely for being holes or
        ' FiniteLayers are not counted, and this decides the final Nothing check.
        Dim layerslablesCount As Integer = 0
        Dim onlyOneExtrusion As Boolean = False
        ' A single-extrusion input bypasses the CADENCE first-on-layer rule below.
        If extrusionsIn IsNot Nothing AndAlso extrusionsIn.Length = 1 Then onlyOneExtrusion = True
        If extrusionsIn IsNot Nothing Then
            Dim firstOnLayer As Boolean = True
            For i As Integer = 0 To extrusionsIn.Length - 1
                If onlyHoles Then
                    If extrusionsIn(i).ExtrudeType = clsExtrusion.enmExtrudeType.Extrude Then
                        Continue For
                    End If
                End If

                If clsOptions.Instance.UseNewIDX3Project And clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE" And Not onlyOneExtrusion Then

                    ' VB's And binds tighter than Or, so firstOnLayer limits only the range test.
                    ' Without getExact, just the first matching extrusion is taken, and later ones
                    ' only if they are holes. With getExact, every exact match is taken
                    ' regardless.
                    If firstOnLayer And (Not getExact And ((extrusionsIn(i).zMinLayer <= layerNo) And (extrusionsIn(i).zMaxLayer >= layerNo))) Or (getExact And ((extrusionsIn(i).zMaxLayer = layerNo) Or (extrusionsIn(i).zMinLayer = layerNo))) Then
                        ReDim Preserve extrusionsOut(0 To extNo)
                        extrusionsOut(extNo) = extrusionsIn(i)
                        extNo += 1
                        layerslablesCount += 1
                        firstOnLayer = False
                    ElseIf extrusionsIn(i).ExtrudeType = clsExtrusion.enmExtrudeType.Hole And ((Not getExact And ((extrusionsIn(i).zMinLayer <= layerNo) And (extrusionsIn(i).zMaxLayer >= layerNo))) Or (getExact And ((extrusionsIn(i).zMaxLayer = layerNo) Or (extrusionsIn(i).zMinLayer = layerNo)))) Then
                        ReDim Preserve extrusionsOut(0 To extNo)
                        extrusionsOut(extNo) = extrusionsIn(i)
                        extNo += 1
                    End If
                ElseIf clsOptions.Instance.UseNewIDX3Project And clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE" And (getExact And (extrusionsIn(i).zMinLayer > layerNo And extrusionsIn(i).zMaxLayer > layerNo)) Then

                    ReDim Preserve extrusionsOut(0 To extNo)
                    extrusionsOut(extNo) = extrusionsIn(i)
                    extNo += 1
                    layerslablesCount += 1
                Else

                    If extrusionsIn(i).zMaxDef = clsExtrusion.enmZdefinition.FiniteLayers Or extrusionsIn(i).ExtrudeType = clsExtrusion.enmExtrudeType.Hole Then ' bei bis zur Bohrung werden alle extrusionen angezeigt, weil doch nur holes!!!!

                        ' Such entries are added without raising layerslablesCount.
                        ReDim Preserve extrusionsOut(0 To extNo)
                        extrusionsOut(extNo) = extrusionsIn(i)
                        extNo += 1
                    ElseIf (Not getExact And ((extrusionsIn(i).zMinLayer <= layerNo) And (extrusionsIn(i).zMaxLayer >= layerNo))) Or (getExact And ((extrusionsIn(i).zMaxLayer = layerNo) Or (extrusionsIn(i).zMinLayer = layerNo))) Then
                        ReDim Preserve extrusionsOut(0 To extNo)
                        extrusionsOut(extNo) = extrusionsIn(i)
                        extNo += 1
                        layerslablesCount += 1
                    End If
                End If

            Next
        End If


        ' Example: if the input holds only holes and none passes a layer test, with onlyHoles
        ' False, extrusionsOut has entries but the count is 0, so Nothing is returned. With
        ' onlyHoles True, the list is returned as it stands, possibly Nothing.
        If layerslablesCount = 0 And Not onlyHoles Then Return Nothing

        Return extrusionsOut
    End Function

    ''' <summary>
    ''' For each via not filtered out, takes its extrusions on the layer next to the trace:
    ''' layerNoMax + 1 when the trace shape is on top, layerNoMin − 1 otherwise, matched exactly.
    ''' These are added to baseBody through AddExtrusionsToBody, and progress is reported through
    ''' feedbackfunc.
    ''' </summary>
    Private Function AddViasToBody(ByVal baseBody As SolidWorks.Interop.sldworks.Body2,
                                   ByVal tc As cwUDTDEF.clsTrace,
                                   ByVal layerNoMax As Integer, ByVal layerNoMin As Integer, ByVal offset As Double,
                                   ByVal feedbackfunc As ShowFeedback,
                                   ByVal onlyTopAndBottom As Boolean,
                                   ByRef swModeler As SolidWorks.Interop.sldworks.Modeler,
                                   ByRef swMathUtility As SolidWorks.Interop.sldworks.MathUtility) As SolidWorks.Interop.sldworks.Body2

        Dim vias As clsVia() = tc.Vias
        Dim feedbackstr As String
        Dim insufficientViaAreaWarningOccured As Boolean = False
        Dim vExts() As clsExtrusion
        Dim retb1 As Object = Nothing
        Dim viaExt As clsExtrusion
        ' The copy of baseBody is the fallback result when no extrusion produced a body, and it is
        ' released otherwise.
        Dim cpyBase As SolidWorks.Interop.sldworks.Body2 = CType(baseBody.Copy, SolidWorks.Interop.sldworks.Body2)

        If Not vias Is Nothing Then
            For Each v In vias

                If Not v.IsFilteredOut Then
                    If tc.Shape.OnTop Then
                        vExts = GetExtrusionsByLayerNo(v.Shape.Extrusions, layerNoMax + 1, True)
                    Else
                        vExts = GetExtrusionsByLayerNo(v.Shape.Extrusions, layerNoMin - 1, True)
                    End If
                    If vExts IsNot Nothing Then
                        For Each ext In vExts
                            ' Without onlyTopAndBottom, only Extrude-type extrusions are added.
                            ' With it, every type that has line segments is used.
                            If ext.ExtrudeType <> clsExtrusion.enmExtrudeType.Extrude And Not onlyTopAndBottom Then Continue For
                            If ext.LineSegments Is Nothing Then Continue For

                            If onlyTopAndBottom Then
                                viaExt = ext
                            Else
                                viaExt = ext
                            End If

                            ' Each call starts from baseBody and overwrites retb1, so the value
                            ' returned below comes from the last call made.
                            retb1 = AddExtrusionsToBody(baseBody, {viaExt}, v.Xpos, v.Ypos, offset, False, tc.Shape.OnTop,
                                                            insufficientViaAreaWarningOccured,
                                                            Nothing, Nothing, Nothing, False, swModeler, swMathUtility)


                            ' The warning flag is set by AddExtrusionsToBody and never reset here,
                            ' so after the first warning no further success messages appear.
                            ' Unless PADSCreateTeardrops is set, the remaining extrusions of the
                            ' current via are then skipped.
                            If Not insufficientViaAreaWarningOccured Then
                                feedbackfunc(langStr(1547, v.Name, tc.Name), 0)
                            Else
                                If Not clsOptions.Instance.PADSCreateTeardrops Then
                                    Exit For
                                End If
                            End If
                        Next

                    End If
                End If
            Next
        End If
        ' retb1 holds the array returned by AddExtrusionsToBody, and its first element is the
        ' result body.
        If retb1 Is Nothing Then
            Return cpyBase
        Else
            System.Runtime.InteropServices.Marshal.ReleaseComObject(cpyBase)
            Return retb1(0)
        End If
    End Function

    ''' <summary>
    ''' Drops segments shorter than minLength by stretching the previously kept segment's end to the
    ''' short segment's end. Example with minLength 1 and lengths 5, 0.2 and 4: two segments remain,
    ''' and the first now ends where the 0.2 one ended. Short segments before the first kept one are
    ''' dropped outright, and Nothing is returned when nothing is kept.
    ''' </summary>
    Private Function FilterLineSegments(ByVal lsegs As clsLineSegment(), ByVal minLength As Double) As clsLineSegment()
        Dim lSegsOut As clsLineSegment() = Nothing
        Dim lSegsOutCount As Integer = 0

        If lsegs IsNot Nothing Then
            For Each ls In lsegs
                If ls.Length < minLength Then
                    If lSegsOutCount > 0 Then
                        ' This writes into the caller's segment object, so the input array sees
                        ' the new end point too. The stretched length is not checked again.
                        lSegsOut(lSegsOutCount - 1).x2 = ls.x2
                        lSegsOut(lSegsOutCount - 1).y2 = ls.y2
                    End If
                Else
                    ReDim Preserve lSegsOut(0 To lSegsOutCount)
                    lSegsOut(lSegsOutCount) = ls
                    lSegsOutCount += 1
                End If
            Next
        End If
        Return lSegsOut
    End Function

    ''' <summary>
    ''' Unions the thin sheets one by one and thickens the running union to width on both sides
    ''' after each step. When a thickening fails, the last good solid becomes a result and a new run
    ''' starts from the current sheet alone. Example: for sheets A, B and C, where A∪B thickens but
    ''' A∪B∪C does not, the results are thick(A∪B) and thick(C).
    ''' </summary>
    Private Function ThickenTrace(ByVal thinBodies As SolidWorks.Interop.sldworks.Body2(),
                                  ByVal width As Double, ByRef swModeler As SolidWorks.Interop.sldworks.Modeler) As SolidWorks.Interop.sldworks.Body2()
        Dim tickenBody As SolidWorks.Interop.sldworks.Body2 = Nothing
        Dim lastTickenBody As SolidWorks.Interop.sldworks.Body2 = Nothing
        Dim currThinBody As SolidWorks.Interop.sldworks.Body2 = Nothing
        Dim returnBodies As SolidWorks.Interop.sldworks.Body2() = Nothing
        Dim returnBodyCount As Integer = 0
        Dim [error] As Integer
        Dim feedbStr As String

        If thinBodies IsNot Nothing Then
            For Each b In thinBodies
                If currThinBody Is Nothing Then
                    currThinBody = CType(b.Copy, SolidWorks.Interop.sldworks.Body2)
                Else
                    ' Operations2 returns an array of bodies. If the union returns Nothing,
                    ' currThinBody stays as it was and b is left out of this run.
                    Dim unionBodies As Object = currThinBody.Operations2(swBodyOperationType_e.SWBODYADD, b.Copy, [error])
                    If unionBodies IsNot Nothing Then currThinBody = CType(unionBodies(0), SolidWorks.Interop.sldworks.Body2)
                End If

                tickenBody = swModeler.ThickenSheet(currThinBody, width, swThickenDirection_e.swThickenDirection_Both)

                If tickenBody IsNot Nothing Then
                    lastTickenBody = tickenBody
                Else
                    If lastTickenBody IsNot Nothing Then
                        ReDim Preserve returnBodies(0 To returnBodyCount)
                        returnBodies(returnBodyCount) = lastTickenBody
                        returnBodyCount += 1
                    End If
                    ' If b alone cannot be thickened either, currThinBody is cleared so the next
                    ' sheet starts a fresh run.
                    lastTickenBody = swModeler.ThickenSheet(b, width, swThickenDirection_e.swThickenDirection_Both)
                    If lastTickenBody IsNot Nothing Then
                        currThinBody = b
                    Else
                        currThinBody = Nothing
                    End If
                End If

            Next

        End If
        ' The last run's solid is appended unless that same object is already in the list. Nothing
        ' is returned when no thickening succeeded.
        If lastTickenBody IsNot Nothing Then
            If returnBodies Is Nothing Then
                ReDim Preserve returnBodies(0 To returnBodyCount)
                returnBodies(returnBodyCount) = lastTickenBody
                returnBodyCount += 1
            ElseIf Array.IndexOf(returnBodies, lastTickenBody) = -1 Then
                ReDim Preserve returnBodies(0 To returnBodyCount)
                returnBodies(returnBodyCount) = lastTickenBody
                returnBodyCount += 1
            End If

        End If
        Return returnBodies
    End Function

    ''' <summary>
    ''' Merges consecutive straight segments whose AbsAngle agrees to six decimals into one, while
    ''' arcs and direction changes start a new entry. Example: (0,0)–(1,0) followed by (1,0)–(3,0)
    ''' becomes (0,0)–(3,0).
    ''' </summary>
    Private Function CleanLineSegments(ByVal lsArr As clsLineSegment()) As clsLineSegment()
        'takes out HORZ/VERT line segments on the same line, and connects them
        Dim lsOut As clsLineSegment() = Nothing
        Dim lsOutcount As Integer = 0

        Dim lastAdded As clsLineSegment = Nothing
        Dim addSegment As Boolean = False
        If lsArr IsNot Nothing Then
            ' Sized to the input length as an upper bound, then cut to lsOutcount at the end.
            ReDim lsOut(0 To lsArr.Length - 1)
            For Each ls In lsArr
                addSegment = False
                If lastAdded Is Nothing Then
                    addSegment = True
                Else
                    If lastAdded.segType = clsLineSegment.enumsegType.LineSeg And ls.segType = clsLineSegment.enumsegType.LineSeg Then
                        ' On a match, the earlier segment's end is moved to the later one's end.
                        ' This changes the caller's segment object, so the input array is altered
                        ' as well.
                        If Math.Round(lastAdded.AbsAngle, 6) = Math.Round(ls.AbsAngle, 6) Then
                            'in the same direction
                            lastAdded.x2 = ls.x2
                            lastAdded.y2 = ls.y2
                            addSegment = False
                        Else
                            addSegment = True
                        End If
                    Else
                        addSegment = True
                    End If
                End If
                If addSegment Then
                    lsOut(lsOutcount) = ls
                    lastAdded = ls
                    lsOutcount += 1
                End If


            Next

        End If
        ' With no kept segments, including a Nothing input, this yields an empty array rather than
        ' Nothing, because ReDim Preserve on a Nothing array creates a new one.
        ReDim Preserve lsOut(0 To lsOutcount - 1)
        Return lsOut
    End Function

End Class
