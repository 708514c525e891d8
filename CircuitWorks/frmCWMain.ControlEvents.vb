' Connects the main MDI window to its child revision windows, its docked property and filter
' panels, and the CAD interface, mostly by handling their events and redrawing what changed. A
' typical path starts when a property or filter control raises Recalculated: the handler redraws
' only the affected layer in the active child's preview, puts the preview on screen, then
' refreshes the child's tree, and for property controls also refreshes the group view if it is
' visible. Shared state includes objChildForm, objRevisions, nWindows and HelpID. Child activation
' resets objChildForm and objRevisions, and most handlers act through those two fields, so they
' assume an active child exists.
Imports System.ComponentModel
Imports System.IO
Imports cw3DXWebClient
Imports cwDatabase.clsNumericalMeasures
Imports swCADFunc.clsSWFunc
Imports cwUDTDEF
Imports cwUDTDEF.clsMath
Imports cwUDTDEF.clsBaseComponent
Imports cwOPTDEF.clsOptions
Imports cwLanguage
Imports cwLibrary

Partial Public Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region " Private Methods "
    ''' <summary>
    ''' Show the appropriate filters for the component type
    ''' </summary>
    Private Sub ShowFilters(ByRef objECAD As clsUDTDEF, ByVal BaseComponentType As ComponentType)

        ' All nine filter controls are hidden and the title cleared first, so that only the
        ' control picked by the Select Case below ends up visible; a type that matches no case
        ' leaves every filter hidden, the title empty and HelpID unchanged.
        barFilters.Text = ""
        ctlAdvComponentFilter.Visible = False
        ctlPlatedFilter.Visible = False
        ctlNonPlatedFilter.Visible = False
        ctlOutlineFilter.Visible = False
        ctlTraceFilter.Visible = False
        ctlPadFilter.Visible = False
        ctlFilledAreaFilter.Visible = False
        ctlTextFilter.Visible = False
        ctlViaFilter.Visible = False
        ' The properties bar is hidden whenever filters are shown, and the filters bar with its
        ' dock container and dock item is made visible only if it was hidden.
        If barProperties.Visible Then barProperties.Visible = False
        If Not barFilters.Visible Then
            barFilters.Visible = True
            FiltersDockContainer.Visible = True
            DockContainerItemFilters.Visible = True
        End If
        ' Each branch sets HelpID, which frmCWMain_HelpRequested later passes to ShowHelpTopics,
        ' and writes the same language string to both the bar and its dock item. All twelve
        ' outline, board, mill and partial 3D feature types share the outline filter and topic
        ' 327.
        Select Case BaseComponentType
            Case ComponentType.Hole_Plated
                HelpID = 330
                ctlPlatedFilter.Visible = True
                barFilters.Text = clsLanguage.langStr(175)
                DockContainerItemFilters.Text = clsLanguage.langStr(175)
            Case ComponentType.Hole_NonPlated
                HelpID = 330
                ctlNonPlatedFilter.Visible = True
                barFilters.Text = clsLanguage.langStr(176)
                DockContainerItemFilters.Text = clsLanguage.langStr(176)
            Case ComponentType.Component_2D, ComponentType.Component_3D
                HelpID = 350
                ctlAdvComponentFilter.Visible = True
                barFilters.Text = clsLanguage.langStr(177)
                DockContainerItemFilters.Text = clsLanguage.langStr(177)
            Case ComponentType.Outline_Arc, ComponentType.Outline_Circle, ComponentType.Outline_Ellipse,
                 ComponentType.Outline_FreeArc, ComponentType.Outline_FreeArcAccess, ComponentType.Outline_FreeSpline,
                 ComponentType.Outline_Line, ComponentType.Outline_Rect, ComponentType.Outline_Spline,
                 ComponentType.Board, ComponentType.Outline_Mill, ComponentType.Outline_Partial3DFeature
                HelpID = 327
                ctlOutlineFilter.Visible = True
                barFilters.Text = clsLanguage.langStr(178)
                DockContainerItemFilters.Text = clsLanguage.langStr(178)
            Case ComponentType.Trace
                HelpID = 324
                ctlTraceFilter.Visible = True
                barFilters.Text = clsLanguage.langStr(179)
                DockContainerItemFilters.Text = clsLanguage.langStr(179)
            Case ComponentType.Pad
                HelpID = 325
                ctlPadFilter.Visible = True
                barFilters.Text = clsLanguage.langStr(180)
                DockContainerItemFilters.Text = clsLanguage.langStr(180)
            Case ComponentType.FilledArea
                HelpID = 326
                ctlFilledAreaFilter.Visible = True
                barFilters.Text = clsLanguage.langStr(181)
                DockContainerItemFilters.Text = clsLanguage.langStr(181)
            Case ComponentType.Text
                HelpID = 328
                ctlTextFilter.Visible = True
                barFilters.Text = clsLanguage.langStr(182)
                DockContainerItemFilters.Text = clsLanguage.langStr(182)
            Case ComponentType.Via
                HelpID = 321
                ctlViaFilter.Visible = True
                barFilters.Text = clsLanguage.langStr(1554)
                DockContainerItemFilters.Text = clsLanguage.langStr(1554)
        End Select
        'Load filter controls with data
        LoadFilterData(objECAD, objChildForm.GetobjRules)
    End Sub
    ''' <summary>
    ''' Loads data and settings into control array of filters
    ''' </summary>
    Private Sub LoadFilterData(ByRef objECAD As clsUDTDEF, ByRef objRules As clsRules)
        'AdvComponentFilter
        ctlAdvComponentFilter.LoadData(objECAD, objRules)
        ' Every filter is loaded on each call, not just the visible one. The plated and non-plated
        ' filters differ only in the third argument, True and False.
        ctlPlatedFilter.LoadData(objECAD, objRules, True)
        ctlNonPlatedFilter.LoadData(objECAD, objRules, False)
        ctlTextFilter.LoadData(objECAD, objRules)
        ctlOutlineFilter.LoadData(objECAD, objRules)
        ctlTraceFilter.LoadData(objECAD, objRules)
        ctlFilledAreaFilter.LoadData(objECAD, objRules)
        ctlPadFilter.LoadData(objECAD, objRules)
        ctlViaFilter.LoadData(objECAD, objRules)
    End Sub
    ''' <summary>
    ''' Set the form position on the screen and size if outside of screen area
    ''' </summary>
    Private Sub GetFormPosition()
        ' A saved position is reset to 0 when it is negative or leaves 600 pixels or less of
        ' screen width to the right (500 for height). Example: screen width 1920 and frmLocX 1400
        ' give 1920 - 1400 = 520, which is at most 600, so frmLocX becomes 0. Or evaluates both
        ' sides.
        If My.Settings.frmLocX < 0 Or My.Computer.Screen.Bounds.Width - My.Settings.frmLocX <= 600 Then My.Settings.frmLocX = 0
        If My.Settings.frmLocY < 0 Or My.Computer.Screen.Bounds.Height - My.Settings.frmLocY <= 500 Then My.Settings.frmLocY = 0
        ' Centering happens only when both coordinates are 0. Example: screen width 1920 and
        ' frmWidth 1200 give Left = 960 - 600 = 360. If only one coordinate was reset, the form is
        ' placed at the stored values with that axis at 0.
        If My.Settings.frmLocX = 0 And My.Settings.frmLocY = 0 Then
            Dim ScreenWidth As Double = My.Computer.Screen.Bounds.Width
            Dim ScreenHeight As Double = My.Computer.Screen.Bounds.Height
            Me.Left = CInt(ScreenWidth / 2 - My.Settings.frmWidth / 2)
            Me.Top = CInt(ScreenHeight / 2 - My.Settings.frmHeight / 2)
        Else
            Me.Left = My.Settings.frmLocX
            Me.Top = My.Settings.frmLocY
        End If
    End Sub
    ''' <summary>
    ''' Refreshes the data in all child forms based on changes to the revision made in
    ''' another child form
    ''' </summary>
    Private Sub RefreshChildForms(ByVal CurrentWindowOnly As Boolean, ByVal RefreshTree As Boolean, _
        ByVal TreeNodesToRefresh As String, ByVal RebuildTree As Boolean, ByVal RefreshPreview As Boolean)
        'TreeNodes string used for phantom projections - only affects spin tree top nodes for now
        If nWindows > 0 Then
            ' With CurrentWindowOnly, only objChildForm is refreshed, and the wait cursor is shown
            ' while its preview is redrawn. Otherwise every MDI child is refreshed and the cursor
            ' is not changed.
            If CurrentWindowOnly Then
                If Not objChildForm Is Nothing Then
                    If RefreshPreview Then
                        Windows.Forms.Cursor.Current = Cursors.WaitCursor
                        objChildForm.ctlPreview.RefreshPens()
                        objChildForm.ctlPreview.DrawPreview(False)
                        Windows.Forms.Cursor.Current = Cursors.Default
                    End If
                    ' RebuildTree takes precedence: a full DisplayData rebuild replaces the
                    ' lighter RefreshTree, which runs only when no rebuild is requested.
                    If RebuildTree Then
                        objChildForm.DisplayData(True)
                    ElseIf RefreshTree Then
                        objChildForm.ctlUDTTree.RefreshTree(TreeNodesToRefresh, False, False)
                    End If
                End If
            Else
                ' Example: ShowOptions passes (False, False, "", False, True), which redraws pens
                ' and previews in every child and leaves every tree alone.
                For Each frmChild As frmCWChild In Me.MdiChildren
                    If RefreshPreview Then
                        frmChild.ctlPreview.RefreshPens()
                        frmChild.ctlPreview.DrawPreview(False)
                    End If
                    If RebuildTree Then
                        frmChild.DisplayData(True)
                    ElseIf RefreshTree Then
                        frmChild.ctlUDTTree.RefreshTree(TreeNodesToRefresh, False, False)
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Highlights entity passed by ID in all previews due to selection/highlighting in one
    ''' Key = ComponentFullName for highlighting
    ''' ComponentID if passed if component is not placed in revision
    ''' </summary>
    Private Sub HighlightInPreviews(ByVal EntityID As String)
        'Highlight in all previews as many may be visible
        If nWindows > 0 Then
            ' Only the first two MDI children are told to select the entity. nWindows guards the
            ' index, so with no windows nothing is called.
            CType(Me.MdiChildren(0), frmCWChild).SelectEntity(EntityID)
            If nWindows > 1 Then
                CType(Me.MdiChildren(1), frmCWChild).SelectEntity(EntityID)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Show Cadworks help file
    ''' </summary>
    Public Sub ShowHelpTopics(ByVal ShowIndex As Boolean, ByVal TopicID As Integer)
        Dim blnHelpok As Boolean
        If ShowIndex Then
            ' Showing the index uses topic 50 in place of TopicID. If ShowCWHelp reports failure,
            ' the message names the help file and appends TopicID.
            blnHelpok = objCADInterface.ShowCWHelp(Me, 50)
        Else
            blnHelpok = objCADInterface.ShowCWHelp(Me, TopicID)
        End If
        If Not blnHelpok Then
            ShowMessage(cwLanguage.clsLanguage.langStr(156, cwOPTDEF.clsOptions.Instance.HelpFile) & ": " & TopicID, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub
#End Region

#Region " Events "

#Region " Main Form Events "
    Private Sub frmCWMain_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ' F1 opens the topic last stored in HelpID, which ShowFilters sets for the selected
        ' component type.
        ShowHelpTopics(False, HelpID)
    End Sub
#End Region

#Region " Options Form Events "
    ''' <summary>
    ''' Reset EDMD messaging - start or stop
    ''' </summary>
    Private Sub ResetEDMDMessaging()
        ' With EDMD enabled, messaging is reset against the configured shared folder; otherwise it
        ' is stopped.
        If cwOPTDEF.clsOptions.Instance.UseEDMD Then
            cwEDMDUDT.Messaging.Reset(cwOPTDEF.clsOptions.Instance.EDMDSharedFolder, False)
        Else
            cwEDMDUDT.Messaging.Stop()
        End If
    End Sub
    ''' <summary>
    ''' Show the options form
    ''' </summary>
    Public Function ShowOptions(Optional parentWindow As Form = Nothing) As Object
        ' The result is boxed as Object: True after the whole sequence completes, and False if any
        ' step throws, including the dialog or library setup.
        Try
            objOptions = New cwOptions.frmOptions(False)
            objOptions.ShowDialog(parentWindow)
            ' The library is set up again after the dialog closes, so the later refreshes below
            ' see options that may have changed.
            objDatabase.SetupCWLibrary("", True)
            If Not objRevisions Is Nothing Then
                'if open rev, refresh it in case options have changed
                RefreshChildForms(False, False, "", False, True)
                MarkLibraryComponents(objRevisions, False, False)
                'only refresh CO level in spintree for current form at this time
                RefreshChildForms(True, True, "CO", False, False)
                If Not objChildForm Is Nothing And nWindows > 0 Then
                    objChildForm.DisplayData(True)
                End If
            End If
            'reset toolbars to see if dependence on options for forms or whether form is open
            SetToolbars(objRevisions)
            Me.Refresh()
            objCADInterface.ResetSketchPlaneName()
            Return True
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Send back status of revision present
    ''' </summary>
    Private Sub objOptions_ProstepEDMDTabSelected(ByRef revPresent As Boolean) Handles objOptions.ProstepEDMDTabSelected
        ' revPresent is a ByRef result for the options form. It is True only when this form is
        ' visible and a revision set is loaded.
        If Me.Visible Then
            If Not objRevisions Is Nothing Then
                revPresent = True
            Else
                revPresent = False
            End If
        Else
            revPresent = False
        End If
    End Sub
#End Region

    Private Function ShowMessage(ByVal TextIn As String, ByVal ButtonsIn As MessageBoxButtons,
                                 ByVal IconIn As MessageBoxIcon, Optional DefaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) _
                                 As Windows.Forms.DialogResult
        ' Every message box uses Appname as its caption. The default button is the first unless a
        ' caller says otherwise.
        Return MessageBox.Show(TextIn, Appname, ButtonsIn, IconIn, DefaultButton)
    End Function
    ''' <summary>
    ''' Refreshes main form so pens are set correctly
    ''' </summary>
    Private Sub RefreshMainForm()
        ' Growing and then shrinking the width by one pixel forces a resize and repaint while
        ' keeping the original size.
        Width = Width + 1
        Width = Width - 1
    End Sub
    ''' <summary>
    ''' Puts the form as the owner of the SW window
    ''' </summary>
    Private Sub FormOnTop(ByVal OnTop As Boolean)
        ' The owner is set through user32, which only Windows has: elsewhere (Mono on Linux) nothing is changed.
        If Me.Visible And Environment.OSVersion.Platform = PlatformID.Win32NT Then
            ' GWL_HWNDPARENT with the CAD window handle makes that window the owner of this form;
            ' passing 0 removes the owner. ShowInTaskbar is set only when attaching.
            If OnTop Then
                SetWindowLong(Me.Handle.ToInt32, GWL_HWNDPARENT, objCADInterface.GetWindowHandle)
                Me.ShowInTaskbar = True
            Else
                SetWindowLong(Me.Handle.ToInt32, GWL_HWNDPARENT, 0)
            End If
        End If
    End Sub

#Region " MDI Child Form Events "

    ''' <summary>
    ''' Child MDI form activated
    ''' </summary>
    Private Sub frmCWMain_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate
        ' Every activation change, including the last child closing, goes through
        ' ActivateChildForm.
        ActivateChildForm()
    End Sub

    ''' <summary>
    ''' Activate the current child MDI form
    ''' </summary>
    Private Sub ActivateChildForm()
        ' With no active child, the window title falls back to Appname and the ribbon title is
        ' cleared.
        If Me.ActiveMdiChild Is Nothing Then
            Me.Text = Appname
            RibbonMain.TitleText = String.Empty
        Else
            'Set SelectionFilterStatus
            SetActiveSelectionFilterStatus()
            'Set active form
            objChildForm = CType(Me.ActiveMdiChild, frmCWChild)
            objRevisions = objChildForm.GetobjRevisions
            'Set form as active or not
            If nWindows = 1 Then
                Me.Text = Appname
            Else
                Me.Text = Appname & " - [" & objChildForm.FormCaption & "]"
            End If
            RibbonMain.TitleText = objChildForm.FormCaption
            'Set appropriate toolbar
            SetToolbars(objRevisions)
            SetPreviewToolbars(objChildForm.PanViewMode)
            'Set filters for current window
            LoadFilterData(objRevisions.objECAD, objChildForm.GetobjRules)
        End If
    End Sub
    Private Sub objChildForm_ChangeAccepted(ByVal Rev As Integer) Handles objChildForm.ChangeAccepted
        ' Accepting, rejecting or undoing a change alters which toolbar actions apply, so each of
        ' these handlers resets the toolbars.
        SetToolbars(objRevisions)
        ' changeAccepted is raised only when the IsSwXDotWorks option is on.
        If cwOPTDEF.clsOptions.Instance.IsSwXDotWorks Then
            changeAccepted = True
        End If
    End Sub

    Private Sub objChildForm_ChangeRejected(ByVal Rev As Integer) Handles objChildForm.ChangeRejected
        SetToolbars(objRevisions)
    End Sub

    Private Sub objChildForm_ChangeUndone(ByVal Rev As Integer) Handles objChildForm.ChangeUndone
        SetToolbars(objRevisions)
    End Sub

    Private Sub objChildForm_ChildFormClosed() Handles objChildForm.ChildFormClosed
        ' nWindows counts open children. When it reaches 0, both side bars, the compare window and
        ' feedback are closed and objRevisions is cleared, so SetToolbars below receives Nothing.
        nWindows = nWindows - 1
        Select Case nWindows
            Case 0
                If barProperties.Visible Then barProperties.Visible = False
                If barFilters.Visible Then barFilters.Visible = False
                ShowCompareWindow(False)
                ShowFeedbackWindow(0, False, False, True)
                objRevisions = Nothing
            Case 1
                ' When one window remains, objChildForm is maximized, which matches
                ' ActivateChildForm leaving the title as plain Appname for a single window.
                objChildForm.WindowState = FormWindowState.Maximized
                ShowCompareWindow(False)
        End Select
        SetToolbars(objRevisions)
    End Sub

    Private Sub objChildForm_BuildinCAD() Handles objChildForm.BuildinCAD
        If objRevisions.nSelectedItems > 0 Then
            ' cadPathList is cleared before the batch so it holds only the paths built in this
            ' run.
            cadPathList.Clear()
            For intItem As Integer = 0 To objRevisions.nSelectedItems - 1
                BuildinCAD(objRevisions.selectedItems(intItem).nodeType, objRevisions.selectedItems(intItem).cptID, _
                    objRevisions.selectedItems(intItem).instID)
                ' A Cancel answer in the overwrite form stops the loop at once and returns before
                ' SaveBuiltModelsOnPlatform. Example: with three items selected, cancelling on the
                ' second skips the third and the save.
                If objOverwriteForm.OverwriteStatus = enumOverwrite.Cancel_Operation Then
                    Exit Sub
                End If
            Next intItem
            SaveBuiltModelsOnPlatform()
        End If
    End Sub
    ''' <summary>
    ''' Show the properties form from child form being selected
    ''' </summary>
    Private Sub objChildForm_ShowProperties(ByVal Tree As Byte, ByVal ShowForm As Boolean) Handles objChildForm.ShowProperties
        ' After the properties panel is shown or hidden, the Tree byte selects the status message.
        ShowProperties(ShowForm)
        ShowStatusMessage(Tree)
    End Sub
    ''' <summary>
    ''' Save properties 
    ''' </summary>
    Private Sub objChildForm_SaveProperties(ByVal Tree As Byte, ByVal ShowForm As Boolean) Handles objChildForm.SaveProperties
        ' SaveProperties receives a variable that starts as Nothing; Tree and ShowForm are not
        ' read here.
        Dim objSelectedItem As clsSelectedItem = Nothing
        SaveProperties(objSelectedItem)
    End Sub
    ''' <summary>
    ''' Reset view in toolbar
    ''' </summary>
    Private Sub objChildForm_ShowBottomView() Handles objChildForm.ShowingBottomView
        ' The top and bottom view buttons are kept mutually exclusive to mirror the view the child
        ' reports.
        btnTopView.Checked = False
        btnBottomView.Checked = True
    End Sub
    ''' <summary>
    ''' Reset view in toolbar
    ''' </summary>
    Private Sub objChildForm_ShowTopView() Handles objChildForm.ShowingTopView
        btnTopView.Checked = True
        btnBottomView.Checked = False
    End Sub
    ''' <summary>
    ''' Reset the preview combo bar
    ''' </summary>
    Private Sub objChildForm_PreviewPanModeChanged(ByVal NewMode As Byte) Handles objChildForm.PreviewPanModeChanged
        SetPreviewToolbars(NewMode)
    End Sub

#End Region

#Region " Properties Control Events "

#Region " Properties Control Close Form Events "

    Private Sub ctlRevision_CloseControl() Handles ctlRevision.CloseControl
        ' Each close or cancel handler hides the properties bar, its dock container and its dock
        ' item together, so no empty dock remains.
        barProperties.Visible = False
        PropertiesDockContainer.Visible = False
        DockContainerItemProperties.Visible = False
    End Sub

    Private Sub ctlBoard_CloseControl() Handles ctlBoard.CloseControl
        barProperties.Visible = False
        PropertiesDockContainer.Visible = False
        DockContainerItemProperties.Visible = False
    End Sub

    Private Sub ctlInstance_CloseControl() Handles ctlInstance.CloseControl
        barProperties.Visible = False
        PropertiesDockContainer.Visible = False
        DockContainerItemProperties.Visible = False
    End Sub

    Private Sub ctlComponent_CancelButton() Handles ctlComponent.CancelButton
        barProperties.Visible = False
        PropertiesDockContainer.Visible = False
        DockContainerItemProperties.Visible = False
    End Sub

    Private Sub ctlComponent_OKButton() Handles ctlComponent.OKButton
        barProperties.Visible = False
        PropertiesDockContainer.Visible = False
        DockContainerItemProperties.Visible = False
        ' Only a component whose build status is "modeling in CAD" is written to the library on
        ' OK; other components are only closed.
        Dim objComponent As clsComponent = ctlComponent.GetComponent
        'if component is being modeled in SW, put it into library immediately
        If objComponent.Buildstatus = cwUDTDEF.clsBaseComponent.enmBuildStatus.BUILD_STATUS_MODELING_IN_CAD Then
            Dim [lib] = belbeLor.clsLibrary.Instance
            Dim isInLibrary, addAsComponent, bypassPrompt, useExisting As Boolean
            'Flag if already in library
            If [lib].IsComponentInLibrary(objComponent, isInLibrary, addAsComponent, bypassPrompt, useExisting, False) Then
                frmMain.UpdateCustomProperties(objComponent)
                belbeLor.clsLibrary.Instance.UpdateComponent(CInt(objComponent.ID), objComponent, "", "", False)
            Else
                belbeLor.clsLibrary.Instance.AddComponent(objComponent, "", "", False)
                objComponent.Buildstatus = cwUDTDEF.clsBaseComponent.enmBuildStatus.BUILD_STATUS_MODELING_IN_CAD
            End If
        End If
    End Sub

#End Region

#Region " Properties Control CAD Events "
    Private Sub ctlComponent_GetCompFileNameAndDocID(strFileNameIn As String, ByRef docNameOut As String, ByRef docIDOut As String) Handles ctlComponent.GetComponentFileNameAndDocID
        ' The file name is resolved by the SolidWorks function singleton, which fills the two
        ' ByRef outputs for the control.
        swCADFunc.clsSWFunc.Instance.GetFileNameAndDocID(strFileNameIn, docNameOut, docIDOut)
    End Sub

    Private Sub ctlComponent_CheckSW3DExperienceState() Handles ctlComponent.ReadSW3DExperienceState
        ' Both Read events are forwarded to the SolidWorks function singleton, and the results are
        ' not used here.
        swCADFunc.clsSWFunc.Instance.GetSW3DExperienceState()
    End Sub

    Private Sub ctlComponent_CheckSW3DXConnectorTableName() Handles ctlComponent.ReadSW3DXConnectorTableName
        swCADFunc.clsSWFunc.Instance.GetComponentTableName()
    End Sub
#End Region

#Region " Properties Control Recalculate Events "

    Private Sub ctlBoard_Recalculated() Handles ctlBoard.Recalculated
        ' The board is drawn off screen and then shown by PutPreviewOnScreen. The same
        ' draw-then-present pair is used by every recalculation handler.
        objChildForm.ctlPreview.DrawBoard()
        objChildForm.ctlPreview.PutPreviewOnScreen()
        objChildForm.ctlUDTTree.RefreshTree("", False, False)
        If ctlGroup.Visible Then ctlGroup.RefreshCurrentView()
    End Sub

    Private Sub ctlInstance_Recalculated(ByVal RefDesChanged As Boolean) Handles ctlInstance.Recalculated
        'Redraw if it is a component for a custom property change
        Dim blnComponent As Boolean = False
        ' The scan stops at the first selected instance that has a parent component. Keys are read
        ' by position through ElementAtOrDefault, so a Nothing entry is skipped.
        For intCount As Integer = 0 To objChildForm.ctlPreview.SelectedInstances.Count - 1
            Dim objInstance As clsInstance = objChildForm.ctlPreview.SelectedInstances.Keys.Cast(Of Object)() _
                .ElementAtOrDefault(intCount)
            If Not IsNothing(objInstance) Then
                Dim objComponent As clsComponent = objInstance.parentComponent
                If Not IsNothing(objComponent) Then
                    blnComponent = True
                    Exit For
                End If
            End If
        Next
        ' If a selected instance belongs to a component, the whole preview is redrawn. Otherwise
        ' only the component layer is redrawn and presented.
        If blnComponent Then
            objChildForm.ctlPreview.DrawPreview(False)
        Else
            objChildForm.ctlPreview.DrawComponents()
            objChildForm.ctlPreview.PutPreviewOnScreen()
        End If
        ' RefDesChanged is passed on to RefreshTree so the tree knows whether reference
        ' designators changed.
        objChildForm.ctlUDTTree.RefreshTree("", RefDesChanged, False)
        If ctlGroup.Visible Then ctlGroup.RefreshCurrentView()
    End Sub

    Private Sub ctlInstance_ClearSelectedInstances() Handles ctlInstance.ClearSelectedInstances
        ' The request to clear the selection goes straight to the active child's preview.
        objChildForm.ctlPreview.ClearSelectedInstances()
    End Sub

    Private Sub ctlComponent_Recalculated() Handles ctlComponent.Recalculated
        objChildForm.ctlPreview.DrawComponents()
        objChildForm.ctlPreview.PutPreviewOnScreen()
        ' Component, trace, pad, filled area, via, text and layer edits each refresh a named node
        ' group ("CO", "TR", "PD", "FA", "VA", "NN", "LY") with True as the third argument. Board,
        ' instance, hole, outline and file-info edits refresh with an empty key.
        objChildForm.ctlUDTTree.RefreshTree("CO", False, True)
        If ctlGroup.Visible Then ctlGroup.RefreshCurrentView()
    End Sub

    Private Sub ctlHole_CloseControl() Handles ctlHole.CloseControl
        barProperties.Visible = False
        PropertiesDockContainer.Visible = False
        DockContainerItemProperties.Visible = False
    End Sub

    Private Sub ctlHole_UpdateHoleName() Handles ctlHole.UpdateHoleName
        ' Hole names are updated in the tree without redrawing the preview.
        objChildForm.ctlUDTTree.UpdateHoleNames()
        If ctlGroup.Visible Then ctlGroup.RefreshCurrentView()
    End Sub

    Private Sub ctlHole_Recalculated() Handles ctlHole.Recalculated
        ' Both hole layers are redrawn before the single PutPreviewOnScreen.
        objChildForm.ctlPreview.DrawNonPlatedHoles()
        objChildForm.ctlPreview.DrawPlatedHoles()
        objChildForm.ctlPreview.PutPreviewOnScreen()
        objChildForm.ctlUDTTree.RefreshTree("", False, False)
        If ctlGroup.Visible Then ctlGroup.RefreshCurrentView()
    End Sub

    Private Sub ctlOutline_CloseControl() Handles ctlOutline.CloseControl
        barProperties.Visible = False
        PropertiesDockContainer.Visible = False
        DockContainerItemProperties.Visible = False
    End Sub

    Private Sub ctlOutline_Recalculated() Handles ctlOutline.Recalculated
        objChildForm.ctlPreview.DrawOutlines()
        objChildForm.ctlPreview.PutPreviewOnScreen()
        objChildForm.ctlUDTTree.RefreshTree("", False, False)
        If ctlGroup.Visible Then ctlGroup.RefreshCurrentView()
    End Sub

    Private Sub ctlFileInfo_CloseControl() Handles ctlFileInfo.CloseControl
        barProperties.Visible = False
        PropertiesDockContainer.Visible = False
        DockContainerItemProperties.Visible = False
    End Sub

    Private Sub ctlFileInfo_Recalculated() Handles ctlFileInfo.Recalculated
        ' A file-info change touches only the tree; the preview is not redrawn.
        objChildForm.ctlUDTTree.RefreshTree("", False, False)
    End Sub

    Private Sub ctlTrace_CloseControl() Handles ctlTrace.CloseControl
        barProperties.Visible = False
        PropertiesDockContainer.Visible = False
        DockContainerItemProperties.Visible = False
    End Sub

    Private Sub ctlTrace_Recalculated() Handles ctlTrace.Recalculated
        objChildForm.ctlPreview.DrawTraces()
        objChildForm.ctlPreview.PutPreviewOnScreen()
        objChildForm.ctlUDTTree.RefreshTree("TR", False, True)
        If ctlGroup.Visible Then ctlGroup.RefreshCurrentView()
    End Sub

    Private Sub ctlPad_CloseControl() Handles ctlPad.CloseControl
        barProperties.Visible = False
        PropertiesDockContainer.Visible = False
        DockContainerItemProperties.Visible = False
    End Sub

    Private Sub ctlPad_Recalculated() Handles ctlPad.Recalculated
        objChildForm.ctlPreview.DrawPads()
        objChildForm.ctlPreview.PutPreviewOnScreen()
        objChildForm.ctlUDTTree.RefreshTree("PD", False, True)
        If ctlGroup.Visible Then ctlGroup.RefreshCurrentView()
    End Sub

    Private Sub ctlFilledArea_CloseControl() Handles ctlFilledArea.CloseControl
        barProperties.Visible = False
        PropertiesDockContainer.Visible = False
        DockContainerItemProperties.Visible = False
    End Sub

    Private Sub ctlFilledArea_Recalculated() Handles ctlFilledArea.Recalculated
        objChildForm.ctlPreview.DrawFilledAreas()
        objChildForm.ctlPreview.PutPreviewOnScreen()
        objChildForm.ctlUDTTree.RefreshTree("FA", False, True)
        If ctlGroup.Visible Then ctlGroup.RefreshCurrentView()
    End Sub

    Private Sub UpdateRefDesignators() Handles objChildForm.UpdateRefDesignators
        ' The IsDisposed check keeps a late event from touching controls after this form is
        ' disposed.
        If Not Me.IsDisposed Then
            objChildForm.ctlPreview.DrawComponents()
            objChildForm.ctlPreview.DrawBoard()
            objChildForm.ctlPreview.PutPreviewOnScreen()
            ' "CO" is refreshed with True as the second argument, the same position where
            ' ctlInstance_Recalculated passes RefDesChanged.
            objChildForm.ctlUDTTree.RefreshTree("CO", True, True)
            If objRevisions.nSelectedItems > 0 Then
                ' The most recently selected item is the last one. Example: with three selected,
                ' index 2 is shown, so the properties page reflects the new designators.
                Dim objSelectedItem As clsSelectedItem = objRevisions.selectedItems(objRevisions.nSelectedItems - 1)
                If Not IsNothing(objSelectedItem) Then
                    ShowItemProperties(objSelectedItem)
                End If
            End If
            If ctlGroup.Visible Then ctlGroup.RefreshCurrentView()
        End If
    End Sub

    Private Sub ctlVia_CloseControl() Handles ctlVia.CloseControl
        barProperties.Visible = False
        PropertiesDockContainer.Visible = False
        DockContainerItemProperties.Visible = False
    End Sub

    Private Sub ctlVia_Recalculated() Handles ctlVia.Recalculated
        objChildForm.ctlPreview.DrawVias()
        objChildForm.ctlPreview.PutPreviewOnScreen()
        objChildForm.ctlUDTTree.RefreshTree("VA", False, True)
        If ctlGroup.Visible Then ctlGroup.RefreshCurrentView()
    End Sub

    Private Sub ctlText_CloseControl() Handles ctlText.CloseControl
        barProperties.Visible = False
        PropertiesDockContainer.Visible = False
        DockContainerItemProperties.Visible = False
    End Sub

    Private Sub ctlText_Recalculated() Handles ctlText.Recalculated
        objChildForm.ctlPreview.DrawAnnotations()
        objChildForm.ctlPreview.PutPreviewOnScreen()
        objChildForm.ctlUDTTree.RefreshTree("NN", False, True)
        If ctlGroup.Visible Then ctlGroup.RefreshCurrentView()
    End Sub

    Private Sub ctlLayer_CloseControl() Handles ctlLayer.CloseControl
        barProperties.Visible = False
        PropertiesDockContainer.Visible = False
        DockContainerItemProperties.Visible = False
    End Sub

    Private Sub ctlLayer_Recalculated() Handles ctlLayer.Recalculated
        ' A layer change refreshes only the "LY" tree nodes and does not redraw the preview.
        objChildForm.ctlUDTTree.RefreshTree("LY", False, True)
    End Sub
#End Region

#Region " Group Control Events "
    Private Sub ctlGroup_SelectComponent(ByRef objSelectedItem As clsSelectedItem) Handles ctlGroup.SelectComponent
        ' go to the instance properties page for this item
        SaveProperties(objSelectedItem)
        ShowItemProperties(objSelectedItem)
    End Sub

#End Region

#End Region

#Region " Board Control Events "

    Private Sub ctlBoard_SendMessage(ByVal MessageText As String, ByVal Type As Byte) Handles ctlBoard.SendMessage
        ' Board and filter messages go to the status bar, with Type forwarded unchanged.
        StatusMessage(MessageText, Type)
    End Sub

#End Region

#Region " Filters Events "
    Private Sub ctlAdvComponentFilter_Recalculated() Handles ctlAdvComponentFilter.Recalculated
        ' Filter handlers redraw only their layer and refresh the whole tree with an empty key,
        ' and unlike the property handlers they do not refresh the group view.
        objChildForm.ctlPreview.DrawComponents()
        objChildForm.ctlPreview.PutPreviewOnScreen()
        objChildForm.ctlUDTTree.RefreshTree("", False, False)
    End Sub

    Private Sub ctlAdvComponentFilter_SendMessage(ByVal MessageText As String, ByVal Type As Byte) Handles ctlAdvComponentFilter.SendMessage
        StatusMessage(MessageText, Type)
    End Sub

    Private Sub ctlPlatedFilter_Recalculated() Handles ctlPlatedFilter.Recalculated
        objChildForm.ctlPreview.DrawPlatedHoles()
        objChildForm.ctlPreview.PutPreviewOnScreen()
        objChildForm.ctlUDTTree.RefreshTree("", False, False)
    End Sub

    Private Sub ctlPlatedFilter_SendMessage(ByVal MessageText As String, ByVal Type As Byte) Handles ctlPlatedFilter.SendMessage
        StatusMessage(MessageText, Type)
    End Sub

    Private Sub ctlNonPlatedFilter_Recalculated() Handles ctlNonPlatedFilter.Recalculated
        objChildForm.ctlPreview.DrawNonPlatedHoles()
        objChildForm.ctlPreview.PutPreviewOnScreen()
        objChildForm.ctlUDTTree.RefreshTree("", False, False)
    End Sub

    Private Sub ctlNonPlatedFilter_SendMessage(ByVal MessageText As String, ByVal Type As Byte) Handles ctlNonPlatedFilter.SendMessage
        StatusMessage(MessageText, Type)
    End Sub

    Private Sub ctlOutlineFilter_Recalculated() Handles ctlOutlineFilter.Recalculated
        objChildForm.ctlPreview.DrawOutlines()
        objChildForm.ctlPreview.PutPreviewOnScreen()
        objChildForm.ctlUDTTree.RefreshTree("", False, False)
    End Sub

    Private Sub ctlTraceFilter_Recalculated() Handles ctlTraceFilter.Recalculated
        objChildForm.ctlPreview.DrawTraces()
        objChildForm.ctlPreview.PutPreviewOnScreen()
        objChildForm.ctlUDTTree.RefreshTree("", False, False)
    End Sub

    Private Sub ctlTraceFilter_SendMessage(ByVal MessageText As String, ByVal Type As Byte) Handles ctlTraceFilter.SendMessage
        StatusMessage(MessageText, Type)
    End Sub

    Private Sub ctlPadFilter_Recalculated() Handles ctlPadFilter.Recalculated
        objChildForm.ctlPreview.DrawPads()
        objChildForm.ctlPreview.PutPreviewOnScreen()
        objChildForm.ctlUDTTree.RefreshTree("", False, False)
    End Sub

    Private Sub ctlPadFilter_SendMessage(ByVal MessageText As String, ByVal Type As Byte) Handles ctlPadFilter.SendMessage
        StatusMessage(MessageText, Type)
    End Sub

    Private Sub ctlFilledAreaFilter_Recalculated() Handles ctlFilledAreaFilter.Recalculated
        objChildForm.ctlPreview.DrawFilledAreas()
        objChildForm.ctlPreview.PutPreviewOnScreen()
        objChildForm.ctlUDTTree.RefreshTree("", False, False)
    End Sub

    Private Sub ctlFilledAreaFilter_SendMessage(ByVal MessageText As String, ByVal Type As Byte) Handles ctlFilledAreaFilter.SendMessage
        StatusMessage(MessageText, Type)
    End Sub

    Private Sub ctlTextFilter_Recalculated() Handles ctlTextFilter.Recalculated
        objChildForm.ctlPreview.DrawAnnotations()
        objChildForm.ctlPreview.PutPreviewOnScreen()
        objChildForm.ctlUDTTree.RefreshTree("", False, False)
    End Sub

    Private Sub ctlTextFilter_SendMessage(ByVal MessageText As String, ByVal Type As Byte) Handles ctlTextFilter.SendMessage
        StatusMessage(MessageText, Type)
    End Sub

    Private Sub ctlViaFilter_Recalculated() Handles ctlViaFilter.Recalculated
        objChildForm.ctlPreview.DrawVias()
        objChildForm.ctlPreview.PutPreviewOnScreen()
        objChildForm.ctlUDTTree.RefreshTree("", False, False)
    End Sub

    Private Sub ctlViaFilter_SendMessage(ByVal MessageText As String, ByVal Type As Byte) Handles ctlViaFilter.SendMessage
        StatusMessage(MessageText, Type)
    End Sub

#End Region

#Region "CAD Interface Events"

    ''' <summary>
    ''' These two handlers carry no Handles clause, so they run only when attached with AddHandler.
    ''' One forwards feedback text and an image number; the other forwards progress as No of OutOf.
    ''' </summary>
    Private Sub objCADInterface_SendFeedback(MessageIn As String, ImageNo As Integer)
        ShowFeedback(MessageIn, ImageNo)
    End Sub

    Private Sub objCADInterface_SendProgress(No As Integer, OutOf As Integer)
        ProgressBarValue(No, OutOf)
    End Sub

#End Region

#End Region

    Public Sub DetachEventHandlers()
        ' Detaching is delegated to the CAD interface object.
        objCADInterface.DetachEventHandlers()
    End Sub
End Class
