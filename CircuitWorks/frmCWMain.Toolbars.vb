' Keeps the main ribbon form's buttons, quick access toolbar, recent-file list and EDMD mailbox
' icons in step with whatever data is loaded. SetToolbars is the central routine. It works out
' from the revisions object and the open window count which buttons are enabled or checked, and it
' rebuilds the layers submenu. It then refreshes the mailbox icons and hides tabs to suit the
' application type. It does nothing while the form is hidden, so the Shown handler makes the first
' call. The localization handlers supply translated text through langStr for the ribbon's system
' strings and the built-in message box buttons.
Option Strict Off

#Region " Imports "

Imports CircuitWorks.cwLanguage.clsLanguage
Imports CircuitWorks.cwLibrary.clsIDFLib
Imports CircuitWorks.cwOPTDEF.clsOptions
Imports CircuitWorks.cwUDTDEF.clsECAD
Imports DevComponents.DotNetBar
Imports swCADFunc.clsSldWksOps
Imports System.IO

#End Region

Partial Public Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region " Member Variables "

    ''' <summary>
    ''' Holds the popup menu passed to the most recent BeforeCustomizeMenuPopup event.
    ''' </summary>
    Private QuickAccessPopUp As BaseItem
    ''' <summary>
    ''' Check boxes for the layers submenu. Index 0 is the "all layers" item, and indices 1 to
    ''' nLayers map to layers 0 to nLayers-1.
    ''' </summary>
    Private objLayersCheckBoxes() As DevComponents.DotNetBar.CheckBoxItem

    'the active child form object

    ' the active 3DEXP panel

    'number of open windows (child forms)

#End Region

#Region " Methods"

	''' <summary>
	''' Sets the colour and footer on the tooltip instance the caller passes in, so the caller must
	''' supply an existing object.
	''' </summary>
	Private Sub SetTooltipFooter(ByRef TooltipIn As SuperTooltipInfo)
		TooltipIn.Color = eTooltipColor.Office2007
		TooltipIn.FooterText = langStr(664)
	End Sub

	Private Sub RibbonMain_BeforeCustomizeMenuPopup(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.RibbonCustomizeEventArgs) Handles RibbonMain.BeforeCustomizeMenuPopup
		QuickAccessPopUp = e.PopupMenu
	End Sub

	''' <summary>
	''' Base dimensions of 96 with DPI mode make the customize dialog lay out as if designed at 96
	''' DPI and scale to the current screen DPI.
	''' </summary>
	Private Sub RibbonMain_BeforeQatCustomizeDialog(sender As Object, e As QatCustomizeDialogEventArgs) Handles RibbonMain.BeforeQatCustomizeDialog
		e.Dialog.AutoScaleDimensions = New System.Drawing.SizeF(96, 96)
		e.Dialog.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		e.Dialog.Font = New System.Drawing.Font("Segoe UI", 9)
	End Sub

	''' <summary>
	''' Updates the taskbar QAT buttons to match the supported images in the DotNetBar panel.
	''' </summary>
	Private Sub RibbonMain_AfterQatDialogChangesApplied(sender As Object, e As EventArgs) Handles RibbonMain.AfterQatDialogChangesApplied
		ConvertQATButtons()
	End Sub

	''' <summary>
	''' There is no Handles clause, so this runs only if attached with AddHandler. It ignores the
	''' event key and rewrites every ribbon system string at once.
	''' </summary>
	Private Sub RibbonMain_LocalizeString(sender As Object, e As LocalizeEventArgs)
		With RibbonMain.SystemText
			.QatCustomizeMenuLabel = String.Empty
			.QatCustomizeText = langStr(1018)
			.QatPlaceBelowRibbonText = langStr(1019)
			.QatPlaceAboveRibbonText = langStr(1020)
			.MinimizeRibbonText = langStr(1021)
			.MaximizeRibbonText = langStr(1022)
			.QatAddItemText = langStr(1033)
			.QatRemoveItemText = langStr(1034)
			' Appends ">>" to the translated Add label so the button points toward the target
			' list.
			.QatDialogAddButton = langStr(923) & " >>"
			.QatDialogRemoveButton = langStr(924)
			.QatDialogOkButton = langStr(724)
			.QatDialogCancelButton = langStr(719)
			.QatDialogCaption = langStr(1017)
			.QatDialogCategoriesLabel = langStr(1023)
			' Reuses string 1019, which is also used above as the "place below ribbon" menu text.
			.QatDialogPlacementCheckbox = langStr(1019)
		End With
	End Sub

	''' <summary>
	''' Used to change the text in the builtin DotNetBar Yes/No dialogs.
	''' </summary>
	Private Sub LocalizeString(ByVal sender As Object, ByVal e As LocalizeEventArgs)
		' Setting Handled tells DotNetBar to use LocalizedValue. Keys not matched here stay
		' unhandled and keep the library's own text. Like the handler above, this has no Handles
		' clause and must be attached elsewhere.
		If e.Key = LocalizationKeys.MessageBoxCancelButton Then
			e.LocalizedValue = langStr(719)
			e.Handled = True
		ElseIf e.Key = LocalizationKeys.MessageBoxNoButton Then
			e.LocalizedValue = langStr(734)
			e.Handled = True
		ElseIf e.Key = LocalizationKeys.MessageBoxYesButton Then
			e.LocalizedValue = langStr(732)
			e.Handled = True
		ElseIf e.Key = LocalizationKeys.MessageBoxOkButton Then
			e.LocalizedValue = langStr(724)
			e.Handled = True
		ElseIf e.Key = LocalizationKeys.QatCustomizeTooltip Then
			e.LocalizedValue = langStr(1017)
			e.Handled = True
		End If
	End Sub

	Private Sub frmCWMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
		RefreshMainForm()
		' The buttons are set here for the first time: at start-up the form was still hidden.
		SetToolbars(objRevisions)
		' The flag is raised only after the first refresh and toolbar setup have completed.
		isMainWindowOpen = True
	End Sub

#End Region

	''' <summary>
	''' Fills four fixed recent-file slots. A slot with an empty name is blanked and disabled.
	''' Otherwise Tag holds the name and the tooltip holds the path. For example, MRU2Name
	''' "board.emn" gives the text "&amp;2. board.emn", shown as "2. board.emn" with the 2 as the
	''' keyboard mnemonic.
	''' </summary>
	Private Sub RefreshMRU()
		If objMRU.MRU1Name <> "" Then
			btnMRU1.Text = "&1. " & objMRU.MRU1Name
			btnMRU1.Tag = objMRU.MRU1Name
			btnMRU1.Tooltip = objMRU.MRU1Path
			btnMRU1.Enabled = True
		Else
			btnMRU1.Text = ""
			btnMRU1.Tag = ""
			btnMRU1.Tooltip = ""
			btnMRU1.Enabled = False
		End If

		If objMRU.MRU2Name <> "" Then
			btnMRU2.Text = "&2. " & objMRU.MRU2Name
			btnMRU2.Tag = objMRU.MRU2Name
			btnMRU2.Tooltip = objMRU.MRU2Path
			btnMRU2.Enabled = True
		Else
			btnMRU2.Text = ""
			btnMRU2.Tag = ""
			btnMRU2.Tooltip = ""
			btnMRU2.Enabled = False
		End If

		If objMRU.MRU3Name <> "" Then
			btnMRU3.Text = "&3. " & objMRU.MRU3Name
			btnMRU3.Tag = objMRU.MRU3Name
			btnMRU3.Tooltip = objMRU.MRU3Path
			btnMRU3.Enabled = True
		Else
			btnMRU3.Text = ""
			btnMRU3.Tag = ""
			btnMRU3.Tooltip = ""
			btnMRU3.Enabled = False
		End If

		If objMRU.MRU4Name <> "" Then
			btnMRU4.Text = "&4. " & objMRU.MRU4Name
			btnMRU4.Tag = objMRU.MRU4Name
			btnMRU4.Tooltip = objMRU.MRU4Path
			btnMRU4.Enabled = True
		Else
			btnMRU4.Text = ""
			btnMRU4.Tag = ""
			btnMRU4.Tooltip = ""
			btnMRU4.Enabled = False
		End If

	End Sub

	''' <summary>
	''' Sets enabled and checked states for every data-dependent ribbon button. It reads the board
	''' counts from objRevisions and the display state from objChildForm. The Show buttons mirror
	''' objChildForm's current flags, so call this again after those flags change.
	''' </summary>
	Private Sub SetToolbars(ByRef objRevisions As cwUDTDEF.clsECADRevisions)

		' Stays False when there is no data, which leaves the later edit-button logic unused.
		Dim boNoChanges As Boolean = False

		' While the form is hidden nothing runs at all. The wait cursor set here is reset only at
		' the end of this block.
		If Me.Visible = True Then
			Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

			'if we are in ECAD mode, then objRevisions and nWindows are needed to determine button states.
			'if we are in library mode, then objRevisions is not required, but nWindows is.
			Dim boHaveData As Boolean
			' Data counts as present only when a revisions object exists and at least one child
			' window is open. Or evaluates both sides, which is harmless here.
			If objRevisions Is Nothing Or nWindows = 0 Then
				boHaveData = False
			Else
				boHaveData = True
			End If

			If boHaveData Then
				'Only enable edmd if we are using edmd in the settings.
				If cwOPTDEF.clsOptions.Instance.UseEDMD = True Then
					rbChanges.Enabled = True
					rbMessages.Enabled = True
					rbPlatformCollab.Enabled = True
					cwOPTDEF.clsOptions.Instance.UseEDMD = True
				Else
					rbChanges.Enabled = False
					rbMessages.Enabled = False
					rbPlatformCollab.Enabled = False
					rbTabTools.Select()
				End If

				' True when any ECAD-owned revision is checked in or pending. Or evaluates both
				' queries every time. When True, the per-entity edit buttons, btnToCAD and filter
				' import/export are disabled, while the Show toggles stay usable.
				boNoChanges = objRevisions.AnyChangesOfType(cwUDTDEF.clsRevision.RevisionStatus.CW_CKIN, cwUDTDEF.clsRevision.RevisionOwner.ECAD, cwOPTDEF.clsOptions.Instance.UseNewIDX3Project) Or objRevisions.AnyChangesOfType(cwUDTDEF.clsRevision.RevisionStatus.Pending, cwUDTDEF.clsRevision.RevisionOwner.ECAD, cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)

				'set the toolbars for the check-in part
				If objRevisions.objECAD.nBoards > 0 Then

					'Build the layers submenu
					LayersItemContainer.SubItems.Clear()
					Dim nLayerCheckBox As Integer
					' Detaches Click handlers from the previous check boxes before the array is
					' replaced, so discarded items stop calling objLayerCheckBoxes_Click. When
					' nLayers is 0 the submenu stays empty and the old array is left as it is.
					If objLayersCheckBoxes IsNot Nothing Then
						For nLayerCheckBox = 0 To objLayersCheckBoxes.Count - 1
							RemoveHandler objLayersCheckBoxes(nLayerCheckBox).Click, AddressOf objLayerCheckBoxes_Click
						Next
					End If
					If objRevisions.objECAD.nLayers > 0 Then
						' ReDim with the upper bound nLayers gives nLayers+1 slots. For 3 layers,
						' indices 0 to 3 exist and slot 0 is the "all layers" item.
						ReDim objLayersCheckBoxes(objRevisions.objECAD.nLayers)

                        'Add the word "layers"
                        objLayersCheckBoxes(0) = New DevComponents.DotNetBar.CheckBoxItem
                        ' Scales the check mark by scaleFactor. For example, a 12x12 sign with a
                        ' factor of 1.5 becomes 18x18.
                        objLayersCheckBoxes(0).CheckSignSize = New Drawing.Size(objLayersCheckBoxes(0).CheckSignSize.Width * scaleFactor, objLayersCheckBoxes(0).CheckSignSize.Height * scaleFactor)
                        LayersItemContainer.SubItems.Add(objLayersCheckBoxes(0))
                        objLayersCheckBoxes(0).Text = " " & langStr(1602)
                        ' Keeps the submenu open after a click, so several layers can be toggled
                        ' in a row.
                        objLayersCheckBoxes(0).AutoCollapseOnClick = False
                        ' The "all layers" item is checked only when every layer is visible. For
                        ' example, 4 visible of 5 leaves it unchecked.
                        If objRevisions.objECAD.nVisibleLayers = objRevisions.objECAD.nLayers Then
                            objLayersCheckBoxes(0).Checked = True
                        Else
                            objLayersCheckBoxes(0).Checked = False
                        End If
                        ' Tag 0 lets the shared click handler tell the "all layers" item apart
                        ' from single layers.
                        objLayersCheckBoxes(0).Tag = 0
                        AddHandler objLayersCheckBoxes(0).Click, AddressOf objLayerCheckBoxes_Click


                        'now add the individual layers
                        For nLayerCheckBox = 0 To objRevisions.objECAD.nLayers - 1
                            objLayersCheckBoxes(nLayerCheckBox + 1) = New DevComponents.DotNetBar.CheckBoxItem
                            objLayersCheckBoxes(nLayerCheckBox + 1).CheckSignSize = New Drawing.Size(objLayersCheckBoxes(nLayerCheckBox + 1).CheckSignSize.Width * scaleFactor, objLayersCheckBoxes(nLayerCheckBox + 1).CheckSignSize.Height * scaleFactor)
                            LayersItemContainer.SubItems.Add(objLayersCheckBoxes(nLayerCheckBox + 1))
                            objLayersCheckBoxes(nLayerCheckBox + 1).Text = " " & objRevisions.objECAD.Layers(nLayerCheckBox).name
                            objLayersCheckBoxes(nLayerCheckBox + 1).AutoCollapseOnClick = False
                            objLayersCheckBoxes(nLayerCheckBox + 1).Tag = nLayerCheckBox + 1    'offset by 1 because of the "Layers" item
                            AddHandler objLayersCheckBoxes(nLayerCheckBox + 1).Click, AddressOf objLayerCheckBoxes_Click
                        Next
                    End If

                    'models (components)
                    If objRevisions.objECAD.Boards(0).nComponents > 0 Then
                        ' Only the first board's counts are consulted for every entity group
                        ' below. Each group follows the same rule: the edit button needs no
                        ' outstanding changes, and the Show toggle is enabled and mirrors the
                        ' child form's flag.
                        btnComponents.Enabled = Not boNoChanges
                        btnShowComponents.Enabled = True
                        btnShowComponents.Checked = objChildForm.ShowingComponents
                    Else
                        btnComponents.Enabled = False
                        btnShowComponents.Enabled = False
                    End If

                    'non-plated holes
                    If objRevisions.objECAD.Boards(0).nNonPlatedHoles > 0 Then
                        btnNonPlated.Enabled = Not boNoChanges
                        btnShowNonPlatedHoles.Enabled = True
                        btnShowNonPlatedHoles.Checked = objChildForm.ShowingNonPlatedHoles
                    Else
                        btnNonPlated.Enabled = False
                        btnShowNonPlatedHoles.Enabled = False
                    End If

                    'plated holes
                    If objRevisions.objECAD.Boards(0).nPlatedHoles > 0 Then
                        btnPlated.Enabled = Not boNoChanges
                        btnShowPlatedHoles.Enabled = True
                        btnShowPlatedHoles.Checked = objChildForm.ShowingPlatedHoles
                    Else
                        btnPlated.Enabled = False
                        btnShowPlatedHoles.Enabled = False
                    End If

                    'outlines (keepouts)
                    If objRevisions.objECAD.Boards(0).nKeepouts > 0 Then
                        btnOutlines.Enabled = Not boNoChanges
                        btnShowKeepouts.Enabled = True
                        btnShowKeepouts.Checked = objChildForm.ShowingOutlines
                    Else
                        btnOutlines.Enabled = False
                        btnShowKeepouts.Enabled = False
                    End If

                    'traces
                    If objRevisions.objECAD.Boards(0).nTraces > 0 Then
                        btnTraces.Enabled = Not boNoChanges
                        btnShowTraces.Enabled = True
                        btnShowTraces.Checked = objChildForm.ShowingTraces
                    Else
                        btnTraces.Enabled = False
                        btnShowTraces.Enabled = False
                    End If

                    ' AndAlso short-circuits the test. Revert is enabled only for an .idx file, in
                    ' any letter case, whose last revision (index nRevisions-1) is MCAD-owned and
                    ' checked in.
                    If objRevisions.ECADFilePath.EndsWith(".idx", StringComparison.InvariantCultureIgnoreCase) AndAlso
                        objRevisions.Revisions(objRevisions.nRevisions - 1).Owner = cwUDTDEF.clsRevision.RevisionOwner.MCAD AndAlso
                        objRevisions.Revisions(objRevisions.nRevisions - 1).GetRevisionStatus(cwOPTDEF.clsOptions.Instance.UseNewIDX3Project) = cwUDTDEF.clsRevision.RevisionStatus.CW_CKIN Then
                        btnRevertMCADChanges.Enabled = True
                    Else
                        btnRevertMCADChanges.Enabled = False
                    End If

                    'pads
                    If objRevisions.objECAD.Boards(0).nPads > 0 Then
                        btnPads.Enabled = Not boNoChanges
                        btnShowPads.Enabled = True
                        btnShowPads.Checked = objChildForm.ShowingPads
                    Else
                        btnPads.Enabled = False
                        btnShowPads.Enabled = False
                    End If

                    'filled areas
                    If objRevisions.objECAD.Boards(0).nFilledAreas > 0 Then
                        btnFilledAreas.Enabled = Not boNoChanges
                        btnShowFilledAreas.Enabled = True
                        btnShowFilledAreas.Checked = objChildForm.ShowingFilledAreas
                    Else
                        btnFilledAreas.Enabled = False
                        btnShowFilledAreas.Enabled = False
                    End If

                    'Annotations
                    If objRevisions.objECAD.Boards(0).nNotes > 0 Then
                        btnNotes.Enabled = Not boNoChanges
                        btnShowNotes.Enabled = True
                        btnShowNotes.Checked = objChildForm.ShowingAnnotations
                    Else
                        btnNotes.Enabled = False
                        btnShowNotes.Enabled = False
                    End If

                    'Vias
                    If objRevisions.objECAD.Boards(0).nVias > 0 Then
                        btnVias.Enabled = Not boNoChanges
                        btnShowVias.Enabled = True
                        btnShowVias.Checked = objChildForm.ShowingVias
                    Else
                        btnVias.Enabled = False
                        btnShowVias.Enabled = False
                    End If

                    ' The layers toggle needs more than one layer. A single-layer board leaves it
                    ' disabled.
                    If objRevisions.objECAD.nLayers > 1 Then
                        btnShowLayers.Enabled = True
                        btnShowLayers.Checked = objChildForm.ShowingLayers
                    Else
                        btnShowLayers.Enabled = False
                    End If

                    btnProperties.Enabled = True

                End If 'nBoards > 0

                ' btnToCAD and the 3DEXPERIENCE panel's build-model button are always switched
                ' together.
                If boNoChanges Then
                    btnToCAD.Enabled = False
                    obj3DExperiencePanel.SetEnableDisableBuildModelBtnInSW(False)
                Else
                    btnToCAD.Enabled = True
                    obj3DExperiencePanel.SetEnableDisableBuildModelBtnInSW(True)
                End If

                'enable the tools to save to BMP and cmp parts for PROTEL and P-CAD
                Dim strExtension As String = Path.GetExtension(objRevisions.ECADFilePath).ToLower
                ' The extension is lowercased before comparing, so "Board.BRD" yields ".brd" and
                ' enables the button. Path.GetExtension includes the leading dot.
                If strExtension = ".emn" Or strExtension = ".brd" Or strExtension = ".bdf" Or strExtension = ".idb" Then
                    btnToBMPart.Enabled = True
                Else
                    btnToBMPart.Enabled = False
                End If

                'Set Show origins
                btnShowOrigins.Enabled = True
                ' Origins, filtered items and reference designators do not depend on the board
                ' count. They only need data.
                btnShowOrigins.Checked = objChildForm.ShowingOrigins

                'Set Show Filtered
                btnShowFiltered.Enabled = True
                btnShowFiltered.Checked = objChildForm.ShowingFiltered

                'refDes indicator
                btnShowRefDes.Enabled = True
                btnShowRefDes.Checked = objChildForm.ShowingRefDes

                'view position
                btnTopView.Checked = objChildForm.ShowingTop
                ' Top and bottom view are driven by one flag, so exactly one of them is checked.
                btnBottomView.Checked = Not objChildForm.ShowingTop

                'only set sync when the changes tab is visible (EDMD in use)
                If rbTabChanges.Visible Then
                    ' When the changes tab is hidden, btnSync keeps whatever state it already had.
                    btnSync.Enabled = objRevisions.ReadyToSync(cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                End If
                btnImportFilters.Enabled = Not boNoChanges
                btnExportFilters.Enabled = Not boNoChanges
            Else
                ' With no data, the entity, display, save-to-CAD, sync and filter buttons are
                ' disabled. btnToBMPart, btnRevertMCADChanges and the EDMD ribbon buttons are not
                ' touched here.
                btnComponents.Enabled = False
                btnShowComponents.Enabled = False
                btnNonPlated.Enabled = False
                btnShowNonPlatedHoles.Enabled = False
                btnPlated.Enabled = False
                btnShowPlatedHoles.Enabled = False
                btnOutlines.Enabled = False
                btnShowKeepouts.Enabled = False
                btnShowTraces.Enabled = False
                btnTraces.Enabled = False
                btnShowPads.Enabled = False
                btnPads.Enabled = False
                btnShowFilledAreas.Enabled = False
                btnFilledAreas.Enabled = False
                btnShowVias.Enabled = False
                btnVias.Enabled = False
                btnShowNotes.Enabled = False
                btnNotes.Enabled = False
                btnShowLayers.Enabled = False
                btnProperties.Enabled = False
                btnToCAD.Enabled = False
                btnShowOrigins.Enabled = False
                btnShowRefDes.Enabled = False
                btnShowFiltered.Enabled = False
                btnSync.Enabled = False
                btnImportFilters.Enabled = False
                btnExportFilters.Enabled = False

            End If 'HaveData

            'enable the VIEW toolbar
            btnRedraw.Enabled = boHaveData
            ' The view, save and print buttons follow boHaveData in both branches above.
            btnZoomExtents.Enabled = boHaveData
            btnZoomWindow.Enabled = boHaveData
            btnZoom.Enabled = boHaveData
            btnPan.Enabled = boHaveData
            btnTopView.Enabled = boHaveData
            btnBottomView.Enabled = boHaveData

            'enable the SAVE toolbar
            btnSave.Enabled = boHaveData
            btnSaveMain.Enabled = boHaveData
            btnSaveAs.Enabled = boHaveData

            btnPrint.Enabled = boHaveData
            btnPrintPreview.Enabled = boHaveData
            rbSelectFilter.Enabled = boHaveData

            'enable the WINDOW toolbar
            If (nWindows > 1) And boHaveData Then
                ' Arranging needs at least two windows, and compare needs exactly two. For
                ' example, 3 open windows enable arranging but leave btnCompare disabled.
                btnHorizontal.Enabled = True
                btnVertical.Enabled = True
                btnArrange.Enabled = True
                If nWindows = 2 Then
                    btnCompare.Enabled = True
                Else
                    btnCompare.Enabled = False
                End If
            Else
                btnHorizontal.Enabled = False
                btnVertical.Enabled = False
                btnArrange.Enabled = False
                btnCompare.Enabled = False
            End If

            'set the EDMD mailbox icons
            SetEDMDMailIcons()

            ' Clears the status bar once the refresh is finished.
            StatusMessage("", 0)

            ' Library and Integrated modes both hide the library and SOLIDWORKS tabs, and Library
            ' also hides the save buttons. Other app types leave visibility unchanged, and nothing
            ' here shows hidden items again.
            Select Case cwOPTDEF.clsOptions.Instance.AppType
                Case cwOPTDEF.clsOptions.eAppType.Library
                    rbLibrary.Visible = False
                    rbSolidWorks.Visible = False
                    btnSave.Visible = False
                    btnSaveMain.Visible = False
                    btnSaveAs.Visible = False

                Case cwOPTDEF.clsOptions.eAppType.Integrated
                    rbLibrary.Visible = False
                    rbSolidWorks.Visible = False

            End Select

			' Restores the cursor set at the start of the visible-form block.
			Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        End If ' me.visible

    End Sub 'SetToolbars

    ''' <summary>
    ''' Set the Pan, Zoom, Zoom Window toolbars.
    ''' </summary>
    ''' <param name="PanMode">Hardcoded ProE pan enumerator</param>
    Private Sub SetPreviewToolbars(ByVal PanMode As Byte)

        'set the PRE toolstrip
        Select Case PanMode
            ' Codes 1, 2 and 3 check exactly one of pan, zoom and zoom window. Any other value,
            ' such as 0, unchecks all three.
            Case 1  'pan
                btnPan.Checked = True
                btnZoomWindow.Checked = False
                btnZoom.Checked = False

            Case 2  'zoom
                btnPan.Checked = False
                btnZoomWindow.Checked = False
                btnZoom.Checked = True

            Case 3  'zoom window
                btnPan.Checked = False
                btnZoomWindow.Checked = True
                btnZoom.Checked = False

            Case Else
                btnPan.Checked = False
                btnZoomWindow.Checked = False
                btnZoom.Checked = False

        End Select

    End Sub

    ''' <summary>
    ''' Sets the EDMD Mailbox icons to show if anything has been sent to or from CircuitWorks.
    ''' </summary>
    Private Sub SetEDMDMailIcons()

        ' When EDMD is off the icons are left as they are. A Nothing result from GetMessages means
        ' the plain icon is shown, and any other result shows the "new" icon.
        If cwOPTDEF.clsOptions.Instance.UseEDMD Then
			' Logic to change to newMsgs and sentMsgs image Icons based on messages list
			If cwEDMDUDT.Messaging.GetMessages(cwOPTDEF.clsOptions.Instance.EDMDSharedFolder, False, False, 0) Is Nothing Then
                btnInbox.Image = objDPIHelper.GetImageResource(rm, "I_CWInbox")
            Else
                btnInbox.Image = objDPIHelper.GetImageResource(rm, "Inbox2_new")
            End If
			' A last argument of 1 queries the sent side of the same folder.
			If cwEDMDUDT.Messaging.GetMessages(cwOPTDEF.clsOptions.Instance.EDMDSharedFolder, False, False, 1) Is Nothing Then
                'mailbox icon
                btnSentItems.Image = objDPIHelper.GetImageResource(rm, "I_CWSentItems")
            Else
                ' This image comes straight from the resource manager, unlike the other three
                ' icons, which go through objDPIHelper.
                btnSentItems.Image = CType(rm.GetObject("Sent_Items_new_16x16"), Image)
            End If
        End If

    End Sub

End Class ' frmCWMain
