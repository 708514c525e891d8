#Region "Imports"
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports VBReg = Microsoft.Win32.Registry
Imports cwPreviewCtl
Imports cwUDTTreeCtl
Imports cwUDTDEF
Imports cwOPTDEF
Imports cwLanguage
Imports swCADFunc
Imports swCADFunc.clsSWFunc
Imports _cw3DXWebClient.API.Interfaces
#End Region	'Imports

Partial Public Class frmCWMain
	Inherits Office2007RibbonForm

	''' <summary>
	''' This function is a crude implementation in absence of better solution
	''' to handle syncing and on-demand CircuitWorks workflows with CollabUI. Temporary solution and will be discard once we have the ability to embed SourceSync build in CirctiWorks executable
	''' </summary>
	Private Sub objCADInterface_ShowCollaborationUIInTaskPane()
		' In VB, And and AndAlso share precedence and run left to right. The PLM id is therefore
		' looked up only after the connector and platform state checks pass.
		If (clsOptions.Instance.IsSwXDotWorks _
			Or clsOptions.Instance.Is3DEXPConnector) _
			And clsOptions.Instance.SW3DExperienceState = swOpenState.State3DEXP _
			AndAlso String.IsNullOrEmpty(GetAssemblyDocumentPlmId()) = False Then

			Dim boardname As String = objCADInterface.GetBoardComponentName(Nothing)
			Dim formcaption As Object = objChildForm.Text

			If (clsOptions.Instance.ShowCollaborationOptionUIPage And Not (String.IsNullOrEmpty(boardname)) And Not (String.IsNullOrEmpty(formcaption))) Then

				' This keeps the text before the last hyphen, so "Board-1" becomes "Board". It is
				' then matched, ignoring case, with the caption stripped of its extension, so
				' "Board.emn" becomes "Board".
				boardname = boardname.Substring(0, boardname.LastIndexOf("-"c))
				Dim extensionIndex As Object = formcaption.LastIndexOf("."c)
				If extensionIndex <> -1 Then
					formcaption = formcaption.Substring(0, extensionIndex)
				End If
				If (boardname.ToLower = formcaption.ToLower()) Then
					objChildForm.DisplayData(True)
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Called whenever there is a new remote action from PDM and even from the launch of WindchillCollabConnector UI
	''' </summary>
	''' <remarks>
	''' Fix made for idea &quot;integration with CollabUI&quot;
	''' New implementation is done here to allow tab enable which would prevent the caching on UIWS behaviour
	''' </remarks>
	Private Sub UpdateCollaborationStatus() Handles obj3DExperiencePanel.UpdateECADTaskStatus
		'check if syncing is on or not
		Dim currentState As Integer = clsSWFunc.Instance.GetSW3DExperienceState()
		Dim BoardCompName As String = clsSWFunc.Instance.GetComponentTableName()

		' This warns and stops unless a connector is active and the platform state is State3DEXP.
		If (clsOptions.Instance.IsSwXDotWorks _
			Or clsOptions.Instance.Is3DEXPConnector) = False _
			Or clsOptions.Instance.SW3DExperienceState <> swOpenState.State3DEXP Then
			MessageBox.Show(clsLanguage.langStr(2726), clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Exit Sub
		End If

		Dim plmId As String = GetAssemblyDocumentPlmId()
		If String.IsNullOrEmpty(plmId) Then
			MessageBox.Show(clsLanguage.langStr(2816), clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			Exit Sub
		End If

		'get task info
		fetchPlatformLoginInfo(False)
		'get task status
		Dim isEcadTaskAvaialble As Boolean = platformClient.IsTaskAvailableToPull(plmId)
		'do not check if MCAD task available on every action
		If isEcadTaskAvaialble Then
			' Both branches refresh the panel, and only the flag differs.
			obj3DExperiencePanel.SetEcadTaskStatusFlag(True)
			obj3DExperiencePanel.SetECADResponseAndTaskStatus()

		Else
			obj3DExperiencePanel.SetEcadTaskStatusFlag(False)
			obj3DExperiencePanel.SetECADResponseAndTaskStatus()
		End If
	End Sub

	''' <summary>
	''' The wizard's second argument is True only when CW_SourceFile exists, is not empty and names
	''' an EDMD file.
	''' </summary>
	Public Sub ShowExportWizard()
		Dim b3DEXPState As Integer = clsSWFunc.Instance.GetSW3DExperienceState
		Dim ComponentTableName As String = clsSWFunc.Instance.GetComponentTableName()

		Dim bExists As Boolean
		Dim strSourceFile As String = objCADInterface.GetCustomProperty("", "CW_SourceFile", bExists)
		If bExists = True Then
			If Not strSourceFile = "" Then
				If EDMD.EDMDMain.IsEDMDFile(strSourceFile) Then
					objCADInterface.ShowExportWizard(False, True)
				Else
					objCADInterface.ShowExportWizard(False, False)
				End If
			Else
				objCADInterface.ShowExportWizard(False, False)
			End If
		Else
			objCADInterface.ShowExportWizard(False, False)
		End If
	End Sub

	''' <summary>
	''' Only a successful import shows the form, syncs and saves the MCAD native file. The file is
	''' saved on the platform when connected and otherwise as a local part document.
	''' </summary>
	Private Sub objCADInterface_WizardCompleted()
		Dim res As Boolean = ImportFromCAD()
		If res = True Then
			Me.Show()
			SyncToECAD(True)
			If Not objRevisions Is Nothing Then
				If (clsOptions.Instance.IsSwXDotWorks Or clsOptions.Instance.Is3DEXPConnector) And clsOptions.Instance.SW3DExperienceState = swOpenState.State3DEXP Then
					Dim filelist() As String = {objRevisions.MCADNativeFilePath}
					clsSWFunc.Instance().SaveFilesOnPlatformWithoutOpen(filelist)
				Else
					objCADInterface.SaveActivePartDoc(objRevisions.MCADNativeFilePath, False, "", False)
				End If
			End If
		End If
	End Sub

	Private Sub objCADInterface_FillMainFormHolesList(ByRef objModifiedHolesList As clsHolesList)
		objMainFormHoleslist.listNonPlatedHoles = objModifiedHolesList.listNonPlatedHoles
		objMainFormHoleslist.listPlatedHoles = objModifiedHolesList.listPlatedHoles
	End Sub

	''' <summary>
	''' Documents are closed before the download, and the assembly is reopened before
	''' UpdateEngineeringReleaseAssembly runs. The update therefore works on the copy fetched from
	''' the platform by globalPlmID.
	''' </summary>
	Private Sub CloseAndReopenEngReleaseAssembly()
		Dim AssmName As String = ""
		objCADInterface.CloseAllDocuments(AssmName)
		clsSWFunc.Instance().DownloadFileFromPlatform(globalPlmID, AssmName)
		objCADInterface.OpenAssemblyDocument(AssmName)
		UpdateEngineeringReleaseAssembly()
	End Sub

	Private Sub DestroyNotifyForAssemblyDocument()
		If IsNothing(objRevisions) = False Then
			' This runs only once a second revision exists. Trace decal options apply only when
			' the first board has traces, and the decal option is hidden when either trace bitmap
			' path is empty.
			If objRevisions.nRevisions > 1 Then
				Dim frmSummary As New frmSummary()
				If objRevisions.objECAD.Boards(0).nTraces > 0 Then
					frmSummary.UseTraceDecals = objCADInterface.useTracesDecal
					frmSummary.StoreDecalInModel = objCADInterface.storeDecalsInModel
					If objChildForm.ctlPreview.topTracesBMP = "" Or objChildForm.ctlPreview.bottomTracesBMP = "" Then
						frmSummary.showUseTraceDecalsOption = False
					End If
				End If
				frmSummary.UserCancelled = False

				'IDXv3 - [Allow continuation of packages and change revisions after synchronization
				MarkLibraryComponents(objRevisions, True, True)
				RefreshChildForms(True, True, "CO", False, False)

				'Set DecalOption for Component image preview in the model.
				objCADInterface.useTracesDecal = frmSummary.UseTraceDecals
				objCADInterface.storeDecalsInModel = frmSummary.StoreDecalInModel

				' IsAPICall is cleared only when ModelCADAssy does not return 2. A result of 2
				' leaves it set and skips the status and preview refresh.
				IsAPICall = True
				Dim iSynchDialogResult As Integer = ModelCADAssy(globalPlmID)
				If iSynchDialogResult <> 2 Then
					IsAPICall = False
					UpdateRevisionStatusAndPreview()
					FormOnTop(False)
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Revisions from a Prostep source are compared with a fresh export of the assembly and stored
	''' as a new revision. Otherwise the assembly is imported into a new child window. The function
	''' returns False whenever the import is abandoned.
	''' </summary>
	Private Function ImportFromCAD() As Boolean
		Dim Success As Boolean
		Dim ImportedObjECAD As clsECADRevisions = Nothing
		Dim hasEngineeringReleaseChanged As Boolean = False
		Dim childFormWithTwoDialogBoxes As frmCWChild
		' Import from CAD. Display a dialog?
		If IsNothing(objRevisions) Then
			childFormWithTwoDialogBoxes = OpenReferencedECADFile()
		ElseIf Not IsNothing(objRevisions.latest.objECAD.Boards(0).Components) Then
			' The associated changes of every instance in the latest revision are cleared so that
			' results from an earlier compare do not carry over.
			Dim currentComponent As clsComponent
			For Each currentComponent In objRevisions.latest.objECAD.Boards(0).Components
				For Each currentInstance As clsInstance In currentComponent.Instances
					If Not IsNothing(currentInstance.compAssociatedChanges) Then
						currentInstance.compAssociatedChanges.Clear()
					End If
				Next
			Next
		End If
		Try
			If Not objRevisions Is Nothing AndAlso IsSourceProstep(objRevisions.SourceFormat) Then
				Dim AssmName As String = GetAssemblyDocumentPlmId()

				tvProgress.Nodes.Clear()
				'obtain the new ECAD model from SW - without showing the feedback dialog!
				Dim objECADFromNewEngRelAssem As clsECADRevisions = GetobjECADfromSW(False, Success, True)
				If clsOptions.Instance.ShowErrorPrompt = True Then
					WarnImportErrors(True)
				End If
				Dim childFormWithAssemblyName As frmCWChild = Nothing
				'if childformwithtwodialogbxes is passed that means its already opened cwpackage file and reference eng release is updated with new components/new properties
				'else if there is reference to engg release assm and the package must be already opened from it
				If Not childFormWithTwoDialogBoxes Is Nothing Then
					' A child form opened at the start takes priority. Otherwise the window is
					' looked up by the board name of the fresh export.
					childFormWithAssemblyName = childFormWithTwoDialogBoxes
				ElseIf Not objECADFromNewEngRelAssem Is Nothing Then
					childFormWithAssemblyName = GetChildWindowFromBoardName(objECADFromNewEngRelAssem.BoardName)
				End If
				If Not childFormWithAssemblyName Is Nothing Then
					childFormWithAssemblyName.FillModifiedList(objMainFormHoleslist)
				End If
				'First Import from the Engg release Assembly
				If Success = True And Not childFormWithAssemblyName Is Nothing Then
					Dim CompareErrors As String = ""
					ImportedObjECAD = childFormWithAssemblyName.objRevisions
					'Some of the records n dItems values have been corrupted w.r.t holes list. That is why dialog box crashed and rematching records locations.
					objCADInterface.GetSketchIds(True, ImportedObjECAD.latest.objECAD.Boards(0).PlatedHoles)
					objCADInterface.GetSketchIds(False, ImportedObjECAD.latest.objECAD.Boards(0).NonPlatedHoles)

					' Parent-child links are added only for Cadence, and only when both the
					' imported and the exported boards have components.
					If clsOptions.Instance.UseParentChildAssociation And
									clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE" _
									AndAlso (ImportedObjECAD.latest.objECAD.Boards(0).nComponents > 0 _
									And objECADFromNewEngRelAssem.latest.objECAD.Boards(0).nComponents > 0) Then
						ImportedObjECAD.AddParentChildRelationshipToImportedRevision(objECADFromNewEngRelAssem.latest)
					End If
					' EndsWith is case-sensitive here. Only a path ending in lower-case ".idx" or
					' ".idz" (its archive) is compared with the IDX3 project and partner settings,
					' and every other path uses the defaults.
					If Not ImportedObjECAD.latest.ECADFilePath = "" And (ImportedObjECAD.latest.ECADFilePath.EndsWith(".idx") Or ImportedObjECAD.latest.ECADFilePath.EndsWith(".idz")) Then
						Success = objCompare.Compare(ImportedObjECAD.latest,
						  ImportedObjECAD.SourceAppVersion,
						  objECADFromNewEngRelAssem.latest,
						  objECADFromNewEngRelAssem.SourceAppVersion,
						  "", "", True, clsOptions.Instance.IgnoreFilteredCpts, False, CompareErrors, True, False, clsOptions.Instance.UseNewIDX3Project, clsOptions.Instance.NewIDX3ECADPARTNER, True)
						' The imported layer stack is kept when it has more layers than the MCAD
						' export or when PADSOnlyTopAndBottomLayers is set.
						If ImportedObjECAD.latest.objECAD.nLayers > objECADFromNewEngRelAssem.objECAD.nLayers Or clsOptions.Instance.PADSOnlyTopAndBottomLayers = True Then
							objCompare.objResults.objECAD.Layers = ImportedObjECAD.latest.objECAD.Layers
							objCompare.objResults.objECAD.nLayers = ImportedObjECAD.latest.objECAD.nLayers
						End If
					Else
						Success = objCompare.Compare(ImportedObjECAD.latest,
						  ImportedObjECAD.SourceAppVersion,
						  objECADFromNewEngRelAssem.latest,
						  objECADFromNewEngRelAssem.SourceAppVersion,
						  "", "", True, clsOptions.Instance.IgnoreFilteredCpts, False, CompareErrors, True, False, False, "", False)
					End If
					If Success = True Then
						' The count starts at 1 and adds 1 for each change file and each response
						' file found in the shared folder, for revisions from index 1 on. One
						' change file alone gives 2, which is even, and the import is refused when
						' the last revision is still pending and owned by MCAD. A change file plus
						' its response gives 3, which lets the import continue.
						Dim boardnumber As Integer = 1
						For count As Integer = 1 To ImportedObjECAD.nRevisions - 1
							' The shared folder and the file name are joined by plain
							' concatenation, so EDMDSharedFolder must end with a path separator
							' for the file to be found (in its archive, with the IDZ format chosen).
							If (Not String.IsNullOrEmpty(ImportedObjECAD.Revisions(count).EDMDChangeFile)) And EDMD.EDMDMain.CheckFileExists(clsOptions.Instance.EDMDSharedFolder & ImportedObjECAD.Revisions(count).EDMDChangeFile, ImportedObjECAD.Revisions(count).ECADLibraryFilePath) Then
								boardnumber += 1
							End If
							If (Not String.IsNullOrEmpty(ImportedObjECAD.Revisions(count).EDMDResponseFile)) And EDMD.EDMDMain.CheckFileExists(clsOptions.Instance.EDMDSharedFolder & ImportedObjECAD.Revisions(count).EDMDResponseFile, ImportedObjECAD.Revisions(count).ECADLibraryFilePath) Then
								boardnumber += 1
							End If
						Next
						If boardnumber Mod 2 = 0 Then
							If ImportedObjECAD.Revisions(ImportedObjECAD.nRevisions - 1).GetRevisionStatus(clsOptions.Instance.UseNewIDX3Project) = clsRevision.RevisionStatus.PENDING And ImportedObjECAD.Revisions(ImportedObjECAD.nRevisions - 1).Owner = clsRevision.RevisionOwner.MCAD Then
								MessageBox.Show(clsLanguage.langStr(3024), clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
								Return False
							End If
						End If
						' This warning does not end the method, which still returns True below.
						If objCompare.objResults.objECAD.nBoards = 0 Then
							MessageBox.Show(clsLanguage.langStr(1354), Appname, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
						Else
							' This applies only when there is more than one revision and the last
							' one is an unsynchronised, pending MCAD change. Yes overwrites that
							' revision with a copy of the result, and No or Cancel abandons the
							' import.
							If (ImportedObjECAD.Revisions(ImportedObjECAD.nRevisions - 1).GetRevisionStatus(clsOptions.Instance.UseNewIDX3Project) = clsRevision.RevisionStatus.PENDING And ImportedObjECAD.Revisions(ImportedObjECAD.nRevisions - 1).Owner = clsRevision.RevisionOwner.MCAD And ImportedObjECAD.Revisions(ImportedObjECAD.nRevisions - 1).synchronised = False) And ImportedObjECAD.nRevisions > 1 Then
								'The last change created by Design Engineer has not been synchronized yet.
								'Do you want to import the MCAD changes over the last ECAD Change ?
								If MessageBox.Show(clsLanguage.langStr(1414, ImportedObjECAD.nRevisions - 1), Appname, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
									ImportedObjECAD.Revisions(ImportedObjECAD.nRevisions - 1).objECAD = objCompare.objResults.objECAD.CopyOf
								Else
									Return False
								End If
							Else
								If clsOptions.Instance.UseParentChildAssociation And clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE" Then
									Dim PackageIsBeingModified As Boolean = ImportedObjECAD.CheckParentChildAssociationForMCAD(objCompare.objResults, objECADFromNewEngRelAssem, hasEngineeringReleaseChanged)
									'Compare both objRevisions and MCADObjRevisions before proceeding
									If PackageIsBeingModified And objRevisions.nRevisions > 0 Then
										' The compare is rerun so that objResults, which is copied
										' into the new revision below, reflects the association
										' check.
										Success = objCompare.Compare(ImportedObjECAD.latest,
						  ImportedObjECAD.SourceAppVersion,
						  objECADFromNewEngRelAssem.latest,
						  objECADFromNewEngRelAssem.SourceAppVersion,
						  "", "", True, clsOptions.Instance.IgnoreFilteredCpts, False, CompareErrors, True, False, clsOptions.Instance.UseNewIDX3Project, clsOptions.Instance.NewIDX3ECADPARTNER, True)
									End If
									' When the package is not being modified, the model is rebuilt
									' from the assembly and the import reports False.
									If PackageIsBeingModified = False Then
										Build(True, AssmName, objRevisions.MCADNativeFilePath, False)
										Return False
									End If
								End If
								' A new MCAD-owned revision holding a copy of the compare result
								' is added and accepted at once.
								Dim objRev As clsRevision = ImportedObjECAD.AddRevision
								objRev.Owner = clsRevision.RevisionOwner.MCAD
								objRev.objECAD = objCompare.objResults.objECAD.CopyOf
								ImportedObjECAD.AcceptRejectRevision(ImportedObjECAD.GetRevisionPosition(objRev), True, True, False, False, clsOptions.Instance.UseNewIDX3Project, False, "")
							End If
							' The compare leaves an unchanged board without its instance, as the updates of the model need; the revision
							' keeps it, so that the file Sync writes holds the board and its thickness.
							With ImportedObjECAD.Revisions(ImportedObjECAD.nRevisions - 1).objECAD.Boards(0)
								If .nInstances = 0 Then .AddInstance()
							End With
							childFormWithAssemblyName.SetobjRevisions(ImportedObjECAD)
							childFormWithAssemblyName.DisplayData(False)
							SetToolbars(ImportedObjECAD)
							' globalPlmID is refreshed here because
							' CloseAndReopenEngReleaseAssembly and
							' DestroyNotifyForAssemblyDocument read it. A result of 2 returns True
							' at once and skips the EngReleaseAssemID update below.
							If hasEngineeringReleaseChanged = True And clsOptions.Instance.UseParentChildAssociation And clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE" Then
								AssmName = GetAssemblyDocumentPlmId()
								globalPlmID = AssmName
								Dim iSynchDialogResult As Integer = Build(True, AssmName, objRevisions.MCADNativeFilePath, True)
								If iSynchDialogResult = 2 Then
									Return True
								End If
							End If
							If Not String.IsNullOrEmpty(engReleaseAssemId) Then
								objRevisions.EngReleaseAssemID = engReleaseAssemId
							End If
						End If
						Return True
					Else
						MessageBox.Show(CompareErrors, "CircuitWorks", MessageBoxButtons.OK, MessageBoxIcon.Warning)
					End If
					Return False
				ElseIf Success = False Then
					Return False
				End If
			End If
			' This line is also reached from the Prostep branch when the export succeeded but no
			' child window matched. In that case the code falls back to a fresh import in a new
			' window.
			Dim objECADFromSW As clsECADRevisions = GetobjECADfromSW(True, Success, True)
			If Success = True Then
				objRevisions = objECADFromSW
				' Only need to create a new child window if we actually import.
				' Use MDI to create a new Form.
				objChildForm = New frmCWChild()
				nWindows = nWindows + 1
				objChildForm.Set3dxPanelObject(obj3DExperiencePanel)
				' The first child window is maximized. Later windows take UseNewPreview, and
				' opening the second window tiles the MDI area vertically.
				If nWindows = 1 Then
					objChildForm.WindowState = FormWindowState.Maximized
				Else
					objChildForm.UseNewPreview = UseNewPreview
				End If
				objChildForm.FillModifiedList(objMainFormHoleslist)
				If String.IsNullOrEmpty(objRevisions.Title) Then
					objChildForm.FormCaption = objRevisions.BoardName
				Else
					objChildForm.FormCaption = objRevisions.Title
				End If
				objChildForm.MdiParent = Me
				objChildForm.SetobjRevisions(objRevisions)
				objChildForm.DisplayData(False)
				objChildForm.SetDirtyFlag()
				objChildForm.Visible = True
				If nWindows = 2 Then
					Me.LayoutMdi(System.Windows.Forms.MdiLayout.TileVertical)
				End If
				If clsOptions.Instance.ShowErrorPrompt Then
					WarnImportErrors(False)
				End If
				If Not String.IsNullOrEmpty(engReleaseAssemId) Then
					objRevisions.EngReleaseAssemID = engReleaseAssemId
				End If
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			' Any exception is shown in full, and the import reports False.
			ShowMessage(ex.ToString, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
			Return False
		End Try
	End Function

	''' <summary>
	''' This returns the child window for the EDMD file named by CW_SourceFile, opening the file
	''' first if no window has it. It returns Nothing when the property does not name an EDMD file.
	''' </summary>
	Public Function OpenReferencedECADFile() As frmCWChild
		Dim bExists As Boolean
		Dim strEngationgReleaseAssemblyName As String
		Dim strSourceFile As String = objCADInterface.GetCustomProperty("", "CW_SourceFile", bExists)
		Dim childFormWithstrSourceName As frmCWChild
		Dim bSourceExists As Boolean
		If Not strSourceFile = "" Then
			strEngationgReleaseAssemblyName = strSourceFile
			bSourceExists = True
		End If
		If EDMD.EDMDMain.IsEDMDFile(strSourceFile) Then
			childFormWithstrSourceName = GetChildWindowFromFileName(strSourceFile)
			If IsNothing(childFormWithstrSourceName) Then
				OpenECADFile(strSourceFile)
			End If
			childFormWithstrSourceName = GetChildWindowFromFileName(strSourceFile)
			Return childFormWithstrSourceName
		End If
		Return Nothing
	End Function

	''' <summary>
	''' This replaces strToSearch on every matching line and rewrites the file even when nothing
	''' matched. updatedLines holds 1-based line numbers: lines already listed are skipped and newly
	''' changed lines are added, so repeated calls change each line once. Attributes are reset to
	''' Normal first so that a read-only file can be written. The function returns False when the
	''' file is missing or on any exception.
	''' </summary>
	Private Function UpdateFileContent(ByVal FileName As String, ByVal strToSearch As String, ByVal strToUpdate As String, ByRef updatedLines As List(Of Integer))
		Try
			If File.Exists(FileName) Then
				File.SetAttributes(FileName, FileAttributes.Normal)
				Dim lines As List(Of String) = File.ReadAllLines(FileName).ToList()
				For i As Integer = 0 To lines.Count - 1
					If lines(i).Contains(strToSearch) Then
						If (updatedLines Is Nothing) OrElse (Not updatedLines.Contains(i + 1)) Then
							lines(i) = lines(i).Replace(strToSearch, strToUpdate)
							If updatedLines IsNot Nothing Then
								updatedLines.Add(i + 1)
							End If
						End If
					End If
				Next
				File.WriteAllLines(FileName, lines)
				Return True
			End If
			Return False
		Catch ex As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' When no document is open or the assembly is view only, Success is left untouched and an
	''' empty clsECADRevisions is returned. A failed export or an exception returns Nothing, so
	''' callers should test Success rather than the result.
	''' </summary>
	Private Function GetobjECADfromSW(ByVal ShowDialogs As Boolean, ByRef Success As Boolean, Optional ByRef IsBoardPresent As Boolean = True) As clsECADRevisions
		Dim objECADfromSW As New clsECADRevisions
		Try
			If objCADInterface.CurrentlyOpenDocument = False Then Return objECADfromSW
			If objCADInterface.IsAssemblyViewOnly Then ' Check if assembly is set to view only (5.0):
				ShowMessage(clsLanguage.langStr(1387), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
				Return objECADfromSW
			End If
			ShowFeedbackWindow(FeedbackSteps.SWCircuitBoard, ShowDialogs, True, True)
			' The previous modified hole list is cleared before the export only for the new IDX3
			' project with the Cadence partner.
			If clsOptions.Instance.UseNewIDX3Project = True And clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE" Then
				objCADInterface.CleanPreviousModifiedHoleList()
			End If
			objECADfromSW = objCADInterface.ExportAssembly(Success, False, IsBoardPresent)
			If Success = True Then
				If Not Visible Then Visible = True
				If WindowState = FormWindowState.Minimized Then
					WindowState = FormWindowState.Normal
					BringToFront()
				End If
				MarkLibraryComponents(objECADfromSW, False, False)
			Else
				objECADfromSW = Nothing
			End If
			Return objECADfromSW
		Catch ex As Exception
			ShowMessage(ex.ToString, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
			Success = False
			Return Nothing
		End Try
	End Function

End Class
