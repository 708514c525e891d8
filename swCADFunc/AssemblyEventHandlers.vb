' Connects one open assembly to a CircuitWorks tab in its FeatureManager pane and keeps that tab's
' tree in step with the model. Item-added and regeneration notifications mark the tree dirty and
' ask for a rebuild. A rebuild only runs while the tab is visible or when forced, and it exports
' the assembly into objRevisions. Tree events then read objRevisions with 1-based component and
' instance numbers to select, zoom to and update the matching SolidWorks components, while
' SolidWorks selections are mapped back to tree nodes. TreeBusy, TreeDirty, TreeVisible and
' SuspendNotifications are the shared flags that order these paths and keep them from re-entering
' each other.
Imports System.Reflection

Public Partial Class AssemblyEventHandler
    Inherits DocumentEventHandler

    ''' <summary>
    ''' Set by Init to the same model as iDocument; the selection manager and the view-only check go
    ''' through this typed reference.
    ''' </summary>
    Private WithEvents iAssembly As SolidWorks.Interop.sldworks.AssemblyDoc

    ''' <summary>
    ''' Tab created by AddFeatureMgrTab; its activate and deactivate notifications drive
    ''' TreeVisible.
    ''' </summary>
    Private WithEvents objSWFeatMgrTab As SolidWorks.Interop.sldworks.FeatMgrView

    ''' <summary>
    ''' Result of the last assembly export. It stays Nothing until a rebuild runs the export, and
    ''' the tree handlers index into it directly, so a rebuild must have run first.
    ''' </summary>
    Public objRevisions As cwUDTDEF.clsECADRevisions


    ''' <summary>
    ''' Tree control hosted in the tab; being WithEvents lets the Handles clauses below receive its
    ''' events.
    ''' </summary>
    Private WithEvents objCWTree As cwUDTTree.ctlUDTTree
    ''' <summary>
    ''' While True, NewSelectionNotify ignores selection changes; UpdateSWProperties sets it around
    ''' calls that change the selection themselves.
    ''' </summary>
    Public SuspendNotifications As Boolean = False
    ''' <summary>
    ''' Starts True so the first time the tab is shown a rebuild happens.
    ''' </summary>
    Public TreeDirty As Boolean = True
    ''' <summary>
    ''' Re-entry guard for RebuildCWFMTree.
    ''' </summary>
    Private TreeBusy As Boolean = False
    ''' <summary>
    ''' While False, rebuild requests from notifications only leave TreeDirty set until the tab is
    ''' activated.
    ''' </summary>
    Private TreeVisible As Boolean = False

    ''' <summary>
    ''' Stores the add-in, the typed assembly, the base-class document and the application before
    ''' creating the tab, because AddFeatureMgrTab reads iDocument.
    ''' </summary>
    Public Overrides Function Init(ByVal sw As SolidWorks.Interop.sldworks.SldWorks, ByVal addin As clsSWFunc, ByVal model As SolidWorks.Interop.sldworks.ModelDoc2) As Boolean
        userAddin = addin
        iAssembly = model
        iDocument = iAssembly
        iSwApp = sw

        AddFeatureMgrTab()

    End Function
    ''' <summary>
    ''' When the assembly closes, tears down the add-in's export and tree wizards, then detaches
    ''' this handler's events.
    ''' </summary>
    Public Function AssemblyDoc_DestroyNotify() As Integer
        userAddin.RemoveExportWizard()
        userAddin.RemoveUDTTreeWizard()

        DetachEventHandlers()

        Return 0

    End Function
    Public Function AssemblyDoc_NewSelectionNotify() As Integer
        ' Skipped while SuspendNotifications is set, so selection changes made by
        ' UpdateSWProperties are not fed back to the task pane.
        If SuspendNotifications = False Then

            Dim swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr = iAssembly.SelectionManager
            Dim numObjects As Long = swSelMgr.GetSelectedObjectCount()

            Dim ii As Long
            ' SelectionMgr indices start at 1, so the loop runs from 1 to the count; an empty
            ' selection gives zero passes.
            For ii = 1 To numObjects
                Dim nSelType As Long = swSelMgr.GetSelectedObjectType2(ii)

                Dim swSelObject = swSelMgr.GetSelectedObject5(ii)
                userAddin.AddSelectionToTaskPane(swSelObject, nSelType)


            Next ii
            ' After feeding the task pane, maps the SolidWorks selection to a tree node without
            ' opening the properties form.
            ShowSelItemProperties(False)

        End If

        Return 0

    End Function


    Private Function AssemblyDoc_AddItemNotify(ByVal EntityType As Integer, ByVal itemName As String) As Integer

        ' Ignored while a rebuild is running. Otherwise it marks the tree stale and asks for a
        ' rebuild, which does work only if the tab is visible.
        If Not TreeBusy Then

            TreeDirty = True
            RebuildCWFMTree(False)

        End If

        Return 0

    End Function

    Private Function AssemblyDoc_RegenPostNotify() As Integer

        ' Same deferred rebuild as AssemblyDoc_AddItemNotify, after each regeneration.
        If Not TreeBusy Then

            TreeDirty = True
            RebuildCWFMTree(False)

        End If

        Return 0
    End Function

    Private Function AssemblyDoc_FileSaveAsNotify(ByVal FileName As String) As Integer

        Dim strOrigFile As String = ""

        'EDMD handling (3X files only)
        'Update the parent path for the current part.  This might have changed from an old 2003 path to a new 2014+ path.
        If Not iDocument Is Nothing Then
            ' An empty configuration name reads the file-level custom properties.
            Dim iSWCustPropMgr As SolidWorks.Interop.sldworks.CustomPropertyManager = iDocument.Extension.CustomPropertyManager("")
            ' When Get3 returns True, strOrigFile holds the CW_SourceFile value, which serves as
            ' the old link path.
            If iSWCustPropMgr.Get3("CW_SourceFile", True, strOrigFile, "") Then

                'The part is linked to an ECAD source.  Update the link with the new path
                If (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project = 0) Then
                    ' Used when UseNewIDX3Project is 0. Otherwise the partner name picks MENTOR or
                    ' CADENCE below, and any other name leaves the link as it was. Each call gets
                    ' the original source path and the new save-as path.
                    EDMD.EDMDMain.SetExternalLocation(strOrigFile, FileName, True, cwOPTDEF.clsOptions.Instance.GetEDMDDecimalDelimiter())

                ElseIf (cwOPTDEF.clsOptions.Instance.NewIDX3ECADPARTNER = "MENTOR") Then

                    EDMD3X.EDMDMain.SetExternalLocation2(strOrigFile, FileName, True, cwOPTDEF.clsOptions.Instance.GetEDMDDecimalDelimiter())

                ElseIf (cwOPTDEF.clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE") Then

                    LORRELIO.EDMDMain.SetExternalLocation2(strOrigFile, FileName, True, cwOPTDEF.clsOptions.Instance.GetEDMDDecimalDelimiter())
                End If
            End If
        End If

    End Function

    Public Function HasTreeBeenBuilt() As Boolean

        ' objRevisions is only assigned by the export inside RebuildCWFMTree, so a non-Nothing
        ' value means an export has run at least once.
        If objRevisions Is Nothing Then
            HasTreeBeenBuilt = False
        Else
            HasTreeBeenBuilt = True
        End If

    End Function
    
    Private Function AddFeatureMgrTab() As Boolean
        Dim theIcons As SolidWorksTools.File.BitmapHandler = New SolidWorksTools.File.BitmapHandler
        Dim thisAssembly As Assembly
        Try
            thisAssembly = Assembly.GetAssembly(Me.GetType())

            ' Indices 0 to 2 hold small, medium and large icon files, built from resource names
            ' that embed the current DPI icon sizes.
            Dim bitmaps(2) As String
            bitmaps(0) = theIcons.CreateFileFromResourceBitmap("swCADFunc.FeatureManager_" & cwDPIHelper.clsCWDPIHelper.Instance().SmallIconSize.ToString & ".png", thisAssembly)
            bitmaps(1) = theIcons.CreateFileFromResourceBitmap("swCADFunc.FeatureManager_" & cwDPIHelper.clsCWDPIHelper.Instance().MediumIconSize.ToString & ".png", thisAssembly)
            bitmaps(2) = theIcons.CreateFileFromResourceBitmap("swCADFunc.FeatureManager_" & cwDPIHelper.clsCWDPIHelper.Instance().LargeIconSize.ToString & ".png", thisAssembly)

            Dim MyModelViewManager As SolidWorks.Interop.sldworks.ModelViewManager = iDocument.ModelViewManager

            ' Creates the tab from the three icons, the control's class ID string and the
            ' CircuitWorks title; the returned view is kept so its notifications reach this class.
            objSWFeatMgrTab = MyModelViewManager.CreateFeatureMgrControl4(bitmaps, "{5d68b2a1-1dce-40ce-bc87-3fb95bb094e1}", "", "CircuitWorks", 0)

            If Not objSWFeatMgrTab Is Nothing Then
                ' GetControl returns the hosted control, and assigning it to the WithEvents field
                ' binds the tree's events.
                objCWTree = objSWFeatMgrTab.GetControl
                If Not objCWTree Is Nothing Then
                    objCWTree.ShownInCW(False)
                End If
                iDocument.FeatureManagerSplitterPosition = 0.0
            End If

            AddFeatureMgrTab = True
        Catch ex As Exception
            ' Failures are reported and give a False result; the Finally still disposes the bitmap
            ' handler.
            System.Windows.Forms.MessageBox.Show("Error adding CircuitWorks Feature Manager:   " + ex.ToString, "CircuitWorks", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            AddFeatureMgrTab = False
        Finally
            thisAssembly = Nothing
            theIcons.Dispose()
        End Try

    End Function

    Private Function objSWFeatMgrTab_ActivateNotify(ByRef View As Object) As Integer
        '201905 Open Assy and part at same time very slow: tree built with temp directory
        ActivateSWFeatureTree()
        objSWFeatMgrTab_ActivateNotify = 0

    End Function

    Public Sub ActivateSWFeatureTree()
        ' Showing the tab marks it visible and rebuilds only if a change arrived while it was
        ' hidden.
        TreeVisible = True
        If TreeDirty And Not TreeBusy Then
            RebuildCWFMTree(False)
        End If
    End Sub

    ''' <summary>
    ''' Returns whether the export reported additional components to re-export. It gives False when
    ''' busy, when the pass is skipped or when the pass fails.
    ''' </summary>
    Public Function RebuildCWFMTree(ByVal ForceRebuild As Boolean) As Boolean
        '20190909
        Dim ReExportAdditionalComponents As Boolean

        Dim objHolesList As New cwUDTDEF.clsHolesList

        ' Nested or overlapping calls return False at once instead of starting a second export.
        If TreeBusy Then
            RebuildCWFMTree = False
            Exit Function
        Else
            TreeBusy = True
        End If

        Try
            ' In VB, And binds tighter than Or, so this reads (TreeVisible And TreeDirty) Or
            ' ForceRebuild, and a forced rebuild ignores both flags.
            If TreeVisible And TreeDirty Or ForceRebuild Then
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                If Not objCWTree Is Nothing Then
                    objCWTree.Refresh()
                End If

                ' Makes this assembly the add-in's active document before exporting it.
                clsSWFunc.Instance.SetActiveDoc(iAssembly)
                If iAssembly.IsOpenedViewOnly Then
                    MessageBox.Show(cwLanguage.clsLanguage.langStr(1389), "CircuitWorks", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else

                    Dim ComponentAlignment As Byte

                    'User selected parts first board
                    ComponentAlignment = clsSWFunc.Instance.GetCurrentAssyAlignment()

                    ' An alignment of 0 shows the export wizard. If the wizard fails, the tree
                    ' stays dirty, and TreeBusy is cleared here because Exit Function skips the
                    ' reset after the Try. ComponentAlignment was read before the wizard, so even
                    ' a successful wizard gives no export on this pass.
                    If ComponentAlignment = 0 Then
                        If Not clsSWFunc.Instance.ShowExportWizard(True, False) Then
                            TreeDirty = True
                            TreeBusy = False
                            MessageBox.Show(cwLanguage.clsLanguage.langStr(1390), "CircuitWorks", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Function
                        End If
                    End If


                    If ComponentAlignment > 0 Then
                        '20190923
                        Dim addOnExport As Boolean
                        ' AddOnExport is switched off only for this export and restored in the
                        ' Finally, so an exception cannot leave the option changed.
                        addOnExport = cwOPTDEF.clsOptions.Instance.AddOnExport
                        cwOPTDEF.clsOptions.Instance.AddOnExport = False

                        Try
                            ' ReExportAdditionalComponents starts False and can only change
                            ' through this call, so this call decides both the library marking
                            ' below and the return value.
                            objRevisions = clsSWFunc.Instance.ExportAssembly(ReExportAdditionalComponents, True, True)
                        Finally
                            cwOPTDEF.clsOptions.Instance.AddOnExport = addOnExport
                        End Try


                        If ReExportAdditionalComponents Then
                            ' Library flags are set on the board 0 components before the tree
                            ' shows the new data.
                            MarkLibraryComponents(objRevisions.objECAD)

                            If Not objCWTree Is Nothing Then
                                objCWTree.ShowData(objRevisions, 2, False)
                            End If
                        End If

                        ' Reached only after an export, so a view-only document or a zero
                        ' alignment leaves the tree dirty.
                        TreeDirty = False

                    End If

                End If

            End If

        Catch ex As Exception
            'Catch 20-748,define 5-242
            Windows.Forms.MessageBox.Show("Error enabling CircuitWorks Feature Manager: " + ex.ToString, "CircuitWorks", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            '20190921
            If Not IsNothing(objCWTree) Then
                ' The Finally hides the tree's wait picture and resets the cursor whether the pass
                ' succeeded, was skipped, exited early or threw.
                objCWTree.showHidePicWaitOnTreeView(False)
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try

        ' Not reached on the wizard-failure exit, which resets TreeBusy itself.
        TreeBusy = False

        RebuildCWFMTree = ReExportAdditionalComponents

    End Function

    ''' <summary>
    ''' Checks each component of the first board against the library. Zero components gives True,
    ''' and any exception, such as a missing board 0, gives False.
    ''' </summary>
    Private Function MarkLibraryComponents(ByRef objECADin As cwUDTDEF.clsUDTDEF) As Boolean
        Try
            For ii As Integer = 0 To objECADin.Boards(0).nComponents - 1
                belbeLor.clsLibrary.Instance().IsComponentInLibrary(objECADin.Boards(0).Components(ii), False, True, False, False, False)
            Next

            MarkLibraryComponents = True
        Catch ex As Exception
            MarkLibraryComponents = False
        End Try
    End Function

    Private Function objSWFeatMgrTab_DeactivateNotify(ByRef View As Object) As Integer

        ' From here on, dirty notifications only set TreeDirty until the tab is activated again.
        TreeVisible = False
        objSWFeatMgrTab_DeactivateNotify = 0

    End Function

    Private Sub objCWTree_BuildinCAD() Handles objCWTree.BuildinCAD
        Dim swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr = iAssembly.SelectionManager
        Dim swItem = swSelMgr.GetSelectedObject5(1)

        ' Only the first selected item is used. Its owning component's model file is opened, and
        ' nothing happens when the item is not in a component or the component has no model
        ' document.
        Dim swSelComp As SolidWorks.Interop.sldworks.Component2 = swSelMgr.GetSelectedObjectsComponent2(1)

        If Not swSelComp Is Nothing Then
            Dim swSelCompModDoc As SolidWorks.Interop.sldworks.ModelDoc2
            swSelCompModDoc = swSelComp.GetModelDoc()

            If Not swSelCompModDoc Is Nothing Then
                clsSWFunc.Instance.OpenCADPart(swSelCompModDoc.GetPathName, "")
            End If

        End If

    End Sub

    Private Sub objCWTree_NodeChanged(Rev As Integer, Node As String, Cpt As Integer, Inst As Integer) Handles objCWTree.NodeChanged

        ' Tree edits are pushed to the SolidWorks components, with the tree refreshed afterwards.
        UpdateSWProperties(Node, Cpt, Inst, True)

    End Sub
    Private Sub ctlUDTTree_UpdateRefDes() Handles objCWTree.UpdateRefDes

        ' Component nodes are refreshed only while the control still exists.
        If Not objCWTree.IsDisposed Then
            objCWTree.RefreshTree("CO", True, True)
        End If

        'Added 20200701. These toolbar selection updates need to be processed if there is a selection
        If objRevisions.nSelectedItems > 0 Then
            Me.userAddin.ShowProperties(objRevisions, False)
        End If

        'updating refdes requires modifications of sw components.  Must be in main thread
        If objCWTree.RefDesPairList.Count > 0 Then
            ' The pairs are cleared after being applied, so the next event does not apply them
            ' again.
            Me.userAddin.UpdateComponentRefDes(objRevisions, objCWTree.RefDesPairList)
            objCWTree.RefDesPairList.Clear()
        End If

    End Sub

    Private Sub objCWTree_NodeSelected() Handles objCWTree.NodeSelected
        'Set the current selection to be equal to the selected tree node.

        Dim cRevisionIn As String = ""
        Dim nCptIn As Integer = -1
        Dim nInstIn As Integer = -1
        Dim sNode As String = ""

        ' Only the first selected tree item is used, with 1-based numbers that ZoomSelected
        ' converts. This handler passes Zoom False, whereas objCWTree_ZoomSelected passes True.
        cRevisionIn = objRevisions.selectedItems(0).revisionID
        sNode = objRevisions.selectedItems(0).nodeType
        nCptIn = objRevisions.selectedItems(0).cptID
        nInstIn = objRevisions.selectedItems(0).instID

        Me.ZoomSelected(sNode, nCptIn, nInstIn, False)
        Me.userAddin.ShowProperties(objRevisions, False)

    End Sub

    Private Sub objCWTree_Properties() Handles objCWTree.Properties
        Me.userAddin.ShowProperties(objRevisions, True)
    End Sub

    Private Sub objCWTree_ZoomExtents() Handles objCWTree.ZoomExtents
        clsSWFunc.Instance.ZoomExtents()
    End Sub


    Private Sub objCWTree_ZoomSelected() Handles objCWTree.ZoomSelected
        'Set the current selection to be equal to the selected tree node.

        Dim cRevisionIn As String = ""
        Dim nCptIn As Integer = -1
        Dim nInstIn As Integer = -1
        Dim sNode As String = ""

        ' Same lookup as objCWTree_NodeSelected, but with Zoom True and without refreshing the
        ' properties display.
        cRevisionIn = objRevisions.selectedItems(0).revisionID
        sNode = objRevisions.selectedItems(0).nodeType
        nCptIn = objRevisions.selectedItems(0).cptID
        nInstIn = objRevisions.selectedItems(0).instID

        Me.ZoomSelected(sNode, nCptIn, nInstIn, True)

    End Sub
    Public Sub ShowSelItemProperties(ByVal ShowForm As Boolean)
        Dim sCADID As String = ""
        Dim sIndex As String = ""
        Try
            'User selected components in SW.  Search and select the component in the tree.
            If objRevisions Is Nothing Then
                ' With no export yet, only a request that shows the form forces a rebuild; plain
                ' selections never start an export.
                If ShowForm Then
                    RebuildCWFMTree(True)
                End If

            End If

            Dim sSWName As String = ""
            Dim sPartNumber As String = ""
            Dim sRefDes As String = ""

            If clsSWFunc.Instance.GetSelectedItemProperties(sSWName, sPartNumber, sRefDes, sIndex, sCADID) Then
                If sIndex = "" And sCADID <> "" Then
                    ' When only the CAD feature name is known, a search over objRevisions recovers
                    ' the 0-based index.
                    sIndex = IDfromCADID(sCADID)

                End If
                If sIndex <> "" Then
                    ' sIndex holds type, component and instance, with 0-based numbers. The tree
                    ' tag prefixes 1 and uses 1-based numbers, so "CO,2,5" becomes "1,CO,3,6". The
                    ' parts convert to Integer implicitly, and a malformed index throws into the
                    ' empty Catch.
                    Dim objStrings() As String = Split(sIndex, ",")
                    Dim sCpt As String = objStrings(0)
                    Dim nCpt As Integer = objStrings(1)
                    Dim nInst As Integer = objStrings(2)

                    If Not objCWTree Is Nothing Then
                        objCWTree.FindNodeByTag("1," & sCpt & "," & (nCpt + 1) & "," & (nInst + 1))
                    End If
                    userAddin.ShowProperties(objRevisions, ShowForm)
                End If
            End If
        Catch
        End Try
    End Sub

    Private Function IDfromCADID(ByVal SWNameIn As String) As String

        'This is too slow to use during selection, but it is good to mark the library

        If Not objRevisions Is Nothing Then
            ' Linear search over every instance of board 0, where the first instance whose
            ' associated feature name matches wins. For example, the second instance of the first
            ' component gives "CO,0,1". No match, or no export yet, gives an empty string.
            For ii As Integer = 0 To objRevisions.objECAD.Boards(0).nComponents - 1
                For jj As Integer = 0 To objRevisions.objECAD.Boards(0).Components(ii).nInstances - 1
                    If (objRevisions.objECAD.Boards(0).Components(ii).Instances(jj).AssociatedCADFeature = SWNameIn) Then
                        IDfromCADID = "CO," & ii & "," & jj
                        Exit Function
                    End If

                Next
            Next
        End If

        IDfromCADID = ""
    End Function

    Public Sub UpdateSWProperties(ByVal NodeIn As String, ByVal CptNoIn As Integer, ByVal InstNoIn As Integer, ByVal RefreshCWTree As Boolean)

        'Called from the SolidWorks tree or from CWTree
        Try
            '201810 After changing 1 instance to DNI, then add to selection set, some instance are missing
            If NodeIn = "CO" Then
                Dim sPartName As String
                Dim sPartNumber As String
                Dim bRC As Boolean

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                ' CptNoIn and InstNoIn are 1-based tree numbers. With an instance given, only its
                ' RefDes is written, addressed in 0-based "CO,c,i" form: CptNoIn 3 and InstNoIn 2
                ' read Components(2).Instances(1) and pass "CO,2,1".
                If InstNoIn > 0 Then
                    'Update the RefDes of a component instance
                    sPartName = objRevisions.objECAD.Boards(0).Components(CptNoIn - 1).Instances(InstNoIn - 1).RefDes

                    Dim sSWComp As String = ("CO," & (CptNoIn - 1) & "," & (InstNoIn - 1))
                    bRC = clsSWFunc.Instance.SetSelectedItemProperties("", "", sPartName, sSWComp)

                Else
                    'Update the properties of a whole component
                    sPartName = objRevisions.objECAD.Boards(0).Components(CptNoIn - 1).Name
                    sPartNumber = objRevisions.objECAD.Boards(0).Components(CptNoIn - 1).PartNumber

                    ' A whole-component update selects the component through its first instance's
                    ' feature, then writes the name and part number to that selection.
                    Dim FeatureName As String = objRevisions.objECAD.Boards(0).Components(CptNoIn - 1).Instances(0).AssociatedCADFeature
                    Dim OnTop As Boolean = objRevisions.objECAD.Boards(0).Components(CptNoIn - 1).Instances(0).OnTop

                    ' Selection notifications are suspended while ZoomByName changes the
                    ' selection, and the Finally restores them even if a call throws.
                    SuspendNotifications = True '20160923
                    Try
                        bRC = clsSWFunc.Instance.ZoomByName(FeatureName, OnTop, True)  'This clears the selection
                        bRC = clsSWFunc.Instance.SetSelectedItemProperties(sPartName, sPartNumber, "", "")
                    Finally
                        SuspendNotifications = False    '20160923
                    End Try
                End If

                ' The tree is refreshed only on success and only when requested; NodeChanged
                ' passes True.
                If bRC Then
                    If RefreshCWTree Then
                        objCWTree.RefreshTree("CO", True, True)
                    End If
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Else
                    'This error might happen when the SW component was saved with a different HUID compared to the corresponding tree node, because of using different logic.
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    MessageBox.Show(cwLanguage.clsLanguage.langStr(502, "CircuitWorks"), "CircuitWorks", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

            End If
        Catch
        End Try

    End Sub

    Public Sub ZoomSelected(ByVal Node As String, ByVal Cpt As Integer, ByVal Inst As Integer, Optional ByVal Zoom As Boolean = True)

        Try
            Dim res As Boolean
            Dim sFeature As String
            'Zoom on the selected item.
            'If the item source is the tree then it must pass the name
            'If the item source is SW Properties, then it will pass the Cpt and Inst.

            Select Case Node
                ' Only component nodes are handled; other node types do nothing.
                Case "CO"

                    ' Cpt and Inst are 1-based, and a zero in either clears the component
                    ' selection instead. ZoomByName receives Not Zoom as its third argument.
                    If Cpt > 0 And Inst > 0 Then
                        sFeature = objRevisions.objECAD.Boards(0).Components(Cpt - 1).Instances(Inst - 1).AssociatedCADFeature
                        Dim bOnTop As Boolean = objRevisions.objECAD.Boards(0).Components(Cpt - 1).Instances(Inst - 1).OnTop
                        res = clsSWFunc.Instance.ZoomByName(sFeature, bOnTop, Not Zoom)
                        If Not res Then
                            ' A failed call shows a message built with the feature name.
                            System.Windows.Forms.MessageBox.Show(cwLanguage.clsLanguage.langStr(506, sFeature), "CircuitWorks", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                        End If

                    Else
                        clsSWFunc.Instance.ClearComponentSelection()

                    End If

            End Select

        Catch
        End Try

    End Sub

End Class
