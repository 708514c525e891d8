' Builds the CAD model of the first board in objRevisions in a fixed order: one offset plane per
' layer, the board outline, copper, non-plated holes, plated holes, optional keepout and outline
' features, then custom properties and assembly alignment. Each stage yields a byte status where 0
' and 1 pick a feedback message, 2 also moves BuildStage to bsModelSketchReady, and 3 ends the
' whole build at once with True. Snapping is on only while the outline is built, and the
' snappingChanged flag with the Finally block restores it on every exit path. After each hole
' stage, sketch IDs that changed on the latest revision are copied by hole ID into every revision.
Option Strict Off
Option Explicit On

Imports cw3DXWebClient
Imports cwDrillExpt.DrillData
Imports cwEDMDUDT.clsEDMD
Imports cwIDFBRD
Imports cwIDFBRD.clsIDFBoard
Imports cwIDFSYM
Imports CWIODEF.enums
Imports cwLanguage.clsLanguage
Imports cwOPTDEF
Imports cwUDTDEF.clsBoard
Imports cwUDTDEF.clsECAD
Imports cwUDTDEF.clsNPDP
Imports swCADFunc

Partial Public Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "Build Boards"


    ''' <summary>
    ''' Returns True when every stage has run and also on each early exit caused by a status of 3.
    ''' It returns False only when objRevisions is Nothing or an exception is thrown. A stage
    ''' reporting status 1 only shows a message and does not change the result. useCustomWorkflow is
    ''' passed only to the board outline call and to no later stage.
    ''' </summary>
    Private Function ModelBoard(Optional ByVal useCustomWorkflow As Boolean = False) As Boolean
        ' True only between enableSnapping and the explicit restore at the end, so the Finally
        ' block restores snapping exactly once whichever way the method leaves.
        Dim snappingChanged As Boolean = False
        Try

            ' Both name maps are emptied before any plane or sketch is created, so the planes and
            ' sketches made by this build are named against empty maps.
            objCADInterface.ResetSketchNameMap()
            objCADInterface.ResetPlaneNameMap()

            Dim n As Integer
            ' CopperFirst is True for every copper option except eCM_HoleFeature. With it set, the
            ' ModelTracesPads branch is taken whenever the board has any traces, pads, vias or
            ' filled areas.
            Dim CopperFirst As Boolean

            'Get the options for whether to model according to features
            If clsOptions.Instance.ModelCopperFeaturesAs = eCopperModelling.eCM_HoleFeature Then
                CopperFirst = False
            Else
                CopperFirst = True
            End If

            ' This exit comes before snapping is touched, so snappingChanged is still False and
            ' the Finally block does nothing. The name maps have already been cleared by this
            ' point.
            If objRevisions Is Nothing Then ModelBoard = False : Exit Function

            ' The option's orientation is stored on the board first so the board object and the
            ' local copy below agree. The local copy is what every later modelling call and
            ' SetCurrentAssyAlignment receive.
            objRevisions.objECAD.Boards(0).Orientation = clsOptions.Instance.Orientation

            ' One status byte shared by all stages. It holds either a value returned by a
            ' modelling call or a copy of BuildStage, and both are read against the same cases 0
            ' to 3.
            Dim bstatus As Byte
            Dim layer As Integer
            Dim orientation As Byte = objRevisions.objECAD.Boards(0).Orientation

            ' Creates one plane per layer at that layer's LayerZmax height, in layer index order.
            For layer = 0 To objRevisions.objECAD.nLayers - 1
                ' With the top/bottom-only option set, only index 0 and the last two indexes are
                ' kept. For example, with nLayers = 6 the layers 1, 2 and 3 are skipped, and
                ' planes are made for 0, 4 and 5. The And inside the parentheses is not
                ' short-circuiting, but both sides are plain comparisons.
                If clsOptions.Instance.PADSOnlyTopAndBottomLayers AndAlso (layer > 0 And layer < objRevisions.objECAD.nLayers - 2) Then Continue For
                Dim featureName As String
                ' The plane name's prefix comes from the layer type. Silkscreen layers use the
                ' eLayer25 feature name, solder mask layers use the eLayer24 name, and every other
                ' type uses the eNotDefined name.
                Select Case objRevisions.objECAD.Layers(layer).type
                    Case cwUDTDEF.clsLayer.layerType.eTypeSilkScreenLayer
                        featureName = clsOptions.Instance.GetCADFeatureName(cwUDTDEF.clsBaseComponent.ComponentType.eLayer25)
                    Case cwUDTDEF.clsLayer.layerType.eTypeSolderMaskLayer
                        featureName = clsOptions.Instance.GetCADFeatureName(cwUDTDEF.clsBaseComponent.ComponentType.eLayer24)
                    Case Else
                        featureName = clsOptions.Instance.GetCADFeatureName(cwUDTDEF.clsBaseComponent.ComponentType.eNotDefined)
                End Select
                ' The plane is named as the prefix, one space, then the layer's own name.
                objCADInterface.CreateZOffsetPlane(objRevisions.objECAD.LayerZmax(layer), $"{featureName} {objRevisions.objECAD.Layers(layer).name}")
            Next
            objCADInterface.enableSnapping()
            ' The flag is set on the line right after enabling, so an exception anywhere later
            ' still reaches the restore in Finally.
            snappingChanged = True
            Dim red As Byte
            Dim green As Byte
            Dim blue As Byte
            Dim transparency As Byte
            ' red, green, blue and transparency are filled through ByRef arguments. The same four
            ' variables are overwritten before each later stage, so each stage must fetch its own
            ' colour before modelling.
            clsOptions.Instance.GetGeometryColour(False, cwUDTDEF.clsBaseComponent.ComponentType.eBoardOutline, red, green, blue, transparency)
            Dim ParentComponent As String = ""
            Dim ChildFeature As String = ""
            ' Models the board outline with the outline colour and feature name. The two empty
            ' strings are passed as variables rather than literals.
            objCADInterface.ModelGeometry(objRevisions.objECAD.Boards(0), 2, orientation,
                                          clsOptions.Instance.GetCADFeatureName(cwUDTDEF.clsBaseComponent.ComponentType.eBoardOutline), red, green, blue, transparency, False, ParentComponent, ChildFeature, useCustomWorkflow)
            ' The active model is updated before the build stage is read. This lets a caller that
            ' only needs the outline stop here with a current model.
            objCADInterface.UpdateActiveCADModel()


            ' Pending window messages are processed before BuildStage is read on the next line.
            ' Any handler that runs during this call is therefore reflected in the value read.
            Application.DoEvents()
            ' From here on, bstatus values of 3 end the method with True after message 39. This
            ' stage check is only done here and inside the keepout loops; elsewhere the status
            ' comes from the modelling calls themselves.
            bstatus = objRevisions.BuildStage
            'Return if active model is needed 
            If bstatus = 3 Then
                ShowFeedback(langStr(39, False), 0)
                Return True
            End If
            ' Snapping is enabled only while the board outline is built. restoreSnapping runs at
            ' the end of the build, or from the Finally block on early returns and exceptions.
            objCADInterface.disableSnapping()

            'If set to build copper pours as keepouts, then they are modelled with traces/pads, otherwise the filledareas are modelled separately with its 
            'boundary layer.
            If CopperFirst And (objRevisions.objECAD.Boards(0).nTraces <> 0 Or
                                objRevisions.objECAD.Boards(0).nPads <> 0 Or
                                objRevisions.objECAD.Boards(0).nVias <> 0 Or
                                objRevisions.objECAD.Boards(0).nFilledAreas <> 0) Then

                ' This branch runs when CopperFirst is set and at least one of the four copper
                ' counts is non-zero. All four counts are read, because Or and And do not
                ' short-circuit. It is the trace colour that is handed to ModelTracesPads.
                clsOptions.Instance.GetGeometryColour(False, cwUDTDEF.clsBaseComponent.ComponentType.eTrace, red, green, blue, transparency)
                ' ModelTracesPads receives the whole revision set plus the feedback and progress
                ' callbacks, and the top/bottom-only option. Only its status 3 is acted on here;
                ' any other value is overwritten by the via step or ignored.
                bstatus = objCADInterface.ModelTracesPads(objRevisions, red, green, blue, transparency, True, AddressOf ShowFeedback, AddressOf ProgressBarValue, clsOptions.Instance.PADSOnlyTopAndBottomLayers)
                If bstatus = 3 Then
                    ShowFeedback(langStr(39, False), 0)
                    Return True
                End If

                ' n counts vias that are not filtered. For example, 10 vias with 4 filtered gives
                ' n = 6, and 6 is the number shown in the messages.
                n = objRevisions.objECAD.Boards(0).nVias - objRevisions.objECAD.Boards(0).nFilteredVias
                ' Via holes are modelled in this branch only when the PADSCreateViaHoles option is
                ' on and at least one via is unfiltered.
                If n > 0 And clsOptions.Instance.PADSCreateViaHoles Then
                    ShowFeedback(langStr(1539, n.ToString, False), 0)
                    clsOptions.Instance.GetGeometryColour(False, cwUDTDEF.clsBaseComponent.ComponentType.eViaHole, red, green, blue, transparency)
                    Dim OrgVias() As cwUDTDEF.clsVia

                    ' When GetViaHoles returns Nothing, the GoTo skips the via status messages and
                    ' continues with the hole stages at label L.
                    OrgVias = objRevisions.objECAD.Boards(0).GetViaHoles(True)
                    If OrgVias Is Nothing Then GoTo L
                    ' Via holes go through the same mode value, 1, as the plated and non-plated
                    ' holes below. This call alone passes a third trailing True.
                    bstatus = ModelBaseComponent(OrgVias, 1, orientation,
                                                 clsOptions.Instance.GetCADFeatureName(cwUDTDEF.clsBaseComponent.ComponentType.eViaHole), red, green, blue, transparency, True, False, True)
                    ' Status 0 reports n vias done and 1 reports a failure. Status 2 keeps
                    ' building after moving BuildStage, and 3 ends the build.
                    Select Case bstatus
                        Case 0
                            ShowFeedback(langStr(1540, n.ToString, False), 36)
                        Case 1
                            ShowFeedback(langStr(1541, False), 7)
                        Case 2
                            ShowFeedback(langStr(1542, False), 0)
                            ' BuildStage is changed, but modelling continues with the hole stages.
                            objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.bsModelSketchReady
                        Case 3
                            ShowFeedback(langStr(39, False), 0)
                            Return True
                    End Select
                End If
            Else
                'build filled areas
                If clsOptions.Instance.ModelCopperFeaturesAs = eCopperModelling.eCM_FilledArea Then
                    'Check filledareas
                    n = objRevisions.objECAD.Boards(0).nFilledAreas - objRevisions.objECAD.Boards(0).nFilteredFilledAreas
                    ' Each copper type in this branch is modelled separately, in the order filled
                    ' areas, vias, pads, then traces. Each type has its own unfiltered count and
                    ' its own status switch, and a type with no unfiltered items is skipped
                    ' entirely.
                    If n > 0 Then
                        ShowFeedback(langStr(35, n.ToString, False), 0)
                        clsOptions.Instance.GetGeometryColour(False, cwUDTDEF.clsBaseComponent.ComponentType.eFilledArea, red, green, blue, transparency)
                        ' Filled areas use mode 0 with the board's full FilledAreas array. Which
                        ' items are left out as filtered is decided inside ModelBaseComponent.
                        bstatus = ModelBaseComponent(
                            objRevisions.objECAD.Boards(0).FilledAreas, 0, orientation,
                            clsOptions.Instance.GetCADFeatureName(cwUDTDEF.clsBaseComponent.ComponentType.eFilledArea),
                            red, green, blue, transparency, True, False)
                        Select Case bstatus
                            Case 0
                                ShowFeedback(langStr(36, n.ToString, False), 21)
                            Case 1
                                ShowFeedback(langStr(37, False), 7)
                            Case 2
                                ShowFeedback(langStr(38, False), 0)
                                objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.bsModelSketchReady
                            Case 3
                                ShowFeedback(langStr(39, False), 0)
                                Return True
                        End Select
                    End If
                    'Check vias
                    n = objRevisions.objECAD.Boards(0).nVias - objRevisions.objECAD.Boards(0).nFilteredVias
                    If n > 0 Then
                        ShowFeedback(langStr(1539, n.ToString, False), 0)
                        clsOptions.Instance.GetGeometryColour(False, cwUDTDEF.clsBaseComponent.ComponentType.eViaHole, red, green, blue, transparency)
                        ' Here vias are modelled from the full Vias array with mode 0. The
                        ' copper-first branch instead uses GetViaHoles(True) with mode 1.
                        bstatus = ModelBaseComponent(
                            objRevisions.objECAD.Boards(0).Vias, 0, orientation,
                            clsOptions.Instance.GetCADFeatureName(cwUDTDEF.clsBaseComponent.ComponentType.eViaHole),
                            red, green, blue, transparency, True, False)
                        Select Case bstatus
                            Case 0
                                ShowFeedback(langStr(1540, n.ToString, False), 36)
                            Case 1
                                ShowFeedback(langStr(1541, False), 7)
                            Case 2
                                ShowFeedback(langStr(1542, False), 0)
                                objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.bsModelSketchReady
                            Case 3
                                ShowFeedback(langStr(39, False), 0)
                                Return True
                        End Select
                    End If
                    'Check pads
                    n = objRevisions.objECAD.Boards(0).nPads - objRevisions.objECAD.Boards(0).nFilteredPads
                    If n > 0 Then
                        ShowFeedback(langStr(4, n.ToString, False), 0)
                        clsOptions.Instance.GetGeometryColour(False, cwUDTDEF.clsBaseComponent.ComponentType.ePad, red, green, blue, transparency)
                        ' Pads use mode 0 like filled areas and vias. Their success message has
                        ' its own feedback code.
                        bstatus = ModelBaseComponent(
                            objRevisions.objECAD.Boards(0).Pads, 0, orientation,
                            clsOptions.Instance.GetCADFeatureName(cwUDTDEF.clsBaseComponent.ComponentType.ePad),
                            red, green, blue, transparency, True, False)
                        Select Case bstatus
                            Case 0
                                ShowFeedback(langStr(49, n.ToString, False), 20)
                            Case 1
                                ShowFeedback(langStr(5, False), 7)
                            Case 2
                                ShowFeedback(langStr(53, False), 0)
                                objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.bsModelSketchReady
                            Case 3
                                ShowFeedback(langStr(39, False), 0)
                                Return True
                        End Select
                    End If
                    'Check traces
                    n = objRevisions.objECAD.Boards(0).nTraces - objRevisions.objECAD.Boards(0).nFilteredTraces
                    If n > 0 Then
                        ShowFeedback(langStr(10, n, False), 0)
                        clsOptions.Instance.GetGeometryColour(False, cwUDTDEF.clsBaseComponent.ComponentType.eTrace, red, green, blue, transparency)
                        ' Traces are the only copper type here modelled with mode 2, the same mode
                        ' value used for the board outline.
                        bstatus = ModelBaseComponent(
                            objRevisions.objECAD.Boards(0).Traces, 2, orientation,
                            clsOptions.Instance.GetCADFeatureName(cwUDTDEF.clsBaseComponent.ComponentType.eTrace),
                            red, green, blue, transparency, True, False)
                        ' Unlike the other copper types, the trace messages for success and
                        ' failure both receive the count n.
                        Select Case bstatus
                            Case 0
                                ShowFeedback(langStr(11, n, False), 22)
                            Case 1
                                ShowFeedback(langStr(12, n, False), 7)
                            Case 2
                                ShowFeedback(langStr(13, False), 0)
                                clsOptions.Instance.GetGeometryColour(False, cwUDTDEF.clsBaseComponent.ComponentType.eTrace, red, green, blue, transparency)
                                objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.bsModelSketchReady
                            Case 3
                                ShowFeedback(langStr(39, False), 0)
                                Return True
                        End Select
                    End If
                End If
            End If
' Reached either by falling through from the copper stages or by the GoTo taken when GetViaHoles
' returns Nothing. Both hole stages therefore always run.
L:
            ' The holes list is filled before the count check, so it runs even when every
            ' non-plated hole is filtered. True marks the non-plated list; the plated call below
            ' passes False.
            FillHolesListAfterBuildModel(objRevisions.objECAD.Boards(0).NonPlatedHoles, True)
            'Check Nonplated holes
            n = objRevisions.objECAD.Boards(0).nNonPlatedHoles - objRevisions.objECAD.Boards(0).nFilteredNonPlatedHoles
            If n > 0 Then
                Dim holeName As String

                ShowFeedback(langStr(46, n.ToString, False), 0)
                clsOptions.Instance.GetGeometryColour(False, cwUDTDEF.clsBaseComponent.ComponentType.eNonPlatedHole, red, green, blue, transparency)
                ' The feature name is kept in holeName because it is also written to every hole's
                ' ParentFeature after modelling.
                holeName = clsOptions.Instance.GetCADFeatureName(cwUDTDEF.clsBaseComponent.ComponentType.eNonPlatedHole)
                ' Snapshots each hole's ID and SWSketchId on the latest revision, by position,
                ' before modelling. The comparison after modelling matches holes by that same
                ' position.
                Dim OrgNPHolesProp As New List(Of KeyValuePair(Of String, String))
                For i = 0 To objRevisions.latest.objECAD.Boards(0).nNonPlatedHoles - 1
                    OrgNPHolesProp.Add(New KeyValuePair(Of String, String)(objRevisions.latest.objECAD.Boards(0).NonPlatedHoles(i).ID, objRevisions.latest.objECAD.Boards(0).NonPlatedHoles(i).SWSketchId))
                Next
                ' A hole the revision marks deleted only carries the deletion, so it is not cut.
                bstatus = ModelBaseComponent(objRevisions.objECAD.Boards(0).NonPlatedHoles.Where(Function(h) h.Instances(0).Changed <> cwUDTDEF.clsInstance.InstanceChanged.Deleted).ToArray(), 1, orientation,
                                             holeName, red, green, blue, transparency, True, False)

                ' ParentFeature is set on every non-plated hole of the board, including filtered
                ' holes and holes left out as deleted.
                For i = 0 To objRevisions.objECAD.Boards(0).nNonPlatedHoles - 1
                    objRevisions.objECAD.Boards(0).NonPlatedHoles(i).ParentFeature = holeName
                Next
                ' Collects an ID and new sketch ID pair for each latest-revision hole whose
                ' SWSketchId differs from the snapshot. This indexes the snapshot by i, so the
                ' latest hole count and order must be the same as before modelling.
                Dim mNPHolesProp As New List(Of KeyValuePair(Of String, String))
                For i = 0 To objRevisions.latest.objECAD.Boards(0).nNonPlatedHoles - 1
                    If objRevisions.latest.objECAD.Boards(0).NonPlatedHoles(i).SWSketchId <> OrgNPHolesProp(i).Value Then
                        Dim newName = objRevisions.latest.objECAD.Boards(0).NonPlatedHoles(i).SWSketchId
                        Dim ECADNameNew = OrgNPHolesProp(i).Key
                        mNPHolesProp.Add(New KeyValuePair(Of String, String)(ECADNameNew, newName))
                    End If
                Next
                ' Copies each changed sketch ID into every revision's hole with the same ID. For
                ' example, if hole H1 went from sketch S1 to S5 on the latest revision, every
                ' revision's H1 gets S5. Holes whose IDs are not in the list keep their sketch
                ' IDs.
                For RevNum As Integer = 0 To objRevisions.nRevisions - 1
                    For HoleNum = 0 To objRevisions.Revisions(RevNum).objECAD.Boards(0).nNonPlatedHoles - 1
                        For maps = 0 To mNPHolesProp.Count - 1
                            ' Exit For stops at the first matching pair, so if an ID appears twice
                            ' in the list, the earlier pair wins.
                            If mNPHolesProp(maps).Key = objRevisions.Revisions(RevNum).objECAD.Boards(0).NonPlatedHoles(HoleNum).ID Then
                                objRevisions.Revisions(RevNum).objECAD.Boards(0).NonPlatedHoles(HoleNum).SWSketchId = mNPHolesProp(maps).Value
                                Exit For
                            End If
                        Next
                    Next
                Next

                ' The status is reported only after the sketch IDs have been propagated. Even a
                ' status of 3 returns with the revisions already updated.
                Select Case bstatus
                    Case 0
                        ShowFeedback(langStr(47, n.ToString, False), 6)
                    Case 1
                        ShowFeedback(langStr(48, False), 7)
                    Case 2
                        ShowFeedback(langStr(7, False), 0)
                        objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.bsModelSketchReady
                    Case 3
                        ShowFeedback(langStr(39, False), 0)
                        Return True
                End Select
            End If

            ' Fills the plated holes list with False, again before the count check, so it runs
            ' even with no unfiltered plated holes.
            FillHolesListAfterBuildModel(objRevisions.objECAD.Boards(0).PlatedHoles, False)
            'Check plated holes
            n = objRevisions.objECAD.Boards(0).nPlatedHoles - objRevisions.objECAD.Boards(0).nFilteredPlatedHoles
            If n > 0 Then
                ShowFeedback(langStr(50, n.ToString, False), 0)
                clsOptions.Instance.GetGeometryColour(False, cwUDTDEF.clsBaseComponent.ComponentType.ePlatedHole, red, green, blue, transparency)
                Dim holeName = clsOptions.Instance.GetCADFeatureName(cwUDTDEF.clsBaseComponent.ComponentType.ePlatedHole)
                ' Same position-based snapshot as for non-plated holes. The latest revision's
                ' plated hole count must be unchanged by modelling for the index lookup below to
                ' line up.
                Dim OrgPHolesProp As New List(Of KeyValuePair(Of String, String))
                For i = 0 To objRevisions.latest.objECAD.Boards(0).nPlatedHoles - 1
                    OrgPHolesProp.Add(New KeyValuePair(Of String, String)(objRevisions.latest.objECAD.Boards(0).PlatedHoles(i).ID, objRevisions.latest.objECAD.Boards(0).PlatedHoles(i).SWSketchId))
                Next
                ' Unlike the non-plated stage, the full PlatedHoles array is passed with no filter
                ' on deleted instances.
                bstatus = ModelBaseComponent(objRevisions.objECAD.Boards(0).PlatedHoles, 1, orientation,
                                             holeName, red, green, blue, transparency, True, False)
                ' Every plated hole of the board, filtered or not, gets the plated hole feature
                ' name as its ParentFeature.
                For i = 0 To objRevisions.objECAD.Boards(0).nPlatedHoles - 1
                    objRevisions.objECAD.Boards(0).PlatedHoles(i).ParentFeature = holeName
                Next
                ' Holds only the plated holes whose sketch ID changed during modelling; unchanged
                ' holes produce no pair.
                Dim mPHolesProp As New List(Of KeyValuePair(Of String, String))
                For i = 0 To objRevisions.latest.objECAD.Boards(0).nPlatedHoles - 1
                    If objRevisions.latest.objECAD.Boards(0).PlatedHoles(i).SWSketchId <> OrgPHolesProp(i).Value Then
                        Dim newName = objRevisions.latest.objECAD.Boards(0).PlatedHoles(i).SWSketchId
                        Dim ECADNameNew = OrgPHolesProp(i).Key
                        mPHolesProp.Add(New KeyValuePair(Of String, String)(ECADNameNew, newName))
                    End If
                Next
                ' Each revision's plated holes are matched by ID against the changed pairs. This
                ' costs revisions × holes × changed pairs comparisons.
                For RevNum As Integer = 0 To objRevisions.nRevisions - 1
                    For HoleNum = 0 To objRevisions.Revisions(RevNum).objECAD.Boards(0).nPlatedHoles - 1
                        For maps = 0 To mPHolesProp.Count - 1
                            If mPHolesProp(maps).Key = objRevisions.Revisions(RevNum).objECAD.Boards(0).PlatedHoles(HoleNum).ID Then
                                objRevisions.Revisions(RevNum).objECAD.Boards(0).PlatedHoles(HoleNum).SWSketchId = mPHolesProp(maps).Value
                                Exit For
                            End If
                        Next
                    Next
                Next
                ' The plated hole messages follow the same status meanings as every other stage.
                Select Case bstatus
                    Case 0
                        ShowFeedback(langStr(51, n.ToString, False), 18)
                    Case 1
                        ShowFeedback(langStr(52, False), 7)
                    Case 2
                        ShowFeedback(langStr(8, False), 0)
                        objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.bsModelSketchReady
                    Case 3
                        ShowFeedback(langStr(39, False), 0)
                        Return True
                End Select
            End If

            'Model keepouts as features
            If clsOptions.Instance.KeepoutsAsFeatures Then

                'Check Route Keepins
                n = objRevisions.objECAD.Boards(0).nRouteKeepIns - objRevisions.objECAD.Boards(0).nFilteredRouteKeepIns
                ' Every keepout kind below follows one pattern. The message count n excludes
                ' filtered items, but the loop walks every index from 0 to the full count minus 1.
                ' For example, 4 route keep-ins with 1 filtered report 3 while the loop visits 4
                ' items.
                If n > 0 Then
                    ShowFeedback(langStr(9, n, False), 0)
                    bstatus = 0
                    For i = 0 To objRevisions.objECAD.Boards(0).nRouteKeepIns - 1
                        ' A False result from ModelKeepoutFeature stops the loop with status 1, so
                        ' the remaining items of this kind are not modelled.
                        If Not ModelKeepoutFeature(objRevisions.objECAD.Boards(0).RouteKeepIns(i), orientation, i) Then
                            bstatus = 1
                            Exit For
                        End If
                        ' After each item the build stage is copied into bstatus. A stage above 1
                        ' stops the loop and is handled by the switch below; otherwise bstatus
                        ' goes back to 0 before the next item.
                        bstatus = objRevisions.BuildStage
                        If bstatus > 1 Then Exit For
                        bstatus = 0
                        ' Progress is reported against the full count, filtered items included.
                        ' For example, with 4 items it runs 1/4, 2/4, 3/4, 4/4.
                        ProgressBarValue(i + 1, objRevisions.objECAD.Boards(0).nRouteKeepIns)
                    Next
                    Select Case bstatus
                        Case 0
                            ShowFeedback(langStr(99, n, False), 19)
                        Case 1
                            ShowFeedback(langStr(100, False), 7)
                        Case 2
                            ShowFeedback(langStr(101, False), 0)
                            ' Setting BuildStage here changes the value that the later keepout
                            ' loops read after each of their items.
                            objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.bsModelSketchReady
                        Case 3
                            ShowFeedback(langStr(39, False), 0)
                            Return True
                    End Select
                End If

                'Check Part Keepins
                n = objRevisions.objECAD.Boards(0).nCompKeepIns - objRevisions.objECAD.Boards(0).nFilteredCompKeepIns
                ' Part keep-ins follow the same item loop as route keep-ins, with their own
                ' message numbers.
                If n > 0 Then
                    ShowFeedback(langStr(102, n, False), 0)
                    bstatus = 0
                    ' Each item's index i is passed to ModelKeepoutFeature along with the
                    ' orientation.
                    For i = 0 To objRevisions.objECAD.Boards(0).nCompKeepIns - 1
                        If Not ModelKeepoutFeature(objRevisions.objECAD.Boards(0).CompKeepIns(i), orientation, i) Then
                            bstatus = 1
                            Exit For
                        End If
                        bstatus = objRevisions.BuildStage
                        If bstatus > 1 Then Exit For
                        bstatus = 0
                        ProgressBarValue(i + 1, objRevisions.objECAD.Boards(0).nCompKeepIns)
                    Next
                    Select Case bstatus
                        Case 0
                            ShowFeedback(langStr(103, n, False), 19)
                        Case 1
                            ShowFeedback(langStr(104, False), 7)
                        Case 2
                            ShowFeedback(langStr(105, False), 0)
                            objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.bsModelSketchReady
                        Case 3
                            ShowFeedback(langStr(39, False), 0)
                            Return True
                    End Select
                End If

                'Check Route Keepouts
                n = objRevisions.objECAD.Boards(0).nRouteKeepOuts - objRevisions.objECAD.Boards(0).nFilteredRouteKeepouts
                ' Route keepouts use the full nRouteKeepOuts count for both the loop and the
                ' progress, and subtract nFilteredRouteKeepouts only for the reported count.
                If n > 0 Then
                    ShowFeedback(langStr(106, n, False), 0)
                    bstatus = 0
                    For i = 0 To objRevisions.objECAD.Boards(0).nRouteKeepOuts - 1
                        If Not ModelKeepoutFeature(objRevisions.objECAD.Boards(0).RouteKeepOuts(i), orientation, i) Then
                            bstatus = 1
                            Exit For
                        End If
                        bstatus = objRevisions.BuildStage
                        If bstatus > 1 Then Exit For
                        bstatus = 0
                        ProgressBarValue(i + 1, objRevisions.objECAD.Boards(0).nRouteKeepOuts)
                    Next
                    Select Case bstatus
                        Case 0
                            ShowFeedback(langStr(107, n, False), 19)
                        Case 1
                            ShowFeedback(langStr(108, False), 7)
                        Case 2
                            ShowFeedback(langStr(109, False), 0)
                            objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.bsModelSketchReady
                        Case 3
                            ShowFeedback(langStr(39, False), 0)
                            Return True
                    End Select
                End If

                'Check Component Keepouts
                n = objRevisions.objECAD.Boards(0).nCompKeepOuts - objRevisions.objECAD.Boards(0).nFilteredCompKeepouts
                ' Component keepouts stop on the first failed item or on a build stage above 1,
                ' like the other kinds.
                If n > 0 Then
                    ShowFeedback(langStr(110, n, False), 0)
                    bstatus = 0
                    For i = 0 To objRevisions.objECAD.Boards(0).nCompKeepOuts - 1
                        If Not ModelKeepoutFeature(objRevisions.objECAD.Boards(0).CompKeepOuts(i), orientation, i) Then
                            bstatus = 1
                            Exit For
                        End If
                        bstatus = objRevisions.BuildStage
                        If bstatus > 1 Then Exit For
                        bstatus = 0
                        ProgressBarValue(i + 1, objRevisions.objECAD.Boards(0).nCompKeepOuts)

                    Next
                    Select Case bstatus
                        Case 0
                            ShowFeedback(langStr(111, n, False), 19)
                        Case 1
                            ShowFeedback(langStr(112, False), 7)
                        Case 2
                            ShowFeedback(langStr(113, False), 0)
                            objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.bsModelSketchReady
                        Case 3
                            ShowFeedback(langStr(39, False), 0)
                            Return True
                    End Select
                End If

                'Check ViaKeepouts
                n = objRevisions.objECAD.Boards(0).nViaKeepOuts - objRevisions.objECAD.Boards(0).nFilteredViaKeepouts
                ' Via keepouts are modelled one at a time, with the build stage checked after each
                ' one.
                If n > 0 Then
                    ShowFeedback(langStr(114, n, False), 0)
                    bstatus = 0
                    For i = 0 To objRevisions.objECAD.Boards(0).nViaKeepOuts - 1
                        If Not ModelKeepoutFeature(objRevisions.objECAD.Boards(0).ViaKeepOuts(i), orientation, i) Then
                            bstatus = 1
                            Exit For
                        End If
                        bstatus = objRevisions.BuildStage
                        If bstatus > 1 Then Exit For
                        bstatus = 0
                        ProgressBarValue(i + 1, objRevisions.objECAD.Boards(0).nViaKeepOuts)

                    Next
                    Select Case bstatus
                        Case 0
                            ShowFeedback(langStr(115, n, False), 19)
                        Case 1
                            ShowFeedback(langStr(116, False), 7)
                        Case 2
                            ShowFeedback(langStr(117, False), 0)
                            objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.bsModelSketchReady
                        Case 3
                            ShowFeedback(langStr(39, False), 0)
                            Return True
                    End Select
                End If

                'Check TraceKeepouts
                n = objRevisions.objECAD.Boards(0).nTraceKeepOuts - objRevisions.objECAD.Boards(0).nFilteredTraceKeepouts
                ' Trace keepouts pass the count n into all three of their messages (success,
                ' failure and status 2), not just the success message.
                If n > 0 Then
                    ShowFeedback(langStr(118, n, False), 0)
                    bstatus = 0
                    For i = 0 To objRevisions.objECAD.Boards(0).nTraceKeepOuts - 1
                        If Not ModelKeepoutFeature(objRevisions.objECAD.Boards(0).TraceKeepOuts(i), orientation, i) Then
                            bstatus = 1
                            Exit For
                        End If
                        bstatus = objRevisions.BuildStage
                        If bstatus > 1 Then Exit For
                        bstatus = 0
                        ProgressBarValue(i + 1, objRevisions.objECAD.Boards(0).nTraceKeepOuts)

                    Next
                    Select Case bstatus
                        Case 0
                            ShowFeedback(langStr(119, n, False), 19)
                        Case 1
                            ShowFeedback(langStr(120, n, False), 7)
                        Case 2
                            ShowFeedback(langStr(121, n, False), 0)
                            objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.bsModelSketchReady
                        Case 3
                            ShowFeedback(langStr(39, False), 0)
                            Return True
                    End Select
                End If

                'Check Test Pin Keepouts
                n = objRevisions.objECAD.Boards(0).nTestPKeepOuts - objRevisions.objECAD.Boards(0).nFilteredTestPKeepouts
                ' Test pin keepouts use the same status switch, with message numbers 122 to 125.
                If n > 0 Then
                    ShowFeedback(langStr(122, n, False), 0)
                    bstatus = 0
                    For i = 0 To objRevisions.objECAD.Boards(0).nTestPKeepOuts - 1
                        If Not ModelKeepoutFeature(objRevisions.objECAD.Boards(0).TestPKeepOuts(i), orientation, i) Then
                            bstatus = 1
                            Exit For
                        End If
                        bstatus = objRevisions.BuildStage
                        If bstatus > 1 Then Exit For
                        bstatus = 0
                        ProgressBarValue(i + 1, objRevisions.objECAD.Boards(0).nTestPKeepOuts)

                    Next
                    Select Case bstatus
                        Case 0
                            ShowFeedback(langStr(123, n, False), 19)
                        Case 1
                            ShowFeedback(langStr(124, False), 7)
                        Case 2
                            ShowFeedback(langStr(125, False), 0)
                            objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.bsModelSketchReady
                        Case 3
                            ShowFeedback(langStr(39, False), 0)
                            Return True
                    End Select
                End If

                'Check Silkscreen KeepOuts
                n = objRevisions.objECAD.Boards(0).nSilkKeepOuts - objRevisions.objECAD.Boards(0).nFilteredSilkKeepouts
                ' Silkscreen keepouts are walked over the full nSilkKeepOuts range.
                If n > 0 Then
                    ShowFeedback(langStr(126, n, False), 0)
                    bstatus = 0
                    For i = 0 To objRevisions.objECAD.Boards(0).nSilkKeepOuts - 1
                        If Not ModelKeepoutFeature(objRevisions.objECAD.Boards(0).SilkKeepOuts(i), orientation, i) Then
                            bstatus = 1
                            Exit For
                        End If
                        bstatus = objRevisions.BuildStage
                        If bstatus > 1 Then Exit For
                        bstatus = 0
                        ProgressBarValue(i + 1, objRevisions.objECAD.Boards(0).nSilkKeepOuts)

                    Next
                    Select Case bstatus
                        Case 0
                            ShowFeedback(langStr(127, n, False), 19)
                        Case 1
                            ShowFeedback(langStr(128, False), 7)
                        Case 2
                            ShowFeedback(langStr(129, False), 0)
                            objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.bsModelSketchReady
                        Case 3
                            ShowFeedback(langStr(39, False), 0)
                            Return True
                    End Select
                End If

                'Check HoleKeepouts
                n = objRevisions.objECAD.Boards(0).nHoleKeepOuts - objRevisions.objECAD.Boards(0).nFilteredHoleKeepouts
                ' Hole keepouts are modelled as features here, separately from the plated and
                ' non-plated hole cuts made earlier.
                If n > 0 Then
                    ShowFeedback(langStr(130, n, False), 0)
                    bstatus = 0
                    For i = 0 To objRevisions.objECAD.Boards(0).nHoleKeepOuts - 1
                        If Not ModelKeepoutFeature(objRevisions.objECAD.Boards(0).HoleKeepOuts(i), orientation, i) Then
                            bstatus = 1
                            Exit For
                        End If
                        bstatus = objRevisions.BuildStage
                        If bstatus > 1 Then Exit For
                        bstatus = 0
                        ProgressBarValue(i + 1, objRevisions.objECAD.Boards(0).nHoleKeepOuts)

                    Next
                    Select Case bstatus
                        Case 0
                            ShowFeedback(langStr(131, n, False), 19)
                        Case 1
                            ShowFeedback(langStr(132, False), 7)
                        Case 2
                            ShowFeedback(langStr(133, False), 0)
                            objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.bsModelSketchReady
                        Case 3
                            ShowFeedback(langStr(39, False), 0)
                            Return True
                    End Select
                End If

                'Check Soldermask keepouts
                n = objRevisions.objECAD.Boards(0).nSoldermaskKeepOuts - objRevisions.objECAD.Boards(0).nFilteredSoldermaskKeepouts
                ' Soldermask keepouts use message numbers 2707 to 2710 but otherwise match the
                ' other kinds.
                If n > 0 Then
                    ShowFeedback(langStr(2707, n, False), 0)
                    bstatus = 0
                    For i = 0 To objRevisions.objECAD.Boards(0).nSoldermaskKeepOuts - 1
                        If Not ModelKeepoutFeature(objRevisions.objECAD.Boards(0).SoldermaskKeepOuts(i), orientation, i) Then
                            bstatus = 1
                            Exit For
                        End If
                        bstatus = objRevisions.BuildStage
                        If bstatus > 1 Then Exit For
                        bstatus = 0
                        ProgressBarValue(i + 1, objRevisions.objECAD.Boards(0).nSoldermaskKeepOuts)
                    Next
                    Select Case bstatus
                        Case 0
                            ShowFeedback(langStr(2708, n, False), 19)
                        Case 1
                            ShowFeedback(langStr(2709, False), 7)
                        Case 2
                            ShowFeedback(langStr(2710, False), 0)
                            objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.bsModelSketchReady
                        Case 3
                            ShowFeedback(langStr(39, False), 0)
                            Return True
                    End Select
                End If

                'Check ComponentRoomGroups
                n = objRevisions.objECAD.Boards(0).nCompGroups - objRevisions.objECAD.Boards(0).nFilteredCompGroups
                ' Component room groups are also modelled through ModelKeepoutFeature and follow
                ' the same stop rules.
                If n > 0 Then
                    ShowFeedback(langStr(1146, n, False), 0)
                    bstatus = 0
                    For i = 0 To objRevisions.objECAD.Boards(0).nCompGroups - 1
                        If Not ModelKeepoutFeature(objRevisions.objECAD.Boards(0).CompGroups(i), orientation, i) Then
                            bstatus = 1
                            Exit For
                        End If
                        bstatus = objRevisions.BuildStage
                        If bstatus > 1 Then Exit For
                        bstatus = 0
                        ProgressBarValue(i + 1, objRevisions.objECAD.Boards(0).nCompGroups)
                    Next
                    Select Case bstatus
                        Case 0
                            ShowFeedback(langStr(1147, n, False), 19)
                        Case 1
                            ShowFeedback(langStr(1148, False), 7)
                        Case 2
                            ShowFeedback(langStr(1149, False), 0)
                            objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.bsModelSketchReady
                        Case 3
                            ShowFeedback(langStr(39, False), 0)
                            Return True
                    End Select
                End If

                'Check Other Outlines
                n = objRevisions.objECAD.Boards(0).nOtherOutlines - objRevisions.objECAD.Boards(0).nFilteredOtherOutlines
                ' Other outlines are the last feature kind. A status of 3 here still returns
                ' before the custom properties and alignment are applied.
                If n > 0 Then
                    ShowFeedback(langStr(134, n, False), 0)
                    bstatus = 0
                    For i = 0 To objRevisions.objECAD.Boards(0).nOtherOutlines - 1
                        If Not ModelKeepoutFeature(objRevisions.objECAD.Boards(0).OtherOutlines(i), orientation, i) Then
                            bstatus = 1
                            Exit For
                        End If
                        bstatus = objRevisions.BuildStage
                        If bstatus > 1 Then Exit For
                        bstatus = 0
                        ProgressBarValue(i + 1, objRevisions.objECAD.Boards(0).nOtherOutlines)
                    Next
                    Select Case bstatus
                        Case 0
                            ShowFeedback(langStr(135, n, False), 19)
                        Case 1
                            ShowFeedback(langStr(136, False), 7)
                        Case 2
                            ShowFeedback(langStr(137, False), 0)
                            objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.bsModelSketchReady
                        Case 3
                            ShowFeedback(langStr(39, False), 0)
                            Return True
                    End Select
                End If


            End If

            ' Custom properties are built from the options, using the board and the layer list.
            ' When Nothing comes back, no property is added.
            Dim customProps As cwUDTDEF.clsProperty() = GetCustomPropertiesFromOptions(objRevisions.objECAD.Boards(0), objRevisions.objECAD.Layers)
            If customProps IsNot Nothing Then
                For Each prop In customProps
                    ' Each property is added with an empty first argument, paired with its name
                    ' and value.
                    objCADInterface.AddCustomProperty("", prop.Name, prop.Value)
                Next
            End If

            ' The assembly alignment is set from the same orientation byte used for every
            ' modelling call.
            objCADInterface.SetCurrentAssyAlignment(orientation)
            ModelBoard = True
            ' The board's CAD path is added to the list only on this path, after all stages have
            ' run. Early returns and exceptions skip it.
            AddCadPathToList(objRevisions.objECAD.Boards(0).CADPath)

            ' The flag is cleared before the explicit restore. If restoreSnapping throws, Catch
            ' sets False and the Finally block does not call it a second time.
            snappingChanged = False
            objCADInterface.restoreSnapping()
        Catch ex As Exception
            ' Any exception from any stage is swallowed and reported only through the False
            ' result. Geometry already created is not removed here.
            ModelBoard = False
        Finally
            ' Restores snapping for early returns after enableSnapping and for exceptions. In both
            ' cases the flag is still True.
            If snappingChanged Then objCADInterface.restoreSnapping()
        End Try

    End Function

#End Region

End Class
