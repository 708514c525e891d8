Imports DevComponents.DotNetBar
Imports cwMRU
Imports System.Runtime.InteropServices
Imports cwDPIHelper
Imports System.Text.RegularExpressions
Imports cwLanguage.clsLanguage
Imports System.ComponentModel
Imports System.IO
Imports cwUDTDEF
Imports cwOPTDEF
Imports swCADFunc
Imports belbeLor

Partial Public Class frmCWMain
    Inherits Office2007RibbonForm

#Region "File Functions"

    Private Sub btnOpen_Click(sender As System.Object, e As System.EventArgs) Handles btnOpen.Click

        OpenECADFile("")

    End Sub

    ''' <summary>
    ''' Each MRU button's Tag is an index into the MRU list, not a path.
    ''' </summary>
    Private Sub btnMRU1_Click(sender As System.Object, e As System.EventArgs) Handles btnMRU1.Click

        Dim fn As String
        Dim MRUItem As String

        'First get the MRU item associated with this button. Note the button tags indicate the index of the
        'MRU item.
        MRUItem = btnMRU1.Tag

        'Then get the path corresponding to the index of the MRU item
        fn = objMRU.GetPath(MRUItem)
        ' An empty path means the entry no longer resolves, so the MRU list is refreshed
        ' without trying to open anything.
        If fn = "" Then
            'This means the corresponding file is no longer available, just remove this one from the MRU list.
            objMRU.RemoveItem(fn)
            RefreshMRU()
            Exit Sub
        End If

        If Not OpenECADFile(fn) Then
            'If the file could not be opened, this was most likely due to the user when the file was last open 
            'doing a close rather than a save. Remove it from the MRU list.
            objMRU.RemoveItem(fn)
            RefreshMRU()
        End If
    End Sub

    Private Sub btnMRU2_Click(sender As System.Object, e As System.EventArgs) Handles btnMRU2.Click

        Dim fn As String
        Dim MRUItem As String

        'First get the MRU item associated with this button. Note the button tags indicate the index of the
        'MRU item.
        MRUItem = btnMRU2.Tag

        'Then get the path corresponding to the index of the MRU item
        fn = objMRU.GetPath(MRUItem)
        If fn = "" Then
            'This means the corresponding file is no longer available, just remove this one from the MRU list.
            objMRU.RemoveItem(fn)
            RefreshMRU()
            Exit Sub
        End If

        If OpenECADFile(fn) Then
            'This file was succesfully opened. To force it to the top of the MRU list, just readd it again.
            objMRU.AddItem(fn)
        Else
            'If the file could not be opened, this was most likely due to the user when the file was last open 
            'doing a close rather than a save. Remove it from the MRU list.
            objMRU.RemoveItem(fn)
        End If
        RefreshMRU()
    End Sub

    Private Sub btnMRU3_Click(sender As System.Object, e As System.EventArgs) Handles btnMRU3.Click

        Dim fn As String
        Dim MRUItem As String

        'First get the MRU item associated with this button. Note the button tags indicate the index of the
        'MRU item.
        MRUItem = btnMRU3.Tag

        'Then get the path corresponding to the index of the MRU item
        fn = objMRU.GetPath(MRUItem)
        If fn = "" Then
            'This means the corresponding file is no longer available, just remove this one from the MRU list.
            objMRU.RemoveItem(fn)
            RefreshMRU()
            Exit Sub
        End If

        If OpenECADFile(fn) Then
            'This file was succesfully opened. To force it to the top of the MRU list, just readd it again.
            objMRU.AddItem(fn)
        Else
            'If the file could not be opened, this was most likely due to the user when the file was last open 
            'doing a close rather than a save. Remove it from the MRU list.
            objMRU.RemoveItem(fn)
        End If
        RefreshMRU()
    End Sub

    Private Sub btnMRU4_Click(sender As System.Object, e As System.EventArgs) Handles btnMRU4.Click

        Dim fn As String
        Dim MRUItem As String

        'First get the MRU item associated with this button. Note the button tags indicate the index of the
        'MRU item.
        MRUItem = btnMRU4.Tag

        'Then get the path corresponding to the index of the MRU item
        fn = objMRU.GetPath(MRUItem)
        If fn = "" Then
            'This means the corresponding file is no longer available, just remove this one from the MRU list.
            objMRU.RemoveItem(fn)
            RefreshMRU()
            Exit Sub
        End If

        If OpenECADFile(fn) Then
            'This file was succesfully opened. To force it to the top of the MRU list, just readd it again.
            objMRU.AddItem(fn)
        Else
            'If the file could not be opened, this was most likely due to the user when the file was last open 
            'doing a close rather than a save. Remove it from the MRU list.
            objMRU.RemoveItem(fn)
        End If
        RefreshMRU()
    End Sub

    Private Sub btnOpenMain_Click(sender As System.Object, e As System.EventArgs) Handles btnOpenMain.Click
        OpenECADFile("")
    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSaveMain.Click, btnSave.Click
        ' A No answer to the custom names warning cancels the save and leaves the file and
        ' dirty flag untouched.
        If IsFileContainsCustomNames() Then
            Dim result As DialogResult = MessageBox.Show(langStr(2306), Appname, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If result = DialogResult.No Then
                Exit Sub
            End If
        End If
        'Form.ActiveForm wouldn't work because there is a control with the focus at this point, which is a member of RibbonControl. 
        objChildForm.SaveECADFile(False)
        ' The caption is read from ECADFilePath after saving, so it matches the path the file
        ' was saved to.
        objChildForm.FormCaption = Path.GetFileName(objRevisions.ECADFilePath)

        'For some reason resetting the dirty flag in frmCWChild.SaveECADFile doesn't work...
        objChildForm.ResetDirtyFlag()
    End Sub

    Private Sub btnSaveAs_Click(sender As System.Object, e As System.EventArgs) Handles btnSaveAs.Click
        If IsFileContainsCustomNames() Then
            Dim result As DialogResult = MessageBox.Show(langStr(2306), Appname, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If result = DialogResult.No Then
                Exit Sub
            End If
        End If
        'Form.ActiveForm wouldn't work here because this part of the form is an MDI container.
        ' After a Save As that wrote the file, closing compares against the saved board (as after Save).
        If objChildForm.SaveECADFile(True) Then objChildForm.ResetDirtyFlag()
        ' After Save As this shows the newly chosen file name.
        objChildForm.FormCaption = Path.GetFileName(objRevisions.ECADFilePath)
    End Sub

#End Region

#Region "Print"

    Private Sub btnPageSetup_Click(sender As System.Object, e As System.EventArgs) Handles btnPageSetup.Click
        objChildForm.ctlPreview.ShowPageSetup()
    End Sub

    Private Sub btnPrintSub_Click(sender As System.Object, e As System.EventArgs) Handles btnPrintSub.Click
        ' PrintImage returns False on failure, which shows the print error message.
        If Not objChildForm.ctlPreview.PrintImage() Then ShowMessage(langStr(192), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

    End Sub

    Private Sub btnPrint_Click(sender As System.Object, e As System.EventArgs) Handles btnPrint.Click
        If Not objChildForm.ctlPreview.PrintImage() Then ShowMessage(langStr(192), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
    End Sub

    Private Sub btnPrintPreview_Click(sender As System.Object, e As System.EventArgs) Handles btnPrintPreview.Click
        If Not objChildForm.ctlPreview.ShowPrintPreview() Then ShowMessage(langStr(193), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
    End Sub

    Private Sub btnExit_Click(sender As System.Object, e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

#End Region

#Region "Graphics Toolbar"

    Private Sub btnZoomExtents_Click(sender As System.Object, e As System.EventArgs) Handles btnZoomExtents.Click
        If objChildForm IsNot Nothing Then
            objChildForm.ctlPreview.ZoomExtents()
        End If
    End Sub

    Private Sub btnZoomWindow_Click(sender As System.Object, e As System.EventArgs) Handles btnZoomWindow.Click
        If objChildForm IsNot Nothing Then
            'The parameter to ZoomWindow indicates whether to keep the tool active or not
            objChildForm.ctlPreview.ZoomWindow(Not btnZoomWindow.Checked)
        End If
    End Sub

    Private Sub btnZoom_Click(sender As System.Object, e As System.EventArgs) Handles btnZoom.Click
        If objChildForm IsNot Nothing Then
            'The parameter to ZoomView indicates whether to keep the tool active or not
            objChildForm.ctlPreview.ZoomView(Not btnZoom.Checked)
        End If
    End Sub

    Private Sub btnPan_Click(sender As System.Object, e As System.EventArgs) Handles btnPan.Click
        If objChildForm IsNot Nothing Then
            'The parameter to PanView indicates whether to keep the tool active or not
            objChildForm.ctlPreview.PanView(Not btnPan.Checked)
        End If
    End Sub

    Private Sub btnBottomView_Click(sender As System.Object, e As System.EventArgs) Handles btnBottomView.Click
        ShowBottomView(True)
    End Sub

    Private Sub btnTopView_Click(sender As System.Object, e As System.EventArgs) Handles btnTopView.Click
        ShowTopView(True)
    End Sub

    ''' <summary>
    ''' Checked is flipped here before use, so the helper receives the new state.
    ''' </summary>
    Private Sub btnShowComponents_Click(sender As System.Object, e As System.EventArgs) Handles btnShowComponents.Click

        'Toggle the Checked attribute of the button control. This puts the appearance in a sunken state when toggled on
        btnShowComponents.Checked = Not btnShowComponents.Checked
        ShowComponents(btnShowComponents.Checked)
    End Sub

    ''' <summary>
    ''' RefreshPreview defaults to True. Callers changing several toggles can pass False and
    ''' redraw once at the end. Every Show helper does nothing when no child form is open.
    ''' </summary>
    Private Sub ShowComponents(Show As Boolean, Optional ByVal RefreshPreview As Boolean = True)

        If objChildForm IsNot Nothing Then
            objChildForm.ShowComponents(Show, RefreshPreview)
        End If

    End Sub

    Private Sub btnShowNonPlatedHoles_Click(sender As System.Object, e As System.EventArgs) Handles btnShowNonPlatedHoles.Click

        'Toggle the Checked attribute of the button control. This puts the appearance in a sunken state when toggled on
        btnShowNonPlatedHoles.Checked = Not btnShowNonPlatedHoles.Checked
        ShowNonPlatedHoles(btnShowNonPlatedHoles.Checked)
    End Sub

    Private Sub ShowNonPlatedHoles(Show As Boolean, Optional ByVal RefreshPreview As Boolean = True)

        If objChildForm IsNot Nothing Then
            objChildForm.ShowNonPlatedHoles(Show, RefreshPreview)

        End If


    End Sub

    Private Sub btnShowPlatedHoles_Click(sender As System.Object, e As System.EventArgs) Handles btnShowPlatedHoles.Click

        'Toggle the Checked attribute of the button control. This puts the appearance in a sunken state when toggled on
        btnShowPlatedHoles.Checked = Not btnShowPlatedHoles.Checked
        ShowPlatedHoles(btnShowPlatedHoles.Checked)
    End Sub

    Private Sub ShowPlatedHoles(Show As Boolean, Optional ByVal RefreshPreview As Boolean = True)

        If objChildForm IsNot Nothing Then
            objChildForm.ShowPlatedHoles(Show, RefreshPreview)

        End If


    End Sub

    Private Sub btnShowTraces_Click(sender As System.Object, e As System.EventArgs) Handles btnShowTraces.Click

        'Toggle the Checked attribute of the button control. This puts the appearance in a sunken state when toggled on
        btnShowTraces.Checked = Not btnShowTraces.Checked
        ShowTraces(btnShowTraces.Checked)
    End Sub

    Private Sub ShowTraces(Show As Boolean, Optional ByVal RefreshPreview As Boolean = True)

        If objChildForm IsNot Nothing Then
            objChildForm.ShowTraces(Show, RefreshPreview)
        End If


    End Sub

    Private Sub btnShowPads_Click(sender As System.Object, e As System.EventArgs) Handles btnShowPads.Click

        'Toggle the Checked attribute of the button control. This puts the appearance in a sunken state when toggled on
        btnShowPads.Checked = Not btnShowPads.Checked
        ShowPads(btnShowPads.Checked)
    End Sub

    Private Sub ShowPads(Show As Boolean, Optional ByVal RefreshPreview As Boolean = True)

        If objChildForm IsNot Nothing Then
            objChildForm.ShowPads(Show, RefreshPreview)

        End If

    End Sub

    Private Sub btnShowVias_Click(sender As System.Object, e As System.EventArgs) Handles btnShowVias.Click

        'Toggle the Checked attribute of the button control. This puts the appearance in a sunken state when toggled on
        btnShowVias.Checked = Not btnShowVias.Checked
        ShowVias(btnShowVias.Checked)
    End Sub
    Private Sub ShowVias(Show As Boolean, Optional ByVal RefreshPreview As Boolean = True)

        If objChildForm IsNot Nothing Then
            objChildForm.ShowVias(Show, RefreshPreview)

        End If


    End Sub


    Private Sub btnShowFilledAreas_Click(sender As System.Object, e As System.EventArgs) Handles btnShowFilledAreas.Click

        'Toggle the Checked attribute of the button control. This puts the appearance in a sunken state when toggled on
        btnShowFilledAreas.Checked = Not btnShowFilledAreas.Checked
        ShowFilledAreas(btnShowFilledAreas.Checked)
    End Sub

    Private Sub ShowFilledAreas(Show As Boolean, Optional ByVal RefreshPreview As Boolean = True)

        If objChildForm IsNot Nothing Then
            objChildForm.ShowFilledAreas(Show, RefreshPreview)
        End If

    End Sub

    Private Sub btnShowNotes_Click(sender As System.Object, e As System.EventArgs) Handles btnShowNotes.Click

        'Toggle the Checked attribute of the button control. This puts the appearance in a sunken state when toggled on
        btnShowNotes.Checked = Not btnShowNotes.Checked
        ShowNotes(btnShowNotes.Checked)
    End Sub

    Private Sub ShowNotes(Show As Boolean, Optional ByVal RefreshPreview As Boolean = True)

        If objChildForm IsNot Nothing Then
            ' The Notes toggle drives the child's annotations.
            objChildForm.ShowAnnotations(Show, RefreshPreview)

        End If


    End Sub

    Private Sub btnShowOrigins_Click(sender As System.Object, e As System.EventArgs) Handles btnShowOrigins.Click

        'Toggle the Checked attribute of the button control. This puts the appearance in a sunken state when toggled on
        btnShowOrigins.Checked = Not btnShowOrigins.Checked
        ShowOrigins(btnShowOrigins.Checked)
    End Sub

    Private Sub ShowOrigins(Show As Boolean, Optional ByVal RefreshPreview As Boolean = True)

        If objChildForm IsNot Nothing Then
            objChildForm.ShowOrigins(Show, RefreshPreview)

        End If


    End Sub

    Private Sub btnShowRefDes_Click(sender As System.Object, e As System.EventArgs) Handles btnShowRefDes.Click

        'Toggle the Checked attribute of the button control. This puts the appearance in a sunken state when toggled on
        btnShowRefDes.Checked = Not btnShowRefDes.Checked
        ShowRefDes(btnShowRefDes.Checked)
    End Sub

    Private Sub ShowRefDes(Show As Boolean, Optional ByVal RefreshPreview As Boolean = True)

        If objChildForm IsNot Nothing Then
            objChildForm.ShowRefDes(Show, RefreshPreview)

        End If


    End Sub

    Private Sub btnShowFiltered_Click(sender As System.Object, e As System.EventArgs) Handles btnShowFiltered.Click

        'Toggle the Checked attribute of the button control. This puts the appearance in a sunken state when toggled on
        btnShowFiltered.Checked = Not btnShowFiltered.Checked
        ShowFilteredItems(btnShowFiltered.Checked)

    End Sub

    Private Sub ShowFilteredItems(Show As Boolean, _
            Optional ByVal RefreshPreview As Boolean = True)

        If objChildForm IsNot Nothing Then
            objChildForm.ShowFiltered(Show, RefreshPreview)
        End If

    End Sub
    Private Sub btnShowKeepouts_Click(sender As System.Object, e As System.EventArgs) Handles btnShowKeepouts.Click

        'Toggle the Checked attribute of the button control. This puts the appearance in a sunken state when toggled on
        btnShowKeepouts.Checked = Not btnShowKeepouts.Checked
        ShowKeepouts(btnShowKeepouts.Checked)

    End Sub

    Private Sub ShowKeepouts(Show As Boolean, _
            Optional ByVal RefreshPreview As Boolean = True)

        If objChildForm IsNot Nothing Then
            ' The Keepouts toggle drives the child's outline display.
            objChildForm.ShowOutlines(Show, RefreshPreview)
        End If

    End Sub

    Private Sub btnRedraw_Click(sender As System.Object, e As System.EventArgs) Handles btnRedraw.Click

        RefreshChildForms(True, False, "", False, True)

    End Sub

    Private Sub btnShowLayers_PopupOpen(sender As System.Object, e As DevComponents.DotNetBar.PopupOpenEventArgs) Handles btnShowLayers.PopupOpen
        ' VisCount counts the visible layers. 'All' is checked only when it equals the number
        ' of layer boxes; for example, 4 checkboxes means 3 layers, and all 3 must be visible.
        Dim VisCount As Integer
        If objLayersCheckBoxes IsNot Nothing Then

            'Make sure the Layer checkboxes reflect the current state of the Visible attribute of each layer
            For i = 1 To objLayersCheckBoxes.Count - 1
                ' Checkbox i maps to layer i - 1 because index 0 is the 'All' box. The
                ' checkbox list must always hold exactly one more entry than the layer list.
                objLayersCheckBoxes(i).Checked = objRevisions.objECAD.Layers(i - 1).visible
                If objRevisions.objECAD.Layers(i - 1).visible = True Then
                    VisCount += 1
                End If
            Next
        End If
        If objLayersCheckBoxes Is Nothing Then Exit Sub
        'If all the layers are visible then also set the the 'All' layer to visible
        If VisCount = objLayersCheckBoxes.Count - 1 Then
            objLayersCheckBoxes(0).Checked = True

        Else
            objLayersCheckBoxes(0).Checked = False
        End If
    End Sub

    Private Sub objLayerCheckBoxes_Click(sender As System.Object, e As System.EventArgs)
        Dim i As Integer

        ' Refreshing all child forms can be slow, hence the wait cursor until the end.
        Cursor.Current = Cursors.WaitCursor
        ' The Tag holds the checkbox index, and 0 is the 'All' box.
        i = CInt(sender.tag)
        If i = 0 Then
            'The All layer.  
            If objLayersCheckBoxes IsNot Nothing Then
                ' 'All' forces every layer box and every layer's Visible flag to its own
                ' state.
                For i = 1 To objLayersCheckBoxes.Count - 1
                    objLayersCheckBoxes(i).Checked = CBool(sender.Checked)
                    objRevisions.objECAD.Layers(i - 1).visible = CBool(sender.Checked)
                Next
            End If
        Else
            objRevisions.objECAD.Layers(i - 1).visible = CBool(sender.Checked)

            ' Unchecking any layer clears 'All'. Checking one sets 'All' only if no other
            ' layer box is unchecked.
            If sender.Checked = False Then
                objLayersCheckBoxes(0).Checked = False
            Else
                objLayersCheckBoxes(0).Checked = True

                'Set the 'All checkbox to checked if all other layers are also checked
                For i = 1 To objLayersCheckBoxes.Count - 1
                    If Not (objLayersCheckBoxes(i).Checked) Then
                        objLayersCheckBoxes(0).Checked = False
                        Exit For
                    End If
                Next
            End If


        End If

        ' The redraw happens once, after all Visible flags are set, so toggling 'All' costs
        ' one refresh instead of one per layer.
        RefreshChildForms(True, True, "LY", False, True)
        Cursor.Current = Cursors.Default
    End Sub

#End Region

#Region "Filters"

    ''' <summary>
    ''' Each filter button opens the filter editor for one component type of the current ECAD
    ''' data.
    ''' </summary>
    Private Sub btnComponents_Click(sender As System.Object, e As System.EventArgs) Handles btnComponents.Click
        ShowFilters(objRevisions.objECAD, clsBaseComponent.ComponentType.eBDFComponent)

    End Sub

    Private Sub btnNonPlated_Click(sender As System.Object, e As System.EventArgs) Handles btnNonPlated.Click
        ShowFilters(objRevisions.objECAD, clsBaseComponent.ComponentType.eBDFNonPlated)

    End Sub

    Private Sub btnPlated_Click(sender As System.Object, e As System.EventArgs) Handles btnPlated.Click
        ShowFilters(objRevisions.objECAD, clsBaseComponent.ComponentType.eBDFPlated)

    End Sub

    Private Sub btnTraces_Click(sender As System.Object, e As System.EventArgs) Handles btnTraces.Click
        ShowFilters(objRevisions.objECAD, clsBaseComponent.ComponentType.eBDFTrace)

    End Sub

    Private Sub btnPads_Click(sender As System.Object, e As System.EventArgs) Handles btnPads.Click
        ShowFilters(objRevisions.objECAD, clsBaseComponent.ComponentType.eBDFPad)

    End Sub

    Private Sub btnFilledAreas_Click(sender As System.Object, e As System.EventArgs) Handles btnFilledAreas.Click
        ShowFilters(objRevisions.objECAD, clsBaseComponent.ComponentType.eBDFCopper)

    End Sub

    Private Sub btnVias_Click(sender As System.Object, e As System.EventArgs) Handles btnVias.Click
        ShowFilters(objRevisions.objECAD, clsBaseComponent.ComponentType.eBDFVia)

    End Sub

    Private Sub btnOutlines_Click(sender As System.Object, e As System.EventArgs) Handles btnOutlines.Click
        ShowFilters(objRevisions.objECAD, clsBaseComponent.ComponentType.eBDFKeepout)

    End Sub

    Private Sub btnNotes_Click(sender As System.Object, e As System.EventArgs) Handles btnNotes.Click
        ShowFilters(objRevisions.objECAD, clsBaseComponent.ComponentType.eBDFAnnotation)

    End Sub

#End Region

#Region "Options"

    Private Sub btnOptions_Click(sender As System.Object, e As System.EventArgs) Handles btnOptions.Click
        Dim objOwner As Form = Nothing

        objOwner = Me
        ShowOptions(objOwner)

    End Sub

#End Region

#Region "Import or Export Filters"
    Private Sub btnImportFilters_Click(sender As System.Object, e As System.EventArgs) Handles btnImportFilters.Click
        Dim Success As Boolean
        Dim CancelClicked As Boolean
        Dim objNewRules As clsRules
        Dim DefaultFN As String = ""

        'Get the name of a .cwf file containing filtered rules information
        objNewRules = OpenFilterRulesFile(DefaultFN, Success, CancelClicked)

        ' Success False with CancelClicked True means the user cancelled, so no message is
        ' shown.
        If Success Then
            'Load the rules data into the ECAD and VB data structures
            objChildForm.SetobjRules(objNewRules)
            LoadFilterData(objRevisions.objECAD, objNewRules)
            objChildForm.DisplayData(False)
        Else
            If Not CancelClicked Then
                'An error must have occurred during reading the .cwf file.  Tell the user the bad news.
                ShowMessage(langStr(194, ShortAppname), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If

        End If


    End Sub

    Private Sub btnExportFilters_Click(sender As System.Object, e As System.EventArgs) Handles btnExportFilters.Click
        Dim objRules As clsRules

        ' Exports the rules currently held by the active child form.
        objRules = objChildForm.GetobjRules
        SaveFilterRulesFile(objRules)
    End Sub

#End Region

#Region "Analysis"

    Private Sub btnCompare_Click(sender As System.Object, e As System.EventArgs) Handles btnCompare.Click
        Dim PrevRev As clsRevision
        Dim CurrRev As clsRevision
        Dim ErrorInfo As String = ""
        Dim PrevBoardname As String
        Dim CurrBoardName As String

        ' Compare runs only with exactly two child windows. MdiChildren(0) is taken as the
        ' previous revision and MdiChildren(1) as the current one, so window order decides the
        ' direction of the comparison.
        If nWindows <> 2 Then
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor
        Dim objPrevChild As frmCWChild
        objPrevChild = CType(Me.MdiChildren(0), frmCWChild)
        PrevRev = objPrevChild.GetLatestRevision
        Dim PrevName As String = objPrevChild.GetSourceAppVersion
        PrevBoardname = objPrevChild.GetBoardName
        Dim objCurrChild As frmCWChild
        objCurrChild = CType(Me.MdiChildren(1), frmCWChild)
        CurrRev = objCurrChild.GetLatestRevision
        Dim CurrName As String = objCurrChild.GetSourceAppVersion
        CurrBoardName = objCurrChild.GetBoardName
        ' The cursor is reset in both branches before any dialog is shown.
        If objCompare.Compare(PrevRev, PrevName, CurrRev, CurrName, _
                    PrevBoardname, CurrBoardName, True, clsOptions.Instance.IgnoreFilteredCpts, True, ErrorInfo, False, False, clsOptions.Instance.UseNewIDX3Project, "", False) Then
            Cursor.Current = Cursors.Default
            DisplayCompareResults(objCompare)
        Else
            Cursor.Current = Cursors.Default
            DisplayCompareError(ErrorInfo)
        End If


    End Sub

    Private Sub btnProperties_Click(sender As System.Object, e As System.EventArgs) Handles btnProperties.Click

        'This code simply forces an update of the ribbon.
        RibbonMain.Refresh()

        ' ShowProperties needs at least one selected item. When nothing is selected, an entry
        ' with index 0 and zero values is added.
        If objRevisions.nSelectedItems = 0 Then
            objRevisions.AddSelectedItem(0, "ID", 0, 0, 0)
        End If

        ShowProperties(True)
    End Sub

#End Region

#Region "Library"

    Private Sub btnLibrary_Click(sender As System.Object, e As System.EventArgs) Handles btnLibrary.Click
        ShowLibrary(False)
    End Sub

#End Region

#Region "Board"

#Region "Import From Cad"

    Private Sub btnToCAD_Click(sender As System.Object, e As System.EventArgs) Handles btnToCAD.Click, obj3DExperiencePanel.Build

        Dim Success As Boolean
        Dim uptodate As Boolean = True

        Dim engineeringReleaseAssemblyID = ""
        ' For Prostep sources the assembly PLM id is looked up first. An existing native MCAD
        ' file marks the model as not up to date, either automatically when simplified
        ' collaboration is on or when the user answers Yes.
        If IsSourceProstep(objRevisions.SourceFormat) Then
            engineeringReleaseAssemblyID = GetAssemblyDocumentPlmId()
            If objRevisions.MCADNativeFilePath <> "" Then
                If File.Exists(objRevisions.MCADNativeFilePath) Then
                    If IsSourceProstep(objRevisions.SourceFormat) And IsSimplifyCollaborationOn() Then
                        uptodate = False
                    ElseIf MessageBox.Show(langStr(1421, objRevisions.MCADNativeFilePath), Appname, _
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                   MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                        uptodate = False
                    End If
                End If
            End If


            If uptodate Then
                'Workaround to avoid building the model while updating MCAD ECAD.
                isUpdateAssemblyRequired = False
            End If
            ' The global id is set before Build runs, even when it is empty.
            globalPlmID = engineeringReleaseAssemblyID

            ' Here only eSuccess counts as success. eModelNotFoundInPLM leaves at once. Any
            ' other result keeps Success False, so zoom, EDMD sync and the platform save are
            ' all skipped.
            Select Case Build(False, engineeringReleaseAssemblyID, objRevisions.MCADNativeFilePath, True)
                Case buildResults.eSuccess
                    Success = True

                Case buildResults.eModelNotFoundInPLM
                    Exit Sub
            End Select

            If Success Then
                Call objCADInterface.ZoomIsometric()
            End If

        Else

            ' Outside Prostep, every result except eNotSuccess counts as success.
            Success = (Build(False, engineeringReleaseAssemblyID, "", True) <> buildResults.eNotSuccess)

            If Success Then
                Call objCADInterface.ZoomIsometric()
            End If

        End If

        If Success And clsOptions.Instance.UseEDMD Then
            If objRevisions IsNot Nothing Then
                ' Only the latest revision is checked. A change file name containing "MCAD_"
                ' marks data that came from MCAD, so nothing is synced back.
                If Not objRevisions.Revisions(objRevisions.nRevisions - 1).EDMDChangeFile.Contains("MCAD_") Then
                    'If not importing from MCAD
                    SyncToECAD(True)
                Else
                    'Set status to design modelled
                    objRevisions.Revisions(objRevisions.nRevisions - 1).SetRevisionStatus(clsRevision.RevisionStatus.eDFMMade, False, False)
                    GetChildWindowFromBoardName(objRevisions.BoardName).DisplayData(False)
                    ' Build set the toolbars before this status, which enables Revert MCAD Changes.
                    SetToolbars(objRevisions)
                    MessageBox.Show(langStr(1341), Appname, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                ' The platform task is completed at most once. The flag is cleared so the next
                ' build does not repeat it.
                If clsOptions.Instance.IsSwXDotWorks And clsOptions.Instance.SW3DExperienceState = clsOptions.SW3DExperienceStatus.eEnabled Then
                    If updateTaskAfterBuildModel AndAlso Not IsNothing(platformClient) Then
                        platformClient.MarkTaskAsComplete()
                        updateTaskAfterBuildModel = False
                    End If
                ElseIf (clsOptions.Instance.IsSwXDotWorks) Then
                    ' When the platform is not enabled, the pending task and change flags are
                    ' dropped without contacting it.
                    updateTaskAfterBuildModel = False
                    changeAccepted = False
                End If

            End If
        End If
        ' The platform save follows any successful build, whether or not EDMD is in use.
        If Success Then
            Me.SaveBuiltModelsOnPlatform()
        End If
    End Sub

    ''' <summary>
    ''' Saves every CAD file in cadPathList to the platform and records their PLM ids. It does
    ''' nothing when the list is empty or the platform is not enabled. Without auto save, the
    ''' user must confirm in the dialog, and only formReturnVal 1 continues.
    ''' </summary>
    Public Sub SaveBuiltModelsOnPlatform()
        If cadPathList.Count > 0 Then

            If ((clsOptions.Instance.IsSwXDotWorks Or clsOptions.Instance.Is3DEXPConnector) And clsOptions.Instance.SW3DExperienceState = clsOptions.SW3DExperienceStatus.eEnabled) Then
                If Not clsOptions.Instance.AutoSaveTo3dexperience Then
                    Using saveFilesWindow As frmSaveTo3DExperience = New frmSaveTo3DExperience()
                        saveFilesWindow.ShowDialog()

                        If Not (saveFilesWindow.formReturnVal = 1) Then
                            Exit Sub
                        End If
                    End Using
                End If

                ' Per file, PLM ids are handled only after the bulk save reports success for
                ' all paths.
                Dim cadPath = cadPathList.ToArray()
                If clsSWFunc.Instance.SaveFilesOnPlatformWithoutOpen(cadPath) Then

                    For Each currCadPath As String In cadPath
                        Dim docName As String = ""
                        Dim SavePLMIDInBoards = False
                        If objRevisions IsNot Nothing Then
                            ' The board's own file (Boards(0)) is recorded by name without
                            ' extension and flagged for the boards table. Component files keep
                            ' their extension, for example "Board" versus "R1.prt".
                            If currCadPath.Equals(objRevisions.objECAD.Boards(0).CADPath) Then
                                SavePLMIDInBoards = True
                                docName = System.IO.Path.GetFileNameWithoutExtension(currCadPath)
                            Else
                                docName = System.IO.Path.GetFileName(currCadPath)
                            End If
                        End If

                        Dim plmId = clsSWFunc.Instance.GetFileConfigPLMID(currCadPath)
                        ' An empty PLM id leaves the database unchanged.
                        If plmId <> "" Then
                            objDatabase.UpdatePLMIDForDocument(docName, plmId, SavePLMIDInBoards)
                        End If

                        If Not String.IsNullOrEmpty(objRevisions.ECADFilePath) And Not String.IsNullOrEmpty(plmId) Then
                            Dim ecadFileExtn = System.IO.Path.GetExtension(objRevisions.ECADFilePath)
                            ' An electronic component is created only when all of these hold:
                            ' the ECAD file is ".idx" (compared case sensitively), the file is
                            ' a component and not the board, the board has components, and
                            ' login produced a client.
                            If Not String.IsNullOrEmpty(ecadFileExtn) And (ecadFileExtn.Equals(".idx")) Then
                                If Not currCadPath.Equals(objRevisions.objECAD.Boards(0).CADPath) Then
                                    If (objRevisions.objECAD.Boards(0).nComponents > 0) Then
                                        ' Login info is fetched again for every qualifying
                                        ' file, and platformClient is checked afterwards.
                                        fetchPlatformLoginInfo(False)
                                        If Not IsNothing(platformClient) Then
                                            CreateElectronicPhysicalComponentOnPlatform(currCadPath, plmId)
                                        End If
                                    End If
                                End If


                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the first component on Boards(0) whose CADPath equals the given path. If none
    ''' matches, nothing is created. Neither ByRef argument is changed.
    ''' </summary>
    Private Sub CreateElectronicPhysicalComponentOnPlatform(ByRef compPathIn As String, ByRef plmIdIn As String)
        Dim compNameToBeCreated As String = ""
        Dim compTitleToBeCreated As String = ""
        Dim compEnterpriseNumToBeCreated As String = ""
        Dim compFound As Boolean = False

        For Each comp In objRevisions.objECAD.Boards(0).Components
            If comp.CADPath.Equals(compPathIn) Then
                compNameToBeCreated = comp.Name
                compTitleToBeCreated = ""
                compEnterpriseNumToBeCreated = comp.PartNumber
                compFound = True
                Exit For
            End If
        Next

        If compFound Then
            ' The part number serves as both description and enterprise number, and the title
            ' is left empty.
            Dim description = compEnterpriseNumToBeCreated
            Dim createComponentData As System.Tuple(Of String, String, String) = _
                New System.Tuple(Of String, String, String)(description, compTitleToBeCreated, compEnterpriseNumToBeCreated)
            Dim componentsToCreate As System.Collections.Generic.List(Of System.Tuple(Of String, String, String)) = _
                New System.Collections.Generic.List(Of System.Tuple(Of String, String, String))
            componentsToCreate.Add(createComponentData)

            Dim electronicCompReturnId As New System.Collections.Generic.List(Of String)
            electronicCompReturnId = platformClient.CreateNewPLMPCBComponents(componentsToCreate)

            ' Only the first returned id is used. The parts reference carries the component
            ' name, and the document PLM id is passed in the image list.
            If electronicCompReturnId.Count > 0 Then
                Dim CompRef As System.Tuple(Of String, String, String) = _
                    New System.Tuple(Of String, String, String)(compNameToBeCreated, compTitleToBeCreated, compEnterpriseNumToBeCreated)
                Dim addPartsReferenceData As System.Collections.Generic.List(Of System.Tuple(Of String, String, String)) = _
                        New System.Collections.Generic.List(Of System.Tuple(Of String, String, String))
                addPartsReferenceData.Add(CompRef)

                Dim previewImageFileList As New System.Collections.Generic.List(Of String)
                previewImageFileList.Add(plmIdIn) 'PlmId of the documentfile representing the component
                Dim result As System.Collections.Generic.List(Of String) = platformClient.AddPartsReferenceToElectronicComponent(electronicCompReturnId(0), addPartsReferenceData, previewImageFileList)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks for title, description and enterprise number, then creates a physical product on
    ''' the platform. It downloads and opens the product as an assembly and points EDMD
    ''' messaging at a shared folder named from the enterprise number. This runs only while the
    ''' platform is enabled.
    ''' </summary>
    Public Sub CreateAndOpenNewPCBAssembly()
        If ((clsOptions.Instance.IsSwXDotWorks Or clsOptions.Instance.Is3DEXPConnector) And clsOptions.Instance.SW3DExperienceState = clsOptions.SW3DExperienceStatus.eEnabled) Then
            Try
                Dim createNewPCBAssemblydialog = New frmCreateNewPCBAssembly()

                If createNewPCBAssemblydialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Dim newPCBAssemblyData = System.Tuple.Create(createNewPCBAssemblydialog.title, createNewPCBAssemblydialog.description, createNewPCBAssemblydialog.enterpriseItemNum)

                    Dim componentsToCreate As System.Collections.Generic.List(Of System.Tuple(Of String, String, String)) = _
                        New System.Collections.Generic.List(Of System.Tuple(Of String, String, String))
                    componentsToCreate.Add(newPCBAssemblyData)

                    fetchPlatformLoginInfo(False)
                    'Create the physical components, capture the plmId and create the assembly around them.
                    Dim createdAssemblyPlmId As IEnumerable(Of String) = platformClient.CreatePhysicalProducts(componentsToCreate)
                    If createdAssemblyPlmId.Count > 0 Then
                        Dim assemblyPlmId = createdAssemblyPlmId.ElementAt(0)
                        ' The assembly id is stored as soon as the platform returns one,
                        ' before the empty check and the download.
                        engReleaseAssemId = assemblyPlmId
                        If Not String.IsNullOrEmpty(assemblyPlmId) Then
                            Dim downloadedCadPath As String = ""

                            If clsSWFunc.Instance.DownloadFileFromPlatform(assemblyPlmId, downloadedCadPath) And Not String.IsNullOrEmpty(downloadedCadPath) Then
                                objCADInterface.OpenAssemblyDocument(downloadedCadPath)
                                ' The shared folder is set before the options are saved and
                                ' messaging is reset, so both use the new folder. The message
                                ' table is cleared so old messages do not carry over to this
                                ' assembly.
                                clsOptions.Instance.SetEDMDSharedFolder(createNewPCBAssemblydialog.enterpriseItemNum)
                                clsDatabase.Message.ClearMessageTable()
                                clsOptions.Instance.Save()
                                cwEDMDUDT.Messaging.Reset(clsOptions.Instance.EDMDSharedFolder, True)

                            End If
                        End If
                    End If
                Else
                    createNewPCBAssemblydialog.Close()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, Appname, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    Private Sub btnFromCAD_Click(sender As System.Object, e As System.EventArgs) Handles btnFromCAD.Click
        objCADInterface.ShowExportWizard(False, False)
    End Sub

#End Region

#Region "Build Model as Part"

    Private Sub btnToBuildModelAsPart_Click(sender As System.Object, e As System.EventArgs) Handles btnToBMPart.Click

        Dim BuildResult As Integer = 0
        Dim fn As String = ""
        Dim ldffn As String = ""

        Try


            Dim folderPath As String = Path.GetDirectoryName(objRevisions.ECADFilePath)
            ' Temporary names are built from the board name. ChangeExtension with "" keeps a
            ' trailing dot, so "Board_temp$" becomes "Board_temp$." and the Select appends the
            ' extension, giving "Board_temp$.emn" and "Board_temp$.emp".
            fn = objRevisions.BoardName & "_temp$"
            ldffn = objRevisions.BoardName & "_temp$"
            ldffn = Path.ChangeExtension(ldffn, "")
            fn = Path.ChangeExtension(fn, "")
            Dim extn As String = Path.GetExtension(objRevisions.ECADFilePath).ToLower

            ' The extension is compared in lower case and only four formats are mapped. For
            ' any other extension, fn and ldffn stay the same dotted name with no extension.
            Select Case extn
                Case ".emn"
                    ldffn = fn & "emp"
                    fn &= "emn"
                Case ".brd"
                    ldffn = fn & "pro"
                    fn &= "brd"
                Case ".bdf"
                    ldffn = fn & "ldf"
                    fn &= "bdf"
                Case ".idb"
                    ldffn = fn & "idl"
                    fn &= "idb"
            End Select

            'In addtion to the final file name, must pass an ldf file name
            fn = folderPath & Path.DirectorySeparatorChar & fn
            ldffn = folderPath & Path.DirectorySeparatorChar & ldffn

            If Not IsNothing(objChildForm) Then
                ' A return of -1 means the temporary files were written. With no child form
                ' BuildResult stays 0, so BuildModelAsPart is not called.
                BuildResult = CInt(objChildForm.SaveECADFileForCWlite(fn, ldffn, objRevisions.SourceFormat))

            End If

            'Build using BuildModelAsPart option only if the file is generated successfully.
            If BuildResult = -1 Then
                BuildResult = objCADInterface.BuildModelAsPart(fn)
            End If

            ' Both temporary files are deleted whatever the build result. File.Delete does not
            ' fail when a file is missing, so a failed save still reaches this point cleanly.
            File.Delete(fn)
            File.Delete(ldffn)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Appname, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Try
                If File.Exists(fn) Then File.Delete(fn)
                If File.Exists(ldffn) Then File.Delete(ldffn)
            Catch
            End Try
        End Try


    End Sub

#End Region

#End Region

#Region "Help"

    Private Sub btnHelp_Click(sender As System.Object, e As System.EventArgs) Handles btnHelp.Click
        ShowHelpTopics(False, HelpID)
    End Sub

#End Region

End Class
