' Updates a board part in the open assembly so that it matches a set of board changes, by editing
' the board's own features in place. A walk over the board component's feature tree does several
' jobs: it redraws the outline sketch, sets the board thickness, redraws or deletes the plated and
' non-plated hole sketches, and deletes the features of changed keep-ins, keep-outs, outlines and
' groups. Each deletion ends the walk and starts it again from the first feature, so the walk
' repeats until a pass deletes nothing. After that, each changed item not marked deleted is
' modelled again as a new feature in the board part, and the feature names gathered in the walk
' are used to name it. Assembly event notifications are suspended from before the first edit until
' the call returns, and a filter string can narrow the work to one kind of item.
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports cwUDTDEF
Imports cwOPTDEF

Partial Public Class clsSWFunc

#Region " Boards and Flexes"
    ''' <summary>
    ''' Returns True when the walk met features of a handled kind or new geometry was modelled, and
    ''' False on every early exit. BoardFileName picks the component. objBoardChangesIn lists what
    ''' changed and drives deletion and remodelling. objNewBoard is the full new board and supplies
    ''' the outline and hole positions for the redrawn sketches. itemToUpdate is empty for all
    ''' kinds, or a comma list whose first field is a two-letter kind code such as "PH", "RK" or
    ''' "BD".
    ''' </summary>
    Public Function UpdateBoardEntities(ByVal BoardFileName As String, ByVal objBoardChangesIn As clsBoard, ByVal objNewBoard As clsBoard, _
                                        ByVal itemToUpdate As String) As Boolean

        ' blnChanged records that new geometry was modelled after the walk, and
        ' bHasFeaturesToUpdate records that the walk met a feature of a handled kind; the result
        ' is the Or of the two.
        Dim blnChanged As Boolean = False
        Dim swAssy As ModelDoc2 = Nothing
        Dim swComp As Component2
        Dim swFeat As Feature
        Dim swSubFeat As Feature = Nothing
        Dim GeomType As clsBaseComponent.ComponentType
        ' True when the selected item is the parent sketch of an extrusion, cut or boss rather
        ' than the feature itself, which tells the delete steps to remove swSubFeat as well.
        Dim blnParentSelected As Boolean
        Dim blnPlatedHolesUpdated As Boolean = False
        Dim blnNonPlatedHolesUpdated As Boolean = False
        Dim bHasFeaturesToUpdate As Boolean = False
        ' Upper-cased names of every feature met in the current walk, suppressed ones included. It
        ' is cleared whenever the walk restarts, so a completed walk leaves each name in it once,
        ' and it is handed to GetFeatureName when the new features are named after the walk.
        Dim sFeatureTree As New List(Of String)
        Dim blnBoard As Boolean = False
        ' Set once the outline sketch has been redrawn and its depth changed; while it is True, a
        ' board feature met afterwards takes the delete branch instead of being redrawn.
        Dim blnBoardSketchUpdated As Boolean = False
        Dim blnFound As Boolean = False
        ' True when a pass deleted a feature; the outer loop then walks the tree again from its
        ' first feature.
        Dim blnRestart As Boolean
        ' Board alignment from GetCurrentAssyAlignment: zero makes the call give up, and any other
        ' value picks the sketch plane that the new features are drawn on.
        Dim lngCurrentAssyAlignment As Byte
        Dim i As Integer
        Dim k As Integer
        ' X, Y and Z of one hole in model space, filled for each hole before it is turned into a
        ' math point.
        Dim dPtCoords(2) As Double
        Dim swMathUtil As MathUtility
        Dim swMathPoint As MathPoint
        Dim swTransform As MathTransform
        Dim vPoint As Object
        Dim swExtrudeFeat As IExtrudeFeatureData2
        Dim swAssyDoc As AssemblyDoc
        Dim boolstatus As Boolean
        Dim longstatus As Integer = 0
        Dim longwarnings As Integer = 0
        Dim editStatus As Integer
        Dim strFeatureName As String
        Dim sPlaneName As String
        Dim strSketchPlaneName As String
        Dim strTypeName As String
        Dim rgbRed As Byte = 0
        Dim rgbGreen As Byte = 0
        Dim rgbBlue As Byte = 0
        Dim rgbTrans As Byte = 0
        Dim arrItem() As String
        Dim strItemName As String
        Dim nItemIndex As Integer
        Dim nItemSubIndex As Integer
        ' Result of the thickness change on the outline feature; it starts True so that a feature
        ' without an extrude definition does not stop the call.
        Dim blnDepthSet As Boolean

        ' With no changes there is nothing to compare, and this exit comes before notifications
        ' are suspended, so there is nothing to restore.
        If objBoardChangesIn Is Nothing Then
            UpdateBoardEntities = False
            Exit Function
        End If

        ' objNewBoard is read here without a Nothing check, so callers must always pass a board
        ' for it, even when only a keep-out changed.
        If objBoardChangesIn.nPads > 0 Or objBoardChangesIn.nTraces > 0 Or objBoardChangesIn.nVias > 0 Or _
        objBoardChangesIn.nFilledAreas > 0 Or objNewBoard.nPads > 0 Or objNewBoard.nTraces > 0 Or objNewBoard.nVias > 0 Or objNewBoard.nFilledAreas > 0 Then
            UpdateBoardEntities = False
            Exit Function ' Don't process the BD that have Pads or Traces changed for now
        End If

        ' The math utility builds the points that carry hole positions from model space into the
        ' active sketch's coordinates.
        swMathUtil = objSWApp.GetMathUtility()

        ' For "PH,2,1" the name becomes "PH", the index 2 and the sub index 1, and itemToUpdate is
        ' cut down to "PH" so the kind tests below compare against the code alone. The second and
        ' third fields must be numeric, as CInt raises an exception otherwise.
        If itemToUpdate <> "" Then
            arrItem = Split(itemToUpdate, ",")
            strItemName = arrItem(0)
            If arrItem.Length > 1 Then nItemIndex = CInt(arrItem(1))
            If arrItem.Length > 2 Then nItemSubIndex = CInt(arrItem(2))
            itemToUpdate = strItemName
        End If

        ' blnFound is set by the lookup; without the component there is no feature tree to walk,
        ' so the call returns False.
        swComp = GetComponentByName(BoardFileName, blnFound, False)
        If Not blnFound Then
            UpdateBoardEntities = False
            Exit Function
        End If

        ' When the active document is some other kind of document, the class's own model is used
        ' instead, and the check below still requires that to be an assembly.
        swAssy = GetActiveModelDoc2()
        If Not IsNothing(swAssy) AndAlso swAssy.GetType() <> swDocumentTypes_e.swDocASSEMBLY Then
            swAssy = objSWModel
        End If

        If swAssy Is Nothing Then
            UpdateBoardEntities = False
            Exit Function
        End If
        If swAssy.GetType() <> swDocumentTypes_e.swDocASSEMBLY Then
            UpdateBoardEntities = False
            Exit Function
        End If
        ' SetAddToDB(True) makes the sketch entities drawn below go straight into the model
        ' without snapping or inferencing to nearby geometry, so each point lands exactly where
        ' the board data puts it.
        swAssy.SetAddToDB(True)

        lngCurrentAssyAlignment = GetCurrentAssyAlignment()
        ' Without an alignment there is no sketch plane for new features, so the call stops before
        ' touching the model.
        If lngCurrentAssyAlignment = 0 Then
            UpdateBoardEntities = False
            Exit Function
        End If

        ' From here on, every exit must set SuspendNotifications back to False. The failed depth
        ' exit, the no-board exit and the normal end all do this.
        If Not AssyEventHandler Is Nothing Then
            AssyEventHandler.SuspendNotifications = True
        End If

        swAssyDoc = objSWApp.ActiveDoc
        ' The assembly is saved, without a rebuild, before any feature is changed.
        boolstatus = swAssyDoc.Save3(swSaveAsOptions_e.swSaveAsOptions_AvoidRebuildOnSave, longstatus, longwarnings)
        ' objSWBoardModel starts as the active document and is switched to the board component's
        ' own model once the outline sketch is closed.
        objSWBoardModel = GetActiveModelDoc2()

        ' Each pass walks the feature tree from the top. A deletion sets blnRestart and leaves the
        ' inner loop, and a pass that deletes nothing ends the outer loop. With three keep-out
        ' features matching changed items, the loop runs four passes: each of the first three
        ' deletes one feature and the fourth finds none.
        Do
            ' The hole flags belong to one pass, so they are reset to False whenever the walk
            ' restarts.
            blnPlatedHolesUpdated = False
            blnNonPlatedHolesUpdated = False
            blnRestart = False
            ' Each pass starts again from the component's first feature, so features before the
            ' deleted one are read again.
            swFeat = swComp.FirstFeature()
            Do While Not swFeat Is Nothing
                ' Names are recorded before the suppression test, so suppressed features are also
                ' in the list used when new names are picked.
                sFeatureTree.Add(swFeat.Name.ToUpper())
                If Not swFeat.IsSuppressed() Then
                    strTypeName = swFeat.GetTypeName()
                    ' Only sketches, extrusions, cuts, bosses and sheet-metal base flanges are
                    ' examined for board geometry, and every other feature type is passed over.
                    If strTypeName = "ProfileFeature" OrElse strTypeName = "Extrusion" OrElse strTypeName = "Cut" OrElse strTypeName = "Boss" OrElse strTypeName = "SMBaseFlange" Then
                        ' The kind comes from the feature's name, not its type, so a feature whose
                        ' name does not map to one of the kinds below is left alone.
                        GeomType = FeatureTypeFromName(swFeat.Name)
                        If GeomType = clsBaseComponent.ComponentType.Board Or GeomType = clsBaseComponent.ComponentType.NonPlatedHole Or _
                           GeomType = clsBaseComponent.ComponentType.PlatedHole Or GeomType = clsBaseComponent.ComponentType.CompGroup Or _
                           GeomType = clsBaseComponent.ComponentType.CompKeepIn Or GeomType = clsBaseComponent.ComponentType.CompKeepOut Or _
                           GeomType = clsBaseComponent.ComponentType.HoleKeepOut Or GeomType = clsBaseComponent.ComponentType.OtherOutline Or _
                           GeomType = clsBaseComponent.ComponentType.RouteKeepIn Or GeomType = clsBaseComponent.ComponentType.RouteKeepOut Or _
                           GeomType = clsBaseComponent.ComponentType.SilkKeepOut Or GeomType = clsBaseComponent.ComponentType.TestPointKeepOut Or _
                           GeomType = clsBaseComponent.ComponentType.TraceKeepOut Or GeomType = clsBaseComponent.ComponentType.ViaKeepOut Or _
                           GeomType = clsBaseComponent.ComponentType.SoldermaskKeepOut Then

                            ' For an extrusion, cut or boss, its first parent (the sketch it is
                            ' built on) is selected and kept in swSubFeat, so that a delete below
                            ' can remove the sketch as well as the solid feature. Sketches and
                            ' base flanges are selected themselves.
                            If swFeat.GetTypeName() = "Extrusion" Or swFeat.GetTypeName() = "Cut" Or swFeat.GetTypeName() = "Boss" Then
                                swSubFeat = swFeat.GetParents()(0)
                                swSubFeat.Select(True)
                                blnParentSelected = True
                            Else
                                swFeat.Select(True)
                                blnParentSelected = False
                            End If
                            ' Set for any feature of a handled kind, whether or not that item
                            ' changed, which is enough to make the call return True.
                            bHasFeaturesToUpdate = True

                            Select Case GeomType
                                Case clsBaseComponent.ComponentType.Board
                                    ' Marks that the board has an outline feature; without one,
                                    ' the call returns False once the walk ends.
                                    blnBoard = True
                                    ' The outline is rebuilt only with no filter or the "BD"
                                    ' filter, and only when the changes carry a shape with at
                                    ' least one extrusion.
                                    If (itemToUpdate = "" Or itemToUpdate = "BD") AndAlso Not objBoardChangesIn.Shape Is Nothing AndAlso objBoardChangesIn.Shape.nExtrusions > 0 Then
                                        If Not blnBoardSketchUpdated Then
                                            ' The old outline entities are removed and the new
                                            ' shape is drawn at offset 0, 0; InsertSketch(True)
                                            ' then closes the sketch so the feature is rebuilt
                                            ' from it.
                                            DeleteActiveBoardSketchEntities()
                                            DrawSketchElements(objNewBoard.Shape, 0, 0)
                                            objSWBoardModel.SketchManager.InsertSketch(True)
                                            ' From here, objSWBoardModel is the board part's own
                                            ' model, and any later board feature is deleted
                                            ' through it.
                                            objSWBoardModel = swComp.GetModelDoc2()
                                            ' A sketch feature has no extrude definition and is
                                            ' passed over. A failed depth change ends the call with
                                            ' False. Otherwise the outline counts as updated, so
                                            ' later board features are deleted.
                                            blnDepthSet = True
                                            Try
                                                swExtrudeFeat = swFeat.GetDefinition()
                                                If TypeOf swExtrudeFeat Is IExtrudeFeatureData2 Then
                                                    swExtrudeFeat.AccessSelections(GetActiveModelDoc2(), swComp)
                                                    ' The API takes lengths in metres, so Height is
                                                    ' divided by 1000: a height of 1.6 becomes a blind
                                                    ' depth of 0.0016. AccessSelections is called before
                                                    ' the definition is changed, and the Boolean that
                                                    ' ModifyDefinition returns becomes blnDepthSet.
                                                    swExtrudeFeat.SetDepth(True, objBoardChangesIn.Height / 1000)
                                                    blnDepthSet = swFeat.ModifyDefinition(swExtrudeFeat, GetActiveModelDoc2(), swComp)
                                                End If
                                            Catch ex As InvalidCastException
                                            Catch ex As Exception
                                                ' Any exception other than a failed cast counts as a
                                                ' failed depth change.
                                                blnDepthSet = False
                                            End Try
                                            ' Before returning False, the model goes back to
                                            ' assembly editing and notifications are resumed,
                                            ' which is the same clean-up the end of the call does.
                                            If Not blnDepthSet Then
                                                objSWModel.EditAssembly()
                                                If Not AssyEventHandler Is Nothing Then
                                                    AssyEventHandler.SuspendNotifications = False
                                                End If
                                                UpdateBoardEntities = False
                                                Exit Function
                                            End If
                                            blnBoardSketchUpdated = True
                                        Else
                                            ' A board feature met after the outline has been
                                            ' redrawn is deleted through the board's model,
                                            ' together with its parent sketch when the parent was
                                            ' the selected item.
                                            swFeat.Select(False)
                                            objSWBoardModel.EditDelete()
                                            If blnParentSelected And Not swSubFeat Is Nothing Then
                                                swSubFeat.Select(False)
                                                objSWBoardModel.EditDelete()
                                            End If
                                        End If
                                    End If

                                Case clsBaseComponent.ComponentType.RouteKeepIn
                                    If (itemToUpdate = "" Or itemToUpdate = "RI") AndAlso objBoardChangesIn.nRouteKeepIns > 0 Then
                                        ' A feature matches a changed item when its name, less
                                        ' the kind's feature name, is the item's name, so an item
                                        ' named "A1" does not match the feature of "A10". Only the
                                        ' first match is deleted before the restart.
                                        For k = 0 To objBoardChangesIn.nRouteKeepIns - 1
                                            If IsFeatureOfItem(swFeat.Name, GeomType, objBoardChangesIn.RouteKeepIns(k).Name) Then
                                                swFeat.Select(False)
                                                ' The feature is deleted first and then its parent
                                                ' sketch; each is selected alone with Select(False),
                                                ' so nothing else selected is deleted with it.
                                                objSWModel.EditDelete()
                                                If blnParentSelected And Not swSubFeat Is Nothing Then
                                                    swSubFeat.Select(False)
                                                    objSWModel.EditDelete()
                                                End If
                                                ' The model is rebuilt after the deletion and before
                                                ' the restarted walk reads the tree again.
                                                objSWModel.EditRebuild3()
                                                ' The restarted walk adds every name again, so the
                                                ' list is emptied to avoid duplicates.
                                                sFeatureTree.Clear()
                                                blnRestart = True
                                                ' Leaving the For ends the work on this feature, and
                                                ' the blnRestart test after the Select Case then
                                                ' leaves the inner loop.
                                                Exit For
                                            End If
                                        Next
                                    End If

                                Case clsBaseComponent.ComponentType.CompKeepIn
                                    ' Component keep-ins follow the same delete-and-restart steps
                                    ' as route keep-ins, under the filter code "CI" and against
                                    ' the changed component keep-in list.
                                    If (itemToUpdate = "" Or itemToUpdate = "CI") AndAlso objBoardChangesIn.nCompKeepIns > 0 Then
                                        For k = 0 To objBoardChangesIn.nCompKeepIns - 1
                                            If IsFeatureOfItem(swFeat.Name, GeomType, objBoardChangesIn.CompKeepIns(k).Name) Then
                                                swFeat.Select(False)
                                                objSWModel.EditDelete()
                                                If blnParentSelected And Not swSubFeat Is Nothing Then
                                                    swSubFeat.Select(False)
                                                    objSWModel.EditDelete()
                                                End If
                                                objSWModel.EditRebuild3()
                                                sFeatureTree.Clear()
                                                blnRestart = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                Case clsBaseComponent.ComponentType.RouteKeepOut
                                    ' Route keep-outs, filter code "RK": a matching feature and
                                    ' its parent sketch are deleted, and the walk restarts.
                                    If (itemToUpdate = "" Or itemToUpdate = "RK") AndAlso objBoardChangesIn.nRouteKeepOuts > 0 Then
                                        For k = 0 To objBoardChangesIn.nRouteKeepOuts - 1
                                            If IsFeatureOfItem(swFeat.Name, GeomType, objBoardChangesIn.RouteKeepOuts(k).Name) Then
                                                swFeat.Select(False)
                                                objSWModel.EditDelete()
                                                If blnParentSelected And Not swSubFeat Is Nothing Then
                                                    swSubFeat.Select(False)
                                                    objSWModel.EditDelete()
                                                End If
                                                objSWModel.EditRebuild3()
                                                sFeatureTree.Clear()
                                                blnRestart = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                Case clsBaseComponent.ComponentType.CompKeepOut
                                    ' Component keep-outs, filter code "CK", checked by name
                                    ' against each changed component keep-out.
                                    If (itemToUpdate = "" Or itemToUpdate = "CK") AndAlso objBoardChangesIn.nCompKeepOuts > 0 Then
                                        For k = 0 To objBoardChangesIn.nCompKeepOuts - 1
                                            If IsFeatureOfItem(swFeat.Name, GeomType, objBoardChangesIn.CompKeepOuts(k).Name) Then
                                                swFeat.Select(False)
                                                objSWModel.EditDelete()
                                                If blnParentSelected And Not swSubFeat Is Nothing Then
                                                    swSubFeat.Select(False)
                                                    objSWModel.EditDelete()
                                                End If
                                                objSWModel.EditRebuild3()
                                                sFeatureTree.Clear()
                                                blnRestart = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                Case clsBaseComponent.ComponentType.ViaKeepOut
                                    ' Via keep-outs, filter code "VK", with the same deletion and
                                    ' restart.
                                    If (itemToUpdate = "" Or itemToUpdate = "VK") AndAlso objBoardChangesIn.nViaKeepOuts > 0 Then
                                        For k = 0 To objBoardChangesIn.nViaKeepOuts - 1
                                            If IsFeatureOfItem(swFeat.Name, GeomType, objBoardChangesIn.ViaKeepOuts(k).Name) Then
                                                swFeat.Select(False)
                                                objSWModel.EditDelete()
                                                If blnParentSelected And Not swSubFeat Is Nothing Then
                                                    swSubFeat.Select(False)
                                                    objSWModel.EditDelete()
                                                End If
                                                objSWModel.EditRebuild3()
                                                sFeatureTree.Clear()
                                                blnRestart = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                Case clsBaseComponent.ComponentType.TraceKeepOut
                                    ' Trace keep-outs, filter code "TK", with the same deletion
                                    ' and restart.
                                    If (itemToUpdate = "" Or itemToUpdate = "TK") AndAlso objBoardChangesIn.nTraceKeepOuts > 0 Then
                                        For k = 0 To objBoardChangesIn.nTraceKeepOuts - 1
                                            If IsFeatureOfItem(swFeat.Name, GeomType, objBoardChangesIn.TraceKeepOuts(k).Name) Then
                                                swFeat.Select(False)
                                                objSWModel.EditDelete()
                                                If blnParentSelected And Not swSubFeat Is Nothing Then
                                                    swSubFeat.Select(False)
                                                    objSWModel.EditDelete()
                                                End If
                                                objSWModel.EditRebuild3()
                                                sFeatureTree.Clear()
                                                blnRestart = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                Case clsBaseComponent.ComponentType.TestPointKeepOut
                                    ' Test point keep-outs use the filter code "PK" and the
                                    ' nTestPKeepOuts list, matched against TestPointKeepOut
                                    ' features.
                                    If (itemToUpdate = "" Or itemToUpdate = "PK") AndAlso objBoardChangesIn.nTestPKeepOuts > 0 Then
                                        For k = 0 To objBoardChangesIn.nTestPKeepOuts - 1
                                            If IsFeatureOfItem(swFeat.Name, GeomType, objBoardChangesIn.TestPKeepOuts(k).Name) Then
                                                swFeat.Select(False)
                                                objSWModel.EditDelete()
                                                If blnParentSelected And Not swSubFeat Is Nothing Then
                                                    swSubFeat.Select(False)
                                                    objSWModel.EditDelete()
                                                End If
                                                objSWModel.EditRebuild3()
                                                sFeatureTree.Clear()
                                                blnRestart = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                Case clsBaseComponent.ComponentType.SilkKeepOut
                                    ' Silk keep-outs, filter code "SK", with the same deletion and
                                    ' restart.
                                    If (itemToUpdate = "" Or itemToUpdate = "SK") AndAlso objBoardChangesIn.nSilkKeepOuts > 0 Then
                                        For k = 0 To objBoardChangesIn.nSilkKeepOuts - 1
                                            If IsFeatureOfItem(swFeat.Name, GeomType, objBoardChangesIn.SilkKeepOuts(k).Name) Then
                                                swFeat.Select(False)
                                                objSWModel.EditDelete()
                                                If blnParentSelected And Not swSubFeat Is Nothing Then
                                                    swSubFeat.Select(False)
                                                    objSWModel.EditDelete()
                                                End If
                                                objSWModel.EditRebuild3()
                                                sFeatureTree.Clear()
                                                blnRestart = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                Case clsBaseComponent.ComponentType.HoleKeepOut
                                    ' Hole keep-outs, filter code "HK", are separate from the hole
                                    ' sketches handled further down.
                                    If (itemToUpdate = "" Or itemToUpdate = "HK") AndAlso objBoardChangesIn.nHoleKeepOuts > 0 Then
                                        For k = 0 To objBoardChangesIn.nHoleKeepOuts - 1
                                            If IsFeatureOfItem(swFeat.Name, GeomType, objBoardChangesIn.HoleKeepOuts(k).Name) Then
                                                swFeat.Select(False)
                                                objSWModel.EditDelete()
                                                If blnParentSelected And Not swSubFeat Is Nothing Then
                                                    swSubFeat.Select(False)
                                                    objSWModel.EditDelete()
                                                End If
                                                objSWModel.EditRebuild3()
                                                sFeatureTree.Clear()
                                                blnRestart = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                Case clsBaseComponent.ComponentType.OtherOutline
                                    ' Other outlines, filter code "OO", with the same deletion and
                                    ' restart.
                                    If (itemToUpdate = "" Or itemToUpdate = "OO") AndAlso objBoardChangesIn.nOtherOutlines > 0 Then
                                        For k = 0 To objBoardChangesIn.nOtherOutlines - 1
                                            If IsFeatureOfItem(swFeat.Name, GeomType, objBoardChangesIn.OtherOutlines(k).Name) Then
                                                swFeat.Select(False)
                                                objSWModel.EditDelete()
                                                If blnParentSelected And Not swSubFeat Is Nothing Then
                                                    swSubFeat.Select(False)
                                                    objSWModel.EditDelete()
                                                End If
                                                objSWModel.EditRebuild3()
                                                sFeatureTree.Clear()
                                                blnRestart = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                Case clsBaseComponent.ComponentType.NonPlatedHole
                                    If (itemToUpdate = "" Or itemToUpdate = "NH") AndAlso objBoardChangesIn.nNonPlatedHoles > 0 Then
                                        ' The hole feature is deleted when the new board has no
                                        ' non-plated holes, when all of them are filtered out, or
                                        ' when a non-plated hole sketch was already redrawn in
                                        ' this pass. So of several such features in one pass, only
                                        ' the first is redrawn and the rest are deleted. Unlike
                                        ' the keep-out cases, a deletion here does not restart the
                                        ' walk.
                                        If objNewBoard.nNonPlatedHoles = 0 Or objNewBoard.AreAllHolesFilteredOut(False) Or blnNonPlatedHolesUpdated Then
                                            swFeat.Select(False)
                                            objSWModel.EditDelete()
                                            If blnParentSelected And Not swSubFeat Is Nothing Then
                                                swSubFeat.Select(False)
                                                objSWModel.EditDelete()
                                            End If
                                            blnNonPlatedHolesUpdated = True
                                        Else
                                            ' Otherwise the active sketch is emptied and one shape
                                            ' is drawn for each hole that is not filtered out, so
                                            ' filtered holes simply disappear from the sketch.
                                            DeleteActiveSketchEntities()
                                            ' Hole positions are in model coordinates, and this
                                            ' transform carries them into the coordinates of the
                                            ' sketch being edited.
                                            swTransform = objSWModel.GetActiveSketch2().ModelToSketchTransform
                                            For i = 0 To objNewBoard.nNonPlatedHoles - 1
                                                If Not objNewBoard.NonPlatedHoles(i).IsFilteredOut() Then
                                                    ' Each hole becomes the point (Xpos, Ypos, 0). After
                                                    ' the transform only the first two coordinates are
                                                    ' used, so a hole at X 5, Y 3 is drawn wherever that
                                                    ' point falls on the sketch plane.
                                                    dPtCoords(0) = objNewBoard.NonPlatedHoles(i).Xpos
                                                    dPtCoords(1) = objNewBoard.NonPlatedHoles(i).Ypos
                                                    dPtCoords(2) = 0
                                                    swMathPoint = swMathUtil.CreatePoint(dPtCoords)
                                                    vPoint = swMathPoint.ArrayData
                                                    vPoint = CType(swMathPoint.MultiplyTransform(swTransform), MathPoint).ArrayData
                                                    DrawSketchElements(objNewBoard.NonPlatedHoles(i).Shape, CDbl(vPoint(0)), CDbl(vPoint(1)))
                                                End If
                                            Next
                                            ' Closing the sketch rebuilds the hole feature from
                                            ' the new shapes.
                                            objSWModel.SketchManager.InsertSketch(True)
                                            ' Keeps the non-plated block after the walk from
                                            ' modelling these holes a second time.
                                            blnNonPlatedHolesUpdated = True
                                        End If
                                    End If

                                Case clsBaseComponent.ComponentType.PlatedHole
                                    If (itemToUpdate = "" Or itemToUpdate = "PH") AndAlso objBoardChangesIn.nPlatedHoles > 0 Then
                                        ' Plated holes follow the non-plated rule, with
                                        ' AreAllHolesFilteredOut(True) and the plated hole list.
                                        If objNewBoard.nPlatedHoles = 0 Or objNewBoard.AreAllHolesFilteredOut(True) Or blnPlatedHolesUpdated Then
                                            swFeat.Select(False)
                                            objSWModel.EditDelete()
                                            If blnParentSelected And Not swSubFeat Is Nothing Then
                                                swSubFeat.Select(False)
                                                objSWModel.EditDelete()
                                            End If
                                            blnPlatedHolesUpdated = True
                                        Else
                                            DeleteActiveSketchEntities()
                                            swTransform = objSWModel.GetActiveSketch2().ModelToSketchTransform
                                            For i = 0 To objNewBoard.nPlatedHoles - 1
                                                ' Filtered-out plated holes are left out of the
                                                ' redrawn sketch.
                                                If Not objNewBoard.PlatedHoles(i).IsFilteredOut() Then
                                                    dPtCoords(0) = objNewBoard.PlatedHoles(i).Xpos
                                                    dPtCoords(1) = objNewBoard.PlatedHoles(i).Ypos
                                                    dPtCoords(2) = 0
                                                    swMathPoint = swMathUtil.CreatePoint(dPtCoords)
                                                    vPoint = swMathPoint.ArrayData
                                                    vPoint = CType(swMathPoint.MultiplyTransform(swTransform), MathPoint).ArrayData
                                                    DrawSketchElements(objNewBoard.PlatedHoles(i).Shape, CDbl(vPoint(0)), CDbl(vPoint(1)))
                                                End If
                                            Next
                                            objSWModel.SketchManager.InsertSketch(True)
                                            ' Keeps the plated block after the walk from modelling
                                            ' these holes a second time.
                                            blnPlatedHolesUpdated = True
                                        End If
                                    End If

                                Case clsBaseComponent.ComponentType.CompGroup
                                    ' Component groups, filter code "CG", are deleted by name and
                                    ' rebuilt later like the keep-outs.
                                    If (itemToUpdate = "" Or itemToUpdate = "CG") AndAlso objBoardChangesIn.nCompGroups > 0 Then
                                        For k = 0 To objBoardChangesIn.nCompGroups - 1
                                            If IsFeatureOfItem(swFeat.Name, GeomType, objBoardChangesIn.CompGroups(k).Name) Then
                                                swFeat.Select(False)
                                                objSWModel.EditDelete()
                                                If blnParentSelected And Not swSubFeat Is Nothing Then
                                                    swSubFeat.Select(False)
                                                    objSWModel.EditDelete()
                                                End If
                                                objSWModel.EditRebuild3()
                                                sFeatureTree.Clear()
                                                blnRestart = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                Case clsBaseComponent.ComponentType.SoldermaskKeepOut
                                    ' Soldermask keep-outs, filter code "SM", with the same
                                    ' deletion and restart.
                                    If (itemToUpdate = "" Or itemToUpdate = "SM") AndAlso objBoardChangesIn.nSoldermaskKeepOuts > 0 Then
                                        For k = 0 To objBoardChangesIn.nSoldermaskKeepOuts - 1
                                            If IsFeatureOfItem(swFeat.Name, GeomType, objBoardChangesIn.SoldermaskKeepOuts(k).Name) Then
                                                swFeat.Select(False)
                                                objSWModel.EditDelete()
                                                If blnParentSelected And Not swSubFeat Is Nothing Then
                                                    swSubFeat.Select(False)
                                                    objSWModel.EditDelete()
                                                End If
                                                objSWModel.EditRebuild3()
                                                sFeatureTree.Clear()
                                                blnRestart = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                            End Select

                            If blnRestart Then Exit Do
                        End If
                    End If
                End If
                ' Moves on in tree order; Nothing after the last feature ends the pass.
                swFeat = swFeat.GetNextFeature()
            Loop
        Loop While blnRestart

        ' The walk may leave the board part open for editing, so this returns to assembly editing
        ' before the checks and the new features below.
        objSWModel.EditAssembly()

        ' A board without an outline feature gets no new features, but any deletions made during
        ' the walk stay.
        If Not blnBoard Then
            If Not AssyEventHandler Is Nothing Then
                AssyEventHandler.SuspendNotifications = False
            End If
            UpdateBoardEntities = False
            Exit Function
        End If

        ' editStatus is handed to EditPart2 each time the board part is entered for editing.
        editStatus = 1
        sPlaneName = ""
        strSketchPlaneName = ""
        ' The plane name comes from the part when the part gives one; otherwise SetSketchPlaneName
        ' chooses a plane from the alignment and stores it in SketchPlaneName. Either way the full
        ' name has the form plane@component@assembly: for example "Front@Board-1@Assy" when the
        ' plane is "Front", Name2 is "Board-1" and RemoveSuffix returns "Assy".
        sPlaneName = GetSketchPlaneNameForPart(lngCurrentAssyAlignment, swComp)
        If sPlaneName = "" Then
            SetSketchPlaneName(lngCurrentAssyAlignment)
            strSketchPlaneName = SketchPlaneName & "@" & swComp.Name2 & "@" & RemoveSuffix(objSWModel.GetTitle())
        Else
            strSketchPlaneName = sPlaneName & "@" & swComp.Name2 & "@" & RemoveSuffix(objSWModel.GetTitle())
        End If

        ' Plated holes are modelled again only when the changes list some and the walk neither
        ' redrew nor deleted a plated hole sketch, as when the board had no plated hole feature
        ' yet. The whole changed hole list goes to ModelGeometry under one feature name.
        If objBoardChangesIn.nPlatedHoles > 0 And Not blnPlatedHolesUpdated AndAlso (itemToUpdate = "" Or itemToUpdate = "PH") Then
            ' Selecting the component and calling EditPart2 opens the board part for editing
            ' within the assembly. The selection is cleared so ModelGeometry starts with nothing
            ' selected, and EditAssembly afterwards returns to the assembly. Every block below
            ' follows the same steps.
            swComp.Select(False)
            objSWModel.EditPart2(True, True, editStatus)
            objSWModel.ClearSelection2(True)
            ' Hole features are named by kind alone, so an empty item name is passed.
            strFeatureName = GetFeatureName(clsBaseComponent.ComponentType.PlatedHole, sFeatureTree, "")
            ' The colour for the kind is read from the options into the four byte variables, which
            ' ModelGeometry then applies to the new feature.
            clsOptions.Instance.GetGeometryColour(False, clsBaseComponent.ComponentType.PlatedHole, rgbRed, rgbGreen, rgbBlue, rgbTrans)
            ModelGeometry(objBoardChangesIn.PlatedHoles, lngCurrentAssyAlignment, strFeatureName, rgbRed, rgbGreen, rgbBlue, rgbTrans, strSketchPlaneName)
            objSWModel.EditAssembly()
            blnChanged = True
        End If

        ' Non-plated holes are modelled the same way, under the "NH" filter, when the walk did not
        ' already handle their sketch.
        If objBoardChangesIn.nNonPlatedHoles > 0 And Not blnNonPlatedHolesUpdated AndAlso (itemToUpdate = "" Or itemToUpdate = "NH") Then
            swComp.Select(False)
            objSWModel.EditPart2(True, True, editStatus)
            objSWModel.ClearSelection2(True)
            strFeatureName = GetFeatureName(clsBaseComponent.ComponentType.NonPlatedHole, sFeatureTree, "")
            clsOptions.Instance.GetGeometryColour(False, clsBaseComponent.ComponentType.NonPlatedHole, rgbRed, rgbGreen, rgbBlue, rgbTrans)
            ModelGeometry(objBoardChangesIn.NonPlatedHoles, lngCurrentAssyAlignment, strFeatureName, rgbRed, rgbGreen, rgbBlue, rgbTrans, strSketchPlaneName)
            objSWModel.EditAssembly()
            blnChanged = True
        End If

        ' Each changed route keep-in not marked Deleted is modelled as a new feature. Deleted ones
        ' had their features removed in the walk and get none back.
        For i = 0 To objBoardChangesIn.nRouteKeepIns - 1
            If (itemToUpdate = "" Or itemToUpdate = "RI") AndAlso objBoardChangesIn.RouteKeepIns(i).Changed <> clsInstance.InstanceChanged.Deleted Then
                swComp.Select(False)
                objSWModel.EditPart2(True, True, editStatus)
                objSWModel.ClearSelection2(True)
                ' The item's name goes into the feature name. That is what lets a later walk find
                ' this feature by the item's name.
                strFeatureName = GetFeatureName(clsBaseComponent.ComponentType.RouteKeepIn, sFeatureTree, objBoardChangesIn.RouteKeepIns(i).Name)
                clsOptions.Instance.GetGeometryColour(False, clsBaseComponent.ComponentType.RouteKeepIn, rgbRed, rgbGreen, rgbBlue, rgbTrans)
                ModelGeometry(objBoardChangesIn.RouteKeepIns(i), lngCurrentAssyAlignment, strFeatureName, rgbRed, rgbGreen, rgbBlue, rgbTrans, strSketchPlaneName)
                objSWModel.EditAssembly()
                blnChanged = True
            End If
        Next

        ' Each changed component group not marked Deleted gets a new feature named after the
        ' group.
        For i = 0 To objBoardChangesIn.nCompGroups - 1
            If (itemToUpdate = "" Or itemToUpdate = "CG") AndAlso objBoardChangesIn.CompGroups(i).Changed <> clsInstance.InstanceChanged.Deleted Then
                swComp.Select(False)
                objSWModel.EditPart2(True, True, editStatus)
                objSWModel.ClearSelection2(True)
                strFeatureName = GetFeatureName(clsBaseComponent.ComponentType.CompGroup, sFeatureTree, objBoardChangesIn.CompGroups(i).Name)
                clsOptions.Instance.GetGeometryColour(False, clsBaseComponent.ComponentType.CompGroup, rgbRed, rgbGreen, rgbBlue, rgbTrans)
                ModelGeometry(objBoardChangesIn.CompGroups(i), lngCurrentAssyAlignment, strFeatureName, rgbRed, rgbGreen, rgbBlue, rgbTrans, strSketchPlaneName)
                objSWModel.EditAssembly()
                blnChanged = True
            End If
        Next

        ' Component keep-ins, filter code "CI", are rebuilt one feature per changed item.
        For i = 0 To objBoardChangesIn.nCompKeepIns - 1
            If (itemToUpdate = "" Or itemToUpdate = "CI") AndAlso objBoardChangesIn.CompKeepIns(i).Changed <> clsInstance.InstanceChanged.Deleted Then
                swComp.Select(False)
                objSWModel.EditPart2(True, True, editStatus)
                objSWModel.ClearSelection2(True)
                strFeatureName = GetFeatureName(clsBaseComponent.ComponentType.CompKeepIn, sFeatureTree, objBoardChangesIn.CompKeepIns(i).Name)
                clsOptions.Instance.GetGeometryColour(False, clsBaseComponent.ComponentType.CompKeepIn, rgbRed, rgbGreen, rgbBlue, rgbTrans)
                ModelGeometry(objBoardChangesIn.CompKeepIns(i), lngCurrentAssyAlignment, strFeatureName, rgbRed, rgbGreen, rgbBlue, rgbTrans, strSketchPlaneName)
                objSWModel.EditAssembly()
                blnChanged = True
            End If
        Next

        ' Component keep-outs, filter code "CK", are rebuilt one feature per changed item.
        For i = 0 To objBoardChangesIn.nCompKeepOuts - 1
            If (itemToUpdate = "" Or itemToUpdate = "CK") AndAlso objBoardChangesIn.CompKeepOuts(i).Changed <> clsInstance.InstanceChanged.Deleted Then
                swComp.Select(False)
                objSWModel.EditPart2(True, True, editStatus)
                objSWModel.ClearSelection2(True)
                strFeatureName = GetFeatureName(clsBaseComponent.ComponentType.CompKeepOut, sFeatureTree, objBoardChangesIn.CompKeepOuts(i).Name)
                clsOptions.Instance.GetGeometryColour(False, clsBaseComponent.ComponentType.CompKeepOut, rgbRed, rgbGreen, rgbBlue, rgbTrans)
                ModelGeometry(objBoardChangesIn.CompKeepOuts(i), lngCurrentAssyAlignment, strFeatureName, rgbRed, rgbGreen, rgbBlue, rgbTrans, strSketchPlaneName)
                objSWModel.EditAssembly()
                blnChanged = True
            End If
        Next

        ' Hole keep-outs, filter code "HK", are rebuilt one feature per changed item.
        For i = 0 To objBoardChangesIn.nHoleKeepOuts - 1
            If (itemToUpdate = "" Or itemToUpdate = "HK") AndAlso objBoardChangesIn.HoleKeepOuts(i).Changed <> clsInstance.InstanceChanged.Deleted Then
                swComp.Select(False)
                objSWModel.EditPart2(True, True, editStatus)
                objSWModel.ClearSelection2(True)
                strFeatureName = GetFeatureName(clsBaseComponent.ComponentType.HoleKeepOut, sFeatureTree, objBoardChangesIn.HoleKeepOuts(i).Name)
                clsOptions.Instance.GetGeometryColour(False, clsBaseComponent.ComponentType.HoleKeepOut, rgbRed, rgbGreen, rgbBlue, rgbTrans)
                ModelGeometry(objBoardChangesIn.HoleKeepOuts(i), lngCurrentAssyAlignment, strFeatureName, rgbRed, rgbGreen, rgbBlue, rgbTrans, strSketchPlaneName)
                objSWModel.EditAssembly()
                blnChanged = True
            End If
        Next

        ' Other outlines, filter code "OO", are rebuilt one feature per changed item.
        For i = 0 To objBoardChangesIn.nOtherOutlines - 1
            If (itemToUpdate = "" Or itemToUpdate = "OO") AndAlso objBoardChangesIn.OtherOutlines(i).Changed <> clsInstance.InstanceChanged.Deleted Then
                swComp.Select(False)
                objSWModel.EditPart2(True, True, editStatus)
                objSWModel.ClearSelection2(True)
                strFeatureName = GetFeatureName(clsBaseComponent.ComponentType.OtherOutline, sFeatureTree, objBoardChangesIn.OtherOutlines(i).Name)
                clsOptions.Instance.GetGeometryColour(False, clsBaseComponent.ComponentType.OtherOutline, rgbRed, rgbGreen, rgbBlue, rgbTrans)
                ModelGeometry(objBoardChangesIn.OtherOutlines(i), lngCurrentAssyAlignment, strFeatureName, rgbRed, rgbGreen, rgbBlue, rgbTrans, strSketchPlaneName)
                objSWModel.EditAssembly()
                blnChanged = True
            End If
        Next

        ' Route keep-outs, filter code "RK", are rebuilt one feature per changed item.
        For i = 0 To objBoardChangesIn.nRouteKeepOuts - 1
            If (itemToUpdate = "" Or itemToUpdate = "RK") AndAlso objBoardChangesIn.RouteKeepOuts(i).Changed <> clsInstance.InstanceChanged.Deleted Then
                swComp.Select(False)
                objSWModel.EditPart2(True, True, editStatus)
                objSWModel.ClearSelection2(True)
                strFeatureName = GetFeatureName(clsBaseComponent.ComponentType.RouteKeepOut, sFeatureTree, objBoardChangesIn.RouteKeepOuts(i).Name)
                clsOptions.Instance.GetGeometryColour(False, clsBaseComponent.ComponentType.RouteKeepOut, rgbRed, rgbGreen, rgbBlue, rgbTrans)
                ModelGeometry(objBoardChangesIn.RouteKeepOuts(i), lngCurrentAssyAlignment, strFeatureName, rgbRed, rgbGreen, rgbBlue, rgbTrans, strSketchPlaneName)
                objSWModel.EditAssembly()
                blnChanged = True
            End If
        Next

        ' Silk keep-outs, filter code "SK", are rebuilt one feature per changed item.
        For i = 0 To objBoardChangesIn.nSilkKeepOuts - 1
            If (itemToUpdate = "" Or itemToUpdate = "SK") AndAlso objBoardChangesIn.SilkKeepOuts(i).Changed <> clsInstance.InstanceChanged.Deleted Then
                swComp.Select(False)
                objSWModel.EditPart2(True, True, editStatus)
                objSWModel.ClearSelection2(True)
                strFeatureName = GetFeatureName(clsBaseComponent.ComponentType.SilkKeepOut, sFeatureTree, objBoardChangesIn.SilkKeepOuts(i).Name)
                clsOptions.Instance.GetGeometryColour(False, clsBaseComponent.ComponentType.SilkKeepOut, rgbRed, rgbGreen, rgbBlue, rgbTrans)
                ModelGeometry(objBoardChangesIn.SilkKeepOuts(i), lngCurrentAssyAlignment, strFeatureName, rgbRed, rgbGreen, rgbBlue, rgbTrans, strSketchPlaneName)
                objSWModel.EditAssembly()
                blnChanged = True
            End If
        Next

        ' Test point keep-outs come from the nTestPKeepOuts list under filter code "PK" and are
        ' coloured as TestPointKeepOut.
        For i = 0 To objBoardChangesIn.nTestPKeepOuts - 1
            If (itemToUpdate = "" Or itemToUpdate = "PK") AndAlso objBoardChangesIn.TestPKeepOuts(i).Changed <> clsInstance.InstanceChanged.Deleted Then
                swComp.Select(False)
                objSWModel.EditPart2(True, True, editStatus)
                objSWModel.ClearSelection2(True)
                strFeatureName = GetFeatureName(clsBaseComponent.ComponentType.TestPointKeepOut, sFeatureTree, objBoardChangesIn.TestPKeepOuts(i).Name)
                clsOptions.Instance.GetGeometryColour(False, clsBaseComponent.ComponentType.TestPointKeepOut, rgbRed, rgbGreen, rgbBlue, rgbTrans)
                ModelGeometry(objBoardChangesIn.TestPKeepOuts(i), lngCurrentAssyAlignment, strFeatureName, rgbRed, rgbGreen, rgbBlue, rgbTrans, strSketchPlaneName)
                objSWModel.EditAssembly()
                blnChanged = True
            End If
        Next

        ' Trace keep-outs, filter code "TK", are rebuilt one feature per changed item.
        For i = 0 To objBoardChangesIn.nTraceKeepOuts - 1
            If (itemToUpdate = "" Or itemToUpdate = "TK") AndAlso objBoardChangesIn.TraceKeepOuts(i).Changed <> clsInstance.InstanceChanged.Deleted Then
                swComp.Select(False)
                objSWModel.EditPart2(True, True, editStatus)
                objSWModel.ClearSelection2(True)
                strFeatureName = GetFeatureName(clsBaseComponent.ComponentType.TraceKeepOut, sFeatureTree, objBoardChangesIn.TraceKeepOuts(i).Name)
                clsOptions.Instance.GetGeometryColour(False, clsBaseComponent.ComponentType.TraceKeepOut, rgbRed, rgbGreen, rgbBlue, rgbTrans)
                ModelGeometry(objBoardChangesIn.TraceKeepOuts(i), lngCurrentAssyAlignment, strFeatureName, rgbRed, rgbGreen, rgbBlue, rgbTrans, strSketchPlaneName)
                objSWModel.EditAssembly()
                blnChanged = True
            End If
        Next

        ' Via keep-outs, filter code "VK", are rebuilt one feature per changed item.
        For i = 0 To objBoardChangesIn.nViaKeepOuts - 1
            If (itemToUpdate = "" Or itemToUpdate = "VK") AndAlso objBoardChangesIn.ViaKeepOuts(i).Changed <> clsInstance.InstanceChanged.Deleted Then
                swComp.Select(False)
                objSWModel.EditPart2(True, True, editStatus)
                objSWModel.ClearSelection2(True)
                strFeatureName = GetFeatureName(clsBaseComponent.ComponentType.ViaKeepOut, sFeatureTree, objBoardChangesIn.ViaKeepOuts(i).Name)
                clsOptions.Instance.GetGeometryColour(False, clsBaseComponent.ComponentType.ViaKeepOut, rgbRed, rgbGreen, rgbBlue, rgbTrans)
                ModelGeometry(objBoardChangesIn.ViaKeepOuts(i), lngCurrentAssyAlignment, strFeatureName, rgbRed, rgbGreen, rgbBlue, rgbTrans, strSketchPlaneName)
                objSWModel.EditAssembly()
                blnChanged = True
            End If
        Next

        ' Soldermask keep-outs, filter code "SM", are the last kind rebuilt before notifications
        ' resume.
        For i = 0 To objBoardChangesIn.nSoldermaskKeepOuts - 1
            If (itemToUpdate = "" Or itemToUpdate = "SM") AndAlso objBoardChangesIn.SoldermaskKeepOuts(i).Changed <> clsInstance.InstanceChanged.Deleted Then
                swComp.Select(False)
                objSWModel.EditPart2(True, True, editStatus)
                objSWModel.ClearSelection2(True)
                strFeatureName = GetFeatureName(clsBaseComponent.ComponentType.SoldermaskKeepOut, sFeatureTree, objBoardChangesIn.SoldermaskKeepOuts(i).Name)
                clsOptions.Instance.GetGeometryColour(False, clsBaseComponent.ComponentType.SoldermaskKeepOut, rgbRed, rgbGreen, rgbBlue, rgbTrans)
                ModelGeometry(objBoardChangesIn.SoldermaskKeepOuts(i), lngCurrentAssyAlignment, strFeatureName, rgbRed, rgbGreen, rgbBlue, rgbTrans, strSketchPlaneName)
                objSWModel.EditAssembly()
                blnChanged = True
            End If
        Next

        ' Notifications were suspended before the walk, so they are resumed before the result is
        ' set.
        If Not AssyEventHandler Is Nothing Then
            AssyEventHandler.SuspendNotifications = False
        End If

        ' Reaching this point means the walk met the board outline, which also set
        ' bHasFeaturesToUpdate, so the call returns True from here.
        If blnChanged Or bHasFeaturesToUpdate Then
            UpdateBoardEntities = True
        Else
            UpdateBoardEntities = False
        End If

    End Function

    ''' <summary>
    ''' Whether a feature is the one drawn for an item: both names are the same once the kind's
    ''' feature name is taken out of them, as the export reads an item's name back from its
    ''' feature. "Keep A1" is the feature of item "A1" or "Keep A1", not of "A10".
    ''' </summary>
    Private Function IsFeatureOfItem(ByVal FeatureName As String, ByVal ItemType As clsBaseComponent.ComponentType, ByVal ItemName As String) As Boolean
        ' The kind's feature name comes from the options, so matching follows whatever name is set
        ' for that kind.
        Dim strKindName As String = clsOptions.Instance.GetCADFeatureName(ItemType)
        ' Replace with CompareMethod.Text removes the kind name in any letter case and wherever it
        ' occurs, and LTrim drops the space left in front. With the kind name "Keep", "KEEP A1"
        ' becomes "A1" and matches the item "A1". Only leading spaces are removed, so "Keep A1 "
        ' keeps its trailing space and does not match "A1".
        Return LTrim(Replace(FeatureName, strKindName, "", , , CompareMethod.Text)) = LTrim(Replace(ItemName, strKindName, "", , , CompareMethod.Text))
    End Function
#End Region

End Class
