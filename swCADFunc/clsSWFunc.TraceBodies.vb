' Builds SolidWorks solid bodies for a board model from ECAD trace and extrusion data.
' AddTracesToBody goes through the traces and checks the build stage before each one, so a cancel
' can stop the run. It hands each trace to AddTraceToBody, which cleans the trace's line segments
' with CleanLineSegments2, turns each segment into a sheet, thickens the sheets by the line width
' and unions the result into a base body passed by reference. AddExtrusionsToBody orders profile
' extrusions with OrderExtrusions, combines them through doBooleanOnBodies into one tool body, and
' then unions that body with the base or subtracts it. The class member useTracesDecal switches
' trace handling to adding vias only, and the last functions measure a body's extent and compare
' extrusion geometry.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.SWRouting
Imports cwUDTDEF
Imports cwUDTDEF.clsParams
Imports System.Math
Imports cwUDTDEF.clsBaseComponent.enumComponentType
Imports cwUDTDEF.clsExtrusion
Imports cwUDTDEF.clsLocation
Imports cwOPTDEF


Partial Public Class clsSWFunc


    ''' <summary>
    ''' Merges consecutive LINE segments so the trace path has fewer, non-overlapping pieces. Each
    ''' kept segment is the same object as in lsArr, and merges change the last kept object in
    ''' place, so the input segments can be modified. The result is never Nothing: Nothing or empty
    ''' input gives a zero-length array.
    ''' </summary>
    Private Function CleanLineSegments2(ByVal lsArr() As cwUDTDEF.clsLineSegment) As cwUDTDEF.clsLineSegment()
        ''voorkom dat in de traces delen in het spoor overlappen. Deze oneven delen geven bij het boolean
        ''optellen van de verschillende componentbodies problemen, bijv. in Tagnumbers of de boolean
        ''bewerking werkt niet
        Dim clsCleanedLineSegments() As cwUDTDEF.clsLineSegment = Nothing
        ' Count of kept segments; the array always has one spare slot beyond them until the final
        ' trim.
        Dim lngCounter As Integer = 0
        ' Last segment kept in the output; merges stretch this object instead of adding a new one.
        Dim clsPreviousSegment As cwUDTDEF.clsLineSegment = Nothing
        Dim blnMakeNewSegment As Boolean = False
        ' The same tolerance serves the near-vertical and near-horizontal tests and the endpoint
        ' gap test below.
        Dim dblTolerance As Double = 0.005 'vertical or horizontal distance in m that the lineSegment endpoints should be apart before a change starts to be accepted

        If Not lsArr Is Nothing Then
            For Each clsLS As cwUDTDEF.clsLineSegment In lsArr
                blnMakeNewSegment = False
                ' The first segment is always kept.
                If clsPreviousSegment Is Nothing Then
                    blnMakeNewSegment = True
                ElseIf clsPreviousSegment.segType = clsLineSegment.enumsegType.LINE And clsLS.segType = clsLineSegment.enumsegType.LINE Then

                    ' Same rounded direction: only the previous end point is overwritten, and the
                    ' current segment is dropped. Example: (0,0)-(1,0) followed by (1,0)-(2,0)
                    ' becomes one segment (0,0)-(2,0).
                    If Round(clsPreviousSegment.AbsAngle(), 6) = Round(clsLS.AbsAngle(), 6) Then 'als de hoeken op exact dezelfde afstand staan, dan kan het segment verlengd worden
                        clsPreviousSegment.x2 = clsLS.x2
                        clsPreviousSegment.y2 = clsLS.y2
                        blnMakeNewSegment = False
                        '''als de twee lijnsegmenten evenwijdig zijn aan elkaar, en binnen de tolerantie liggen
                        '''dan worden de coordinaten vergroot, zodat ze elkaar overlappen
                    ElseIf Round(clsPreviousSegment.AbsAngle(), 6) = Round(clsLS.AbsAngle(), 6) _
                      Or (Abs(clsPreviousSegment.x1 - clsPreviousSegment.x2) < dblTolerance And Abs(clsLS.x1 - clsLS.x2) < dblTolerance And Abs(clsPreviousSegment.x2 - clsLS.x1) < dblTolerance) Then
                        ' This branch is reached only when the rounded angles differ, so only the
                        ' near-vertical test decides. Both segments must span less than the
                        ' tolerance in x, and the previous end x must be within the tolerance of
                        ' the current start x. The previous y range then becomes the min..max of
                        ' all four y values. Example: prev (0,0)-(0.001,1) and current
                        ' (0.003,2)-(0.003,0.5) give prev y1=0 and y2=2, with x unchanged.
                        Dim dblTemp As Double = clsPreviousSegment.y1
                        If dblTemp > clsPreviousSegment.y2 Then dblTemp = clsPreviousSegment.y2
                        If dblTemp > clsLS.y1 Then dblTemp = clsLS.y1
                        If dblTemp > clsLS.y2 Then dblTemp = clsLS.y2
                        clsPreviousSegment.y1 = dblTemp
                        ' This starts from the new minimum, which is at most every other value, so
                        ' the checks below yield the maximum of all four.
                        dblTemp = clsPreviousSegment.y1
                        If dblTemp < clsPreviousSegment.y2 Then dblTemp = clsPreviousSegment.y2
                        If dblTemp < clsLS.y1 Then dblTemp = clsLS.y1
                        If dblTemp < clsLS.y2 Then dblTemp = clsLS.y2
                        clsPreviousSegment.y2 = dblTemp
                        blnMakeNewSegment = False

                    ElseIf Round(clsPreviousSegment.AbsAngle(), 6) = Round(clsLS.AbsAngle(), 6) _
                     Or (Abs(clsPreviousSegment.y1 - clsPreviousSegment.y2) < dblTolerance And Abs(clsLS.y1 - clsLS.y2) < dblTolerance And Abs(clsPreviousSegment.y2 - clsLS.y1) < dblTolerance) Then
                        ' Near-horizontal counterpart of the branch above: both segments span less
                        ' than the tolerance in y and the ends meet in y within the tolerance. The
                        ' previous x range is widened to the min..max of the four x values.
                        Dim dblTemp As Double = clsPreviousSegment.x1
                        If dblTemp > clsPreviousSegment.x2 Then dblTemp = clsPreviousSegment.x2
                        If dblTemp > clsLS.x1 Then dblTemp = clsLS.x1
                        If dblTemp > clsLS.x2 Then dblTemp = clsLS.x2
                        clsPreviousSegment.x1 = dblTemp
                        dblTemp = clsPreviousSegment.x1
                        If dblTemp < clsPreviousSegment.x2 Then dblTemp = clsPreviousSegment.x2
                        If dblTemp < clsLS.x1 Then dblTemp = clsLS.x1
                        If dblTemp < clsLS.x2 Then dblTemp = clsLS.x2
                        clsPreviousSegment.x2 = dblTemp
                        blnMakeNewSegment = False

                        '''als de twee lijnsegmenten tegen elkaar liggen, en binnen de tolerantie afwijken (ivm PCB Express)
                        '''dan worden de coordinaten aangepast, zodat ze aan elkaar grenzen
                    ElseIf (Abs(clsPreviousSegment.x1 - clsLS.x1) > dblTolerance Or Abs(clsPreviousSegment.y1 - clsLS.y1) > dblTolerance) _
                     And (Abs(clsPreviousSegment.x1 - clsLS.x2) > dblTolerance Or Abs(clsPreviousSegment.y1 - clsLS.y2) > dblTolerance) _
                     And (Abs(clsPreviousSegment.x2 - clsLS.x1) > dblTolerance Or Abs(clsPreviousSegment.y2 - clsLS.y1) > dblTolerance) _
                     And (Abs(clsPreviousSegment.x2 - clsLS.x2) > dblTolerance Or Abs(clsPreviousSegment.y2 - clsLS.y2) > dblTolerance) Then
                        ' Reached when every endpoint pair of the two segments differs by more
                        ' than the tolerance in x or y. The previous end is moved onto the current
                        ' start and the current segment is still kept. Example: previous end (1,0)
                        ' and current start (1.01,0.3) differ beyond 0.005 on every pair, so the
                        ' previous segment now ends at (1.01,0.3).
                        clsPreviousSegment.x2 = clsLS.x1
                        clsPreviousSegment.y2 = clsLS.y1
                        blnMakeNewSegment = True
                    Else
                        ' Some endpoints already coincide within the tolerance, so the current
                        ' segment is kept unchanged.
                        blnMakeNewSegment = True
                    End If
                Else
                    ' Arcs and other non-LINE types are never merged.
                    blnMakeNewSegment = True
                End If

                If blnMakeNewSegment = True Then
                    lngCounter += 1
                    ' Redimensioning to lngCounter gives lngCounter+1 slots, one more than the
                    ' kept segments; the extra slot is trimmed after the loop.
                    ReDim Preserve clsCleanedLineSegments(lngCounter)
                    clsCleanedLineSegments(lngCounter - 1) = clsLS
                    ' Only kept segments become the reference, so a merged segment goes on
                    ' absorbing the segments that follow it.
                    clsPreviousSegment = clsLS
                End If
            Next
        End If
        ' Drops the spare slot. With no kept segments the upper bound becomes -1, which gives an
        ' empty array rather than Nothing.
        ReDim Preserve clsCleanedLineSegments(lngCounter - 1)
        Return clsCleanedLineSegments
    End Function


    ''' <summary>
    ''' Builds solids for one trace and unions them into baseBody, which is updated by reference. It
    ''' returns baseBody, or Nothing as soon as a union into the base fails. bSuccess is cleared by
    ''' failed sheets, thickenings or unions. traceAdded is set only when a thickened body from the
    ''' per-segment or combined-sheet path is joined. zHeight ends as the height of the last
    ''' extrusion processed.
    ''' </summary>
    Private Function AddTraceToBody(ByRef baseBody As SolidWorks.Interop.sldworks.Body, ByVal trace As cwUDTDEF.clsTrace, ByVal layerNoMax As Integer, _
                                    ByVal layerNoMin As Integer, ByVal offsetFromBoard As Double, ByRef bSuccess As Boolean, ByVal thickenEachSegment As Boolean, _
                                    ByVal feedbackfunc As ShowFeedback, ByRef traceAdded As Boolean, ByVal onlyTopAndBottom As Boolean, ByRef zHeight As Double, ByRef swModeler As SolidWorks.Interop.sldworks.Modeler, ByRef swMathUtility As SolidWorks.Interop.sldworks.MathUtility)
        ' bodylineseg holds one segment's sheet, bMultipleEnds the union of an extrusion's sheets,
        ' and newBoday a thickened solid.
        Dim bodylineseg, bMultipleEnds, newBoday As Body2
        Dim extrusions() As cwUDTDEF.clsExtrusion
        Dim iRet As Integer = 0
        Dim ZMin As Double = 0
        Dim bodies() As Body2 = Nothing
        Dim bodyCount As Integer = 0
        Dim freebodies() As Body2 = Nothing
        Dim joinedBodies As Object

        bSuccess = True
        traceAdded = False
        ' In decal mode no copper is built from segments. The return value of AddViasToBody is not
        ' used here, and baseBody is returned as it stands after the call.
        If useTracesDecal Then
            AddViasToBody(baseBody, trace, layerNoMax, layerNoMin, offsetFromBoard, feedbackfunc, onlyTopAndBottom, swModeler, swMathUtility)
            Return baseBody
        End If

        If trace.Shape.OnTop = True Then
            extrusions = GetExtrusionsByLayerNo(trace.Shape.Extrusions, layerNoMax + 1, True, False) 'layerNoMax + 1 geeft de layer bovenover
        Else
            extrusions = GetExtrusionsByLayerNo(trace.Shape.Extrusions, layerNoMin - 1, True, False) 'layerNoMin - 1 geeft de layer eronder
        End If

        If Not extrusions Is Nothing Then
            For Each extrusion As clsExtrusion In extrusions
                bodyCount = 0
                bodies = Nothing
                bMultipleEnds = Nothing
                ' Top-side traces start offsetFromBoard above zMin, and the height always loses
                ' the offset. Example: zMin 0, zMax 10 and offset 1 give ZMin 1 on top (0
                ' underneath) and zHeight 9.
                ZMin = extrusion.zMin
                If trace.Shape.OnTop = True Then
                    ZMin += offsetFromBoard
                End If
                zHeight = extrusion.zMax - extrusion.zMin - offsetFromBoard
                ' Zero-width extrusions add nothing and leave bSuccess unchanged.
                If extrusion.LineWidth = 0 Then
                    'Do Nothing
                Else
                    If Not extrusion.LineSegments Is Nothing Then
                        ' Cleaning replaces the array, so counter below indexes the cleaned
                        ' segments, and nLineSegments and LineWidths are cut down to match. Cleaning
                        ' never returns Nothing, so reading Length here is fine.
                        Dim originalSegments() As clsLineSegment = extrusion.LineSegments
                        extrusion.LineSegments = CleanLineSegments2(extrusion.LineSegments) 'dit binnen te zetten voorkomt dat de boolean optelling buiten de verwachte tekst valt, en er is onafhankelijk te bepalen of er een hoogtetekst wordt gezet
                        extrusion.nLineSegments = extrusion.LineSegments.Length
                        ' Each kept segment is found by reference in the original array, so it
                        ' takes the width from its original position. Widths of segments merged
                        ' away are dropped.
                        If extrusion.variableLineWidth AndAlso Not extrusion.LineWidths Is Nothing Then extrusion.LineWidths = Array.ConvertAll(extrusion.LineSegments, Function(ls) extrusion.LineWidths(Array.IndexOf(originalSegments, ls)))
                        ' counter indexes LineWidths and advances for every segment, including
                        ' segments that yield no sheet, so widths stay aligned with segments.
                        Dim counter As Integer = 0
                        For Each lineseg As clsLineSegment In extrusion.LineSegments
                            bodylineseg = GetSurfaceSegment(lineseg, clsOptions.Instance.Orientation, ZMin, zHeight, swModeler, swMathUtility)
                            If Not bodylineseg Is Nothing Then
                                ReDim Preserve bodies(bodyCount)
                                ' A copy of every sheet is collected in bodies for the
                                ' ThickenTrace fallback further down, apart from the sheet that
                                ' goes into the accumulator.
                                bodies(bodyCount) = CType(bodylineseg, Body2).Copy
                                bodyCount += 1

                                ' bMultipleEnds is declared once for the whole call and is
                                ' cleared at the start of each extrusion. When segments are not thickened one
                                ' by one, the first sheet becomes the accumulator and every later
                                ' sheet is unioned into it.
                                If bMultipleEnds Is Nothing Then
                                    ' With thickenEachSegment set, bMultipleEnds is never
                                    ' assigned, so every segment takes this branch.
                                    If thickenEachSegment = True Then
                                        'add trace by trace(Allegro Electrical Board)
                                        If Not extrusion.variableLineWidth Then
                                            ' Both sides get LineWidth/2000, so the total
                                            ' thickness is LineWidth/1000. Example: LineWidth 0.25
                                            ' gives 0.000125 per side and 0.00025 in all.
                                            newBoday = swModeler.ThickenSheet(bodylineseg, extrusion.LineWidth / 2000, swThickenDirection_e.swThickenBothSides)
                                        Else
                                            newBoday = swModeler.ThickenSheet(bodylineseg, extrusion.LineWidths(counter) / 2000, swThickenDirection_e.swThickenBothSides)
                                        End If
                                        If Not newBoday Is Nothing Then
                                            ' Vias are added to each thickened segment before it
                                            ' is joined to the base.
                                            newBoday = AddViasToBody(newBoday, trace, layerNoMax, layerNoMin, offsetFromBoard, feedbackfunc, onlyTopAndBottom, swModeler, swMathUtility)
                                            ' A failed union stops the whole trace and returns
                                            ' Nothing. Segments and extrusions not yet handled are
                                            ' left out. A union that works becomes the base.
                                            joinedBodies = CType(baseBody, Body).Operations2(swBodyOperationType_e.swBodyOperationUnion, newBoday, iRet)
                                            If joinedBodies Is Nothing Then
                                                bSuccess = False
                                                Return Nothing
                                            Else
                                                baseBody = joinedBodies(0)
                                                traceAdded = True
                                            End If
                                        Else
                                            ' A failed thickening skips this segment; the loop
                                            ' goes on with the next one.
                                            bSuccess = False
                                        End If
                                    Else
                                        bMultipleEnds = bodylineseg
                                    End If
                                Else
                                    ' A failed union on the accumulator is recorded, but the
                                    ' loop goes on.
                                    Try
                                        'add trace by segment(Allegro net and all others)
                                        Dim unionBodies As Object = CType(bMultipleEnds, Body2).Operations2(swBodyOperationType_e.swBodyOperationUnion, bodylineseg, iRet)
                                        If unionBodies Is Nothing Then bSuccess = False Else bMultipleEnds = CType(unionBodies(0), Body2)
                                    Catch ex As Exception
                                        bSuccess = False
                                    End Try
                                End If
                            Else
                                ' No sheet was made. A segment whose length rounds to 0 at four
                                ' decimals is ignored, and any longer one marks the trace as
                                ' failed.
                                Try
                                    ''lets make sure we haven't just encountered a DB units problem
                                    If Round(lineseg.Length, 4) = 0 Then
                                        'just empty
                                    Else
                                        'sw may have called it quits at a small segment
                                        bSuccess = False
                                    End If
                                Catch ex As Exception
                                    ' The message box blocks until the user closes it, then the
                                    ' loop continues.
                                    MsgBox(ex.ToString)
                                End Try
                            End If
                            counter += 1
                        Next 'lineseg
                    End If
                    If Not bMultipleEnds Is Nothing Then
                        ' The combined sheet is thickened once with the single LineWidth. Vias are
                        ' then added and the result is unioned into the base, and a failed union
                        ' returns Nothing as in the per-segment path.
                        newBoday = swModeler.ThickenSheet(bMultipleEnds, extrusion.LineWidth / 2000, swThickenDirection_e.swThickenBothSides)
                        If Not newBoday Is Nothing Then
                            newBoday = AddViasToBody(newBoday, trace, layerNoMax, layerNoMin, offsetFromBoard, feedbackfunc, onlyTopAndBottom, swModeler, swMathUtility)
                            joinedBodies = CType(baseBody, Body).Operations2(swBodyOperationType_e.swBodyOperationUnion, newBoday, iRet)
                            If joinedBodies Is Nothing Then
                                bSuccess = False
                                Return Nothing
                            Else
                                baseBody = joinedBodies(0)
                                traceAdded = True
                            End If
                        Else
                            ' If thickening the combined sheet fails, the stored per-segment
                            ' copies are thickened by ThickenTrace instead. Union failures in this
                            ' path only clear bSuccess, and traceAdded is not set here.
                            freebodies = ThickenTrace(bodies, extrusion.LineWidth / 2000, swModeler)
                            ' When ThickenTrace gives nothing, the trace is rebuilt by a recursive
                            ' call with thickenEachSegment True. That call selects and processes
                            ' all of the trace's extrusions again and updates baseBody, bSuccess,
                            ' traceAdded and zHeight through its reference parameters. Its return
                            ' value is dropped.
                            If Not freebodies Is Nothing Then
                                For Each fbody As Body2 In freebodies
                                    fbody = AddViasToBody(fbody, trace, layerNoMax, layerNoMin, offsetFromBoard, feedbackfunc, onlyTopAndBottom, swModeler, swMathUtility)
                                    joinedBodies = CType(baseBody, Body).Operations2(swBodyOperationType_e.swBodyOperationUnion, fbody, iRet)
                                    If joinedBodies Is Nothing Then
                                        bSuccess = False
                                    Else
                                        baseBody = joinedBodies(0)
                                    End If
                                Next
                            Else
                                'We going to out botttom up, for next tries
                                AddTraceToBody(baseBody, trace, layerNoMax, layerNoMin, offsetFromBoard, bSuccess, True, feedbackfunc, traceAdded, onlyTopAndBottom, zHeight, swModeler, swMathUtility)
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' Also reached with baseBody unchanged when no extrusions were found for the layer.
        Return baseBody
    End Function


    ''' <summary>
    ''' Adds each trace that is not filtered out to baseBody and returns the result. iRet ends as
    ''' the last build stage read, or keeps the caller's value when no trace reached the check. The
    ''' Select after the loop reports according to that value.
    ''' </summary>
    Private Function AddTracesToBody(ByVal objRevisions As cwUDTDEF.clsECADRevisions, ByVal baseBody As SolidWorks.Interop.sldworks.Body, _
                                     ByVal traces() As cwUDTDEF.clsTrace, ByVal layerNoMax As Integer, _
                                     ByVal layerNoMin As Integer, _
                                     ByVal offsetFromBoard As Double, _
                                     ByRef iRet As Integer, _
                                     ByVal feedbackfunc As ShowFeedback, _
                                     ByVal progbarfunc As ProgressBarValue, _
                                     ByVal onlyTopAndBottom As Boolean, _
                                     ByRef zHeight As Double, _
                                     ByVal copperLayerNo As Integer, ByRef swModeler As SolidWorks.Interop.sldworks.Modeler, ByRef swMathUtility As SolidWorks.Interop.sldworks.MathUtility) As SolidWorks.Interop.sldworks.Body2
        Dim bSuccess, traceAdded As Boolean
        Dim i, count As Integer
        Dim notaddedTracesNos As Integer = 0
        Dim excludedLayers() As String = Nothing
        ' Copy taken before any trace is added; it is restored if the traces have to be run a
        ' second time.
        Dim tempbaseBody As Body2 = baseBody.Copy
        Dim resetBaseBody As Boolean = False

        While True
            If Not traces Is Nothing Then
                i = 0
                count = traces.Length

                If useTracesDecal Then
                    feedbackfunc.Invoke(cwLanguage.clsLanguage.langStr(2121, CStr(copperLayerNo)), ShowFormAction.DoNothing)
                Else
                    feedbackfunc.Invoke(cwLanguage.clsLanguage.langStr(10, CStr(traces.Length)), ShowFormAction.DoNothing)
                End If

                For Each trace As clsTrace In traces
                    ' excludedLayers holds trace positions as strings, which are matched against
                    ' the running index i.
                    If Not excludedLayers Is Nothing AndAlso Array.IndexOf(excludedLayers, i.ToString) <> -1 Then
                        i += 1
                        Continue For
                    End If
                    ' Filtered traces are skipped without advancing i, so i counts only the traces
                    ' that were handled. The progress bar can then stop short of count.
                    If trace.IsFilteredOut = True Then Continue For
                    ' Checked before each trace, so a cancel takes effect between traces and never
                    ' during one.
                    iRet = GetBuildStage(objRevisions)
                    If iRet = 1 Then  ' clsECADRevisions.eBuildStage.NOTCANCELED
                        ' Traces with variable widths are thickened per segment, because the
                        ' combined sheet is thickened with the single LineWidth only. The trace is
                        ' joined into baseBody, which is passed by reference; the returned body is
                        ' not used here.
                        AddTraceToBody(baseBody, trace, layerNoMax, layerNoMin, offsetFromBoard, bSuccess, trace.Shape.Extrusions(0).variableLineWidth, feedbackfunc, traceAdded, onlyTopAndBottom, zHeight, swModeler, swMathUtility)
                        ' The counter goes up when the trace was joined; it feeds the summary
                        ' message.
                        If traceAdded = True Then
                            notaddedTracesNos += 1
                        End If
                        ' The failure message names the trace by its position i and its name.
                        If Not bSuccess Then feedbackfunc.Invoke(cwLanguage.clsLanguage.langStr(1544, i.ToString, trace.Name), ShowFormAction.DoNothing)
                        i += 1
                        progbarfunc.Invoke(i, count)
                    Else
                        Exit For  ' 2: clsECADRevisions.eBuildStage.CANCELING 
                    End If
                Next
            End If
            ' A pass ends the loop when excludedLayers is Nothing or the base was already reset
            ' once. Otherwise the working body is released, the copy from before any trace
            ' replaces it, and the traces run once more.
            If excludedLayers Is Nothing Or resetBaseBody = True Then
                Exit While
            Else
                ' The COM reference is released before the variable is pointed at the copy.
                Marshal.ReleaseComObject(baseBody)
                baseBody = tempbaseBody
                resetBaseBody = True
                i = 0
            End If
        End While

        ' 1 logs the summary. 2 reports the cancel and sets BuildStage back to 1, so a later build
        ' is not read as canceled. 3 shows a separate message, and any other value shows nothing.
        Select Case iRet
            Case 1
                If useTracesDecal Then
                    feedbackfunc.Invoke(cwLanguage.clsLanguage.langStr(2122, copperLayerNo.ToString), ShowFormAction.ShowLogEntry)
                Else
                    feedbackfunc.Invoke(cwLanguage.clsLanguage.langStr(11, notaddedTracesNos.ToString), ShowFormAction.ShowLogEntry)
                End If
            Case 2  'CANCELLED
                feedbackfunc.Invoke(cwLanguage.clsLanguage.langStr(13), ShowFormAction.DoNothing)
                objRevisions.BuildStage = 1
            Case 3
                feedbackfunc.Invoke(cwLanguage.clsLanguage.langStr(38), ShowFormAction.DoNothing)
        End Select
        Return baseBody
    End Function

    ''' <summary>
    ''' De Extrusions array wordt gesorteerd en voorbereid voor de bouw van de board objecten
    ''' </summary>
    Private Function OrderExtrusions(ByVal extrusions() As cwUDTDEF.clsExtrusion) As cwUDTDEF.clsExtrusion()
        ' Base definitions come first and keep their input order, then every other extrusion in
        ' its input order. Nothing or empty input returns Nothing.
        Dim i As Integer = 0
        Dim newExts() As clsExtrusion = Nothing
        If Not extrusions Is Nothing Then
            'first put the basedefinitions in the new array
            For Each extrusion As clsExtrusion In extrusions
                If extrusion.ExtrudeType = enmExtrudeType.BaseDefinition Then
                    ReDim Preserve newExts(i)
                    newExts(i) = extrusion
                    i += 1
                End If
            Next
            For Each extrusion As clsExtrusion In extrusions
                If Not extrusion.ExtrudeType = enmExtrudeType.BaseDefinition Then
                    ReDim Preserve newExts(i)
                    newExts(i) = extrusion
                    i += 1
                End If
            Next
        End If
        Return newExts
    End Function

    ''' <summary>
    ''' Combines the extrusions into one tool body, then merges it with baseBody, which is updated
    ''' by reference to the first result body. It returns the body array of the last boolean, or
    ''' Nothing. disjointBody receives the tool body when its union with the base fails. success is
    ''' False when no tool body is made or an exception occurs.
    ''' </summary>
    Private Function AddExtrusionsToBody(ByRef baseBody As SolidWorks.Interop.sldworks.Body, ByVal extrusions() As cwUDTDEF.clsExtrusion, ByVal xpos As Double, ByVal ypos As Double, ByVal offsetFromBoard As Double, ByVal isBase As Boolean, ByVal onTop As Boolean, ByRef success As Boolean, ByRef ZHeight As Double, _
                                 ByRef ZOffset As Double, ByRef disjointBody As Body2, ByVal cutHoles As Boolean, ByRef swModeler As SolidWorks.Interop.sldworks.Modeler, ByRef swMathUtility As SolidWorks.Interop.sldworks.MathUtility) As Object
        Dim tempBody, profileBody As Body2
        Dim bodies As Object = Nothing
        Dim extrusion2 As cwUDTDEF.clsExtrusion = Nothing
        Dim count As Integer
        Dim iRet As Integer = 0
        success = True

        ' Base definitions come first, so they are unioned into the tool body before later
        ' extrusions are subtracted from it.
        extrusions = OrderExtrusions(extrusions)
        disjointBody = Nothing
        Try
            If Not extrusions Is Nothing Then
                For Each Extrusion As clsExtrusion In extrusions
                    ' Only extrusions of type value 0 are used, unless cutHoles is set, in which
                    ' case every extrusion is used.
                    If Extrusion.ExtrudeType = 0 Or cutHoles Then
                        bodies = Nothing
                        Dim currentExtrusion As clsExtrusion
                        ' The first processed extrusion is used directly. Later ones are used
                        ' through Extrusion.Copy, and the changes below are made on that copy.
                        If Not extrusion2 Is Nothing Then
                            currentExtrusion = Extrusion.Copy
                            ' A drill that follows another extrusion becomes a cut spanning the z
                            ' layers and definitions of the extrusion processed just before it.
                            If currentExtrusion.ExtrudeType = enmExtrudeType.AllegroDrill Then
                                currentExtrusion.ExtrudeType = enmExtrudeType.Cut
                                currentExtrusion.zMaxLayer = extrusion2.zMaxLayer
                                currentExtrusion.zMinLayer = extrusion2.zMinLayer
                                currentExtrusion.zMaxDef = extrusion2.zMaxDef
                                currentExtrusion.zMinDef = extrusion2.zMinDef
                            End If
                        Else
                            currentExtrusion = Extrusion
                        End If
                        count += 1
                        profileBody = GetProfileBody(currentExtrusion, xpos, ypos, offsetFromBoard, isBase, onTop, ZHeight, ZOffset, swModeler, swMathUtility)
                        ' With an accumulator in place, base definitions are unioned and every
                        ' other type is subtracted. An exception in the subtraction is swallowed,
                        ' bodies stays Nothing and tempBody is kept unchanged.
                        If Not tempBody Is Nothing And Not profileBody Is Nothing Then
                            If currentExtrusion.ExtrudeType = enmExtrudeType.BaseDefinition Then
                                bodies = doBooleanOnBodies(swBodyOperationType_e.swBodyOperationUnion, tempBody, profileBody, iRet)
                            Else
                                Try
                                    bodies = doBooleanOnBodies(swBodyOperationType_e.swBodyOperationSubtract, tempBody, profileBody, iRet)
                                Catch ex As Exception

                                End Try
                            End If

                        ElseIf Not profileBody Is Nothing Then
                            ' The first usable profile becomes a one-element result and so starts
                            ' the accumulator.
                            If bodies Is Nothing Then
                                bodies = New Object(0) {} 'contains one item
                                bodies(0) = profileBody
                            End If
                        End If
                        If Not bodies Is Nothing Then
                            tempBody = bodies(0)
                        End If
                        ' If no accumulator exists yet, the profile is taken as it is.
                        If tempBody Is Nothing Then
                            tempBody = profileBody
                        End If
                        ' Remembered so that a following drill can take its z limits.
                        extrusion2 = currentExtrusion
                    End If
                Next
            End If
            If Not tempBody Is Nothing Then
                If Not baseBody Is Nothing Then
                    ' A single extrusion with a type other than 0 is subtracted from the base, and
                    ' anything else is unioned with it.
                    If extrusions.Length = 1 And Not extrusions(0).ExtrudeType = 0 Then
                        bodies = doBooleanOnBodies(swBodyOperationType_e.swBodyOperationSubtract, baseBody, tempBody, iRet)
                    Else
                        bodies = doBooleanOnBodies(swBodyOperationType_e.swBodyOperationUnion, baseBody, tempBody, iRet)
                        If bodies Is Nothing Then
                            ' A failed union leaves baseBody unchanged and hands the tool body
                            ' back to the caller as disjointBody.
                            disjointBody = tempBody
                        End If
                    End If
                Else
                    ' With no base yet, the tool body becomes the base; bodies still holds the
                    ' last loop result.
                    baseBody = tempBody
                End If

            Else
                success = False
            End If
        Catch
            success = False
        End Try
        ' After a successful boolean the base becomes its first result body.
        If Not bodies Is Nothing Then
            baseBody = bodies(0)
        End If
        Return bodies
    End Function


    ''' <summary>
    ''' When both bodies have at least one face, MatchedBoolean is called with the first face of
    ''' each as the matched pair. Otherwise a plain Operations2 boolean is run. The result array or
    ''' Nothing is returned, with the error code in iErr.
    ''' </summary>
    Private Function doBooleanOnBodies(ByRef operationType As SolidWorks.Interop.swconst.swBodyOperationType_e, ByRef baseBody As Body, ByRef toolBody As Body, ByRef iErr As Integer)
        Dim bodies As Object
        Dim face1, face2 As Object
        face1 = baseBody.GetFirstFace
        face2 = toolBody.GetFirstFace
        If Not face1 Is Nothing And Not face2 Is Nothing Then
            bodies = baseBody.MatchedBoolean(operationType, toolBody, 0, face1, face2, iErr)
        Else
            bodies = baseBody.Operations2(operationType, toolBody, iErr)
        End If
        Return bodies
    End Function

    ''' <summary>
    ''' Processing pending window messages lets a cancel action change BuildStage before it is read.
    ''' Callers treat 1 as continue and 2 as canceling.
    ''' </summary>
    Private Function GetBuildStage(ByVal objRevisions As cwUDTDEF.clsECADRevisions) As Integer
        'Calling DoEvents from a loop meant for something else can close your form. 
        'If the user clicks the "close" widget on your form, then calling DoEvents 
        'can allow the click event to be processed. Your form will then get closed 
        'while your loop is still expecting it to be opened.
        System.Windows.Forms.Application.DoEvents()
        Return objRevisions.BuildStage
    End Function


    ''' <summary>
    ''' GetBodyBox returns xmin, ymin, zmin, xmax, ymax and zmax. Orientation 1 measures z, 2
    ''' measures y and 3 measures x. Nothing, or any other orientation, returns 0. Example: the box
    ''' (0,0,0,0.1,0.05,0.002) with orientation 1 gives 0.002.
    ''' </summary>
    Public Function GetBodyHeight(ByVal body As SolidWorks.Interop.sldworks.Body2, ByVal orientation As Byte) As Double
        Dim bb
        If body Is Nothing Then
            Return 0
        Else
            bb = CType(body, Body2).GetBodyBox
            Select Case orientation
                Case 1
                    Return Abs(bb(5) - bb(2))
                Case 2
                    Return Abs(bb(4) - bb(1))
                Case 3
                    Return Abs(bb(3) - bb(0))
            End Select
        End If
    End Function

    ''' <summary>
    ''' Compares element by element in order, and arrays of different lengths give False. When
    ''' either array is Nothing, nothing is compared and True is returned.
    ''' </summary>
    Private Function CompareExtrusionGeometryArrays(ByVal extArr1() As cwUDTDEF.clsExtrusion, ByVal extArr2() As cwUDTDEF.clsExtrusion) As Boolean
        If Not extArr1 Is Nothing And Not extArr2 Is Nothing Then
            If extArr1 Is Nothing Or extArr2 Is Nothing Then Return False
            If extArr1.Length <> extArr2.Length Then Return False
            For i As Integer = 0 To (extArr1.Length - 1)
                If CompareExtrusionGeometries(extArr1(i), extArr2(i)) = False Then Return False
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Compares extrusion type, segment count and each segment's endpoints and IncludeAngle
    ''' exactly, with no tolerance, position by position. The same segments in another order count
    ''' as different. Widths and z limits are not compared, and a Nothing argument returns True.
    ''' </summary>
    Private Function CompareExtrusionGeometries(ByVal ext1 As cwUDTDEF.clsExtrusion, ByVal ext2 As cwUDTDEF.clsExtrusion) As Boolean
        Dim result As Boolean = True
        If Not ext1 Is Nothing And Not ext2 Is Nothing Then
            If ext1 Is Nothing Or ext2 Is Nothing Then Return False
            If ext1.ExtrudeType <> ext2.ExtrudeType Then Return False
            If ext1.LineSegments Is Nothing And ext2.LineSegments Is Nothing Then
                Return True
            ElseIf ext1.LineSegments Is Nothing Or ext2.LineSegments Is Nothing Then
                Return False
            ElseIf ext1.LineSegments.Length <> ext2.LineSegments.Length Then
                Return False
            End If

            For i As Integer = 0 To ext1.LineSegments.Length - 1
                If ext1.LineSegments(i).x1 <> ext2.LineSegments(i).x1 _
                Or ext1.LineSegments(i).x2 <> ext2.LineSegments(i).x2 _
                Or ext1.LineSegments(i).y1 <> ext2.LineSegments(i).y1 _
                Or ext1.LineSegments(i).y2 <> ext2.LineSegments(i).y2 _
                Or ext1.LineSegments(i).IncludeAngle <> ext2.LineSegments(i).IncludeAngle Then
                    Return False
                End If
            Next

        End If
        Return result

    End Function


End Class
