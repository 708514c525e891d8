' Builds the CAD model from the loaded ECAD revisions. Build decides whether an open assembly is
' updated in place, closed and rebuilt, or modelled from scratch, and returns 0 for a stop or
' failure, 1 for a finished build, and 2 when the assembly was saved, closed and reopened. A full
' build runs the warning summary dialog, marks library components and then calls ModelCADAssy.
' BuildCADModels walks one component type, builds each unbuilt, unfiltered item through
' StartComponentBuildProcess and copies the new CADPath into the latest revision.
' DeleteExistingBoardPart removes stale board part files before a rebuild, and
' UpdateRevisionStatusAndPreview accepts pending revision changes afterwards; all of them share
' form state such as objRevisions, objCADInterface, objChildForm and cadPathList.
Option Strict Off
Option Explicit On

Imports cw3DXWebClient
Imports belbeLor
Imports cwIDF4UDT
Imports cwIDFUDT
Imports cwLanguage
Imports cwOPTDEF
Imports cwOptions
Imports cwUDTDEF
Imports cwUDTTreeCtl
Imports swCADFunc
Imports System.Threading
Imports System.IO
Imports System.Collections.Generic

Partial Public Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "Member Variables (Private)"

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Returns 0 in each of these cases: the PDM vault is not connected, UpdateAssembly fails, an
    ''' open document is not of type 2, the summary is cancelled, or anything throws. Returns 2
    ''' after the save-close-reopen path and 1 otherwise. plmId is passed by reference on to
    ''' ModelCADAssy, and a non-empty AssemblyPath on an API call is where the active part is saved
    ''' before closing.
    ''' </summary>
    Public Function Build(ByVal SuppressWarnings As Boolean, ByRef plmId As String, Optional ByVal AssemblyPath As String = "", Optional ByVal showAssemUpdateMsg As Boolean = True) As Integer
        Dim currentDocType As Byte
        ' updateDone marks that the open assembly was already closed for a rebuild; it skips the
        ' in-place update, suppresses the summary dialog and raises IsAPICall around modelling.
        Dim updateDone As Boolean = False
        Try

            'Empty cad path list at the beginning of any build process
            cadPathList.Clear()
            clsSWFunc.Instance().GetSW3DExperienceState()

            clsSWFunc.Instance.GetComponentTableName()

            ' This check comes before anything is closed or deleted, so a disconnected vault ends
            ' the build with only an information message and a result of 0.
            If clsOptions.Instance.UseEnterprisePDM Then
                Dim ret = objDatabase.IsPDMConnected("", "", clsOptions.Instance.ENTVaultViewName)
                If Not ret Then
                    ShowMessage(langStr(2941, ShortAppname), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Return 0
                End If
            End If

            ' A value of 0 skips the in-place update branch below; 2 is the only type that can be
            ' updated, and any other positive value ends in a warning.
            currentDocType = objCADInterface.CurrentlyOpenDocument2()

            ' The rebuild path needs the new IDX3 project option, a type 2 document and at least
            ' two revisions; the latest revision, index nRevisions - 1, decides what happens.
            If clsOptions.Instance.UseNewIDX3Project And currentDocType = 2 AndAlso objRevisions.nRevisions > 1 Then
                Dim isCADPartner3DEXPConnector As Boolean = False
                ' The latest revision is flagged when its Owner is 1, it has an EDMD response
                ' file, and its response system is set and differs from the one literal system
                ' name excluded here.
                If clsOptions.Instance.UseNewIDX3Project AndAlso (objRevisions.Revisions(objRevisions.nRevisions - 1).Owner = 1 And objRevisions.Revisions(objRevisions.nRevisions - 1).EDMDResponseFile <> "" And objRevisions.Revisions(objRevisions.nRevisions - 1).EDMDResponseSystem <> "" And objRevisions.Revisions(objRevisions.nRevisions - 1).EDMDResponseSystem <> "SOLIDWORKS") Then
                    isCADPartner3DEXPConnector = True
                End If
                ' An unsynchronised or flagged latest revision cannot be updated in place, so the
                ' open assembly is cleaned up and closed and its board part files are deleted to
                ' force a rebuild.
                If Not objRevisions.Revisions(objRevisions.nRevisions - 1).synchronised Or isCADPartner3DEXPConnector Then
                    ' Board 0 is captured before documents are closed so DeleteExistingBoardPart
                    ' can still reach its file names afterwards.
                    Dim objComponent As clsBaseComponent = objRevisions.objECAD.Boards(0)
                    Dim AssemblyFileName As String
                    AssemblyFileName = objCADInterface.GetActiveDocName()
                    ' With either integration flag set and SW3DExperienceState 1, the assembly is
                    ' saved first and its id kept in globalPlmID. The rebuild is then handed to
                    ' CloseAndReopenEngReleaseAssembly, so Build returns 2 without modelling here.
                    If (clsOptions.Instance.IsSwXDotWorks Or clsOptions.Instance.Is3DEXPConnector) And clsOptions.Instance.SW3DExperienceState = 1 And objRevisions.nRevisions > 1 Then
                        objCADInterface.CleanupActiveEngineeringReleaseAssembly()
                        Dim AssemblyFilePath As String = objCADInterface.GetActiveDocPath()
                        Dim AssemblyId As String = ""
                        objCADInterface.SaveActiveDocumentTo3DExperience(AssemblyFilePath, AssemblyId)
                        globalPlmID = AssemblyId
                        objCADInterface.CloseAllDocuments(AssemblyFileName)
                        ' The pauses give the closed documents time before the deletes and the
                        ' reopen run.
                        Threading.Thread.Sleep(1000)
                        DeleteExistingBoardPart(objComponent)
                        Call DestroyNotifyForAssemblyDocument()
                        Threading.Thread.Sleep(2000)
                        CloseAndReopenEngReleaseAssembly()
                        Return 2
                    Else
                        ' Otherwise the assembly is closed locally and updateDone is set, so the
                        ' build skips the in-place update and falls through to a full remodel
                        ' without the summary dialog.
                        objCADInterface.CleanupActiveEngineeringReleaseAssembly()

                        Dim activeAssemblyPath = objCADInterface.GetActiveDocPath()
                        objCADInterface.CloseAllDocuments(AssemblyFileName)
                        updateDone = True
                        DeleteExistingBoardPart(objComponent)
                    End If
                End If
            End If
            ' An already open assembly is updated rather than rebuilt, unless it was just closed
            ' above or a revert of MCAD changes is under way. On success the code jumps straight
            ' to the toolbar and decal step, skipping the summary and ModelCADAssy.
            If currentDocType > 0 And Not updateDone And Not isRevertMCADChangesBtnClicked Then
                If currentDocType = 2 Then
                    Dim returnVal As Boolean = UpdateAssembly(objRevisions, showAssemUpdateMsg)
                    If Not returnVal Then
                        Return 0
                    End If
                    GoTo UpdateToolbars
                Else
                    ' Any other open document type cannot be updated; the two message parts are
                    ' joined with a line break and the build stops with 0.
                    Dim Msg1 As String = langStr(2405, Appname, CADSystemName)
                    Dim Msg2 As String = langStr(2406, CADSystemName)
                    Dim FullMsg As New String(CType(Msg1 & vbCrLf & Msg2, Char()))
                    ShowMessage(FullMsg, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Return 0
                End If
            End If

            ' On a revert the open assembly is closed and handled like the rebuild case, so it is
            ' modelled again from the revision data without the summary dialog.
            If isRevertMCADChangesBtnClicked Then
                Dim AssemblyFileName As String
                AssemblyFileName = objCADInterface.GetActiveDocName()
                objCADInterface.CloseAllDocuments(AssemblyFileName)
                Thread.Sleep(100)
                updateDone = True
            End If

            ' ModelCreated can only become true in the last branch below, where the part at
            ' AssemblyPath is opened and then passed through UpdateAssembly. When it is true, the
            ' summary and ModelCADAssy are skipped and only the status refresh runs.
            Dim ModelCreated As Boolean = False
            ' If user wants to create revision from 3dSoftware model directly
            ' For NON - Enterprise mode 
            If Not clsOptions.Instance().UseEDMD Then
            ElseIf objRevisions.nRevisions = 1 Or (objRevisions.nRevisions > 1 And (objRevisions.latest.objECAD.Boards(0).nComponents > 0 Or objRevisions.Revisions(objRevisions.nRevisions - 1).objECAD.Boards(0).Shape.nExtrusions >= 1 Or objRevisions.Revisions(objRevisions.nRevisions - 1).objECAD.Boards(0).nPlatedHoles >= 0 Or objRevisions.Revisions(objRevisions.nRevisions - 1).objECAD.Boards(0).nNonPlatedHoles >= 0)) Then

                ModelCreated = False
            Else
                If isUpdateAssemblyRequired Then
                    ModelCreated = objCADInterface.OpenCADPart(AssemblyPath, "")
                    If (ModelCreated) Then
                        ModelCreated = UpdateAssembly(objRevisions, True)
                    End If
                End If
            End If

            ' Full modelling: the summary dialog gathers warnings and the trace decal choices,
            ' library components are marked, and then ModelCADAssy builds the assembly.
            If Not ModelCreated Then

                '---------------------------------------------------------------------------
                ' Show the warning messages
                '---------------------------------------------------------------------------
                Dim oSummary As New frmSummary
                ' Take a look for board outline
                If objRevisions.objECAD.Boards(0).nTraces > 0 Then
                    ' The decal settings are preset from the CAD interface so the dialog starts
                    ' from the current choice. The decal option is turned off when either the top
                    ' or bottom trace bitmap is missing in the preview.
                    oSummary.UseTraceDecals = objCADInterface.useTracesDecal
                    oSummary.StoreDecalInModel = objCADInterface.storeDecalsInModel
                    If (objChildForm.ctlPreview.topTracesBMP = "" Or objChildForm.ctlPreview.bottomTracesBMP = "") Then
                        oSummary.showUseTraceDecalsOption = False
                    End If
                End If

                ' The dialog is shown only when warnings are not suppressed and no
                ' close-and-rebuild took place; in every other case the build goes on as if the
                ' user had accepted.
                If SuppressWarnings Then
                    oSummary.UserCancelled = False
                Else
                    If Not updateDone Then
                        oSummary.ShowWarnings(objRevisions.objECAD)
                        oSummary.ShowDialog()
                    Else
                        oSummary.UserCancelled = False
                    End If
                End If
                If oSummary.UserCancelled Then
                    oSummary.Dispose()
                    Return 0
                End If

                If oSummary.NoBoard Then
                    objRevisions.objECAD.Boards(0).Buildstatus = 0
                End If
                ' End showing waring summary
                '---------------------------------------------------------------------------
                ' pre Build models 
                Call MarkLibraryComponents(objRevisions, True, True)
                ' Mark Components with no IDF Model 
                Call RefreshChildForms(True, True, "CO", False, False)

                ' The user's decal choices are copied back before the dialog is disposed; together
                ' they later decide whether the trace bitmaps are moved to the temp folder.
                objCADInterface.useTracesDecal = oSummary.UseTraceDecals
                objCADInterface.storeDecalsInModel = oSummary.StoreDecalInModel
                oSummary.Dispose()

                ' IsAPICall is raised only around ModelCADAssy after a close-and-rebuild and is
                ' lowered right after, so only that remodel runs as an API call.
                If updateDone Then
                    Me.IsAPICall = True
                End If
                ' Cad models can be ready here -> begin modeling
                Call ModelCADAssy(plmId)

                If updateDone Then
                    Me.IsAPICall = False
                End If

                ' Summary has finished and modeling has started here
                UpdateRevisionStatusAndPreview()
            Else
                ' With ModelCreated true, the revision status and preview are still refreshed.
                UpdateRevisionStatusAndPreview()
            End If
            FormOnTop(False)
            ' Finished Model Main Board, models of components
            ' Should be on the top of traces decals
UpdateToolbars:
            ' Reached both after normal modelling and by the jump from a successful in-place
            ' update.
            SetToolbars(objRevisions)

            ' When decals are stored in the model, the generated top and bottom trace bitmaps are
            ' moved into the temp folder under their own file names, overwriting earlier copies.
            ' Attributes are reset to Normal so the delete succeeds, and any I/O error is ignored.
            If (objCADInterface.useTracesDecal And objCADInterface.storeDecalsInModel) Then
                Try
                    Dim strTempPath As String = System.IO.Path.GetTempPath()
                    Dim topTracesBMPFileName As String
                    Dim bottomTracesBMPFileName As String
                    Dim ichar As Char = Path.DirectorySeparatorChar
                    ' If there is no separator, LastIndexOf gives -1 and Substring(0) keeps the
                    ' whole string. For example, C:\work\top.bmp becomes top.bmp, which is then
                    ' placed under the temp path.
                    Dim LastSlashIndex As Integer = objCADInterface.topTracesBMP.LastIndexOf(ichar)
                    topTracesBMPFileName = objCADInterface.topTracesBMP.Substring(LastSlashIndex + 1)
                    topTracesBMPFileName = strTempPath & topTracesBMPFileName

                    If File.Exists(objCADInterface.topTracesBMP) Then
                        File.SetAttributes(objCADInterface.topTracesBMP, FileAttributes.Normal)
                        'Move file to temp directory since the porced file is deleted after second build
                        File.Copy(objCADInterface.topTracesBMP, topTracesBMPFileName, True)
                        File.Delete(objCADInterface.topTracesBMP)
                    End If
                    ' The bottom bitmap gets the same move, with the same handling when no
                    ' separator is found.
                    LastSlashIndex = objCADInterface.bottomTracesBMP.LastIndexOf(ichar)
                    bottomTracesBMPFileName = objCADInterface.bottomTracesBMP.Substring(LastSlashIndex + 1)
                    bottomTracesBMPFileName = strTempPath & bottomTracesBMPFileName

                    If File.Exists(objCADInterface.bottomTracesBMP) Then
                        File.SetAttributes(objCADInterface.bottomTracesBMP, FileAttributes.Normal)
                        'Move file to temp directory since the processed file is deleted after second build
                        File.Copy(objCADInterface.bottomTracesBMP, bottomTracesBMPFileName, True)
                        File.Delete(objCADInterface.bottomTracesBMP)
                    End If
                Catch ex As Exception

                End Try
            End If
            ' For API calls with a target path, the active part is saved there and closed, and the
            ' child form is closed as well.
            If IsAPICall And AssemblyPath <> "" Then
                objCADInterface.SaveActivePartDoc(AssemblyPath, True, "", False)
                objCADInterface.CloseActiveDoc(True)
                objChildForm.Close()

            End If
            Return 1
        Catch
            ' Any exception anywhere in the build ends as 0, the same result as a cancel.
            Return 0
        End Try

    End Function

#End Region

#Region "Private Functions (Not Called Externally)"

    ''' <summary>
    ''' Handles only board components and removes stale board part files so a rebuild cannot pick
    ''' them up. It deletes the Name-based file, the title- and board-name-based files in both the
    ''' board and the assembly model folders, and board 0's CADPath. Any exception silently stops
    ''' the remaining deletes.
    ''' </summary>
    Private Sub DeleteExistingBoardPart(ByRef ModelIn As clsBaseComponent)
        If ModelIn.Type = clsBaseComponent.ComponentType.Board Then
            Try
                Dim deleteFilePath As String = ""
                ' ModelIn.Name is used as a path without extension; for example C:\boards\main
                ' becomes C:\boards\main followed by CADPartExt.
                If Directory.Exists(Path.GetDirectoryName(ModelIn.Name)) Then
                    deleteFilePath = ModelIn.Name & clsOptions.Instance.CADPartExt
                    If File.Exists(deleteFilePath) Then
                        File.SetAttributes(deleteFilePath, FileAttributes.Normal)
                        File.Delete(deleteFilePath)
                    End If
                End If

                If Not String.IsNullOrEmpty(objRevisions.Title) Then
                    ' RemoveInvalidChars turns the title into a usable file name, and the same
                    ' name is tried in both BoardPath and AssyModelsPath.
                    deleteFilePath = clsLocalOptions.Instance.BoardPath & RemoveInvalidChars(objRevisions.Title) & clsOptions.Instance.CADPartExt
                    If File.Exists(deleteFilePath) Then
                        File.SetAttributes(deleteFilePath, FileAttributes.Normal)
                        File.Delete(deleteFilePath)
                    End If
                    deleteFilePath = clsLocalOptions.Instance.AssyModelsPath & RemoveInvalidChars(objRevisions.Title) & clsOptions.Instance.CADPartExt
                    If File.Exists(deleteFilePath) Then
                        File.SetAttributes(deleteFilePath, FileAttributes.Normal)
                        File.Delete(deleteFilePath)
                    End If
                End If

                If Not String.IsNullOrEmpty(objRevisions.BoardName) Then
                    deleteFilePath = clsLocalOptions.Instance.BoardPath & RemoveInvalidChars(objRevisions.BoardName) & clsOptions.Instance.CADPartExt
                    If File.Exists(deleteFilePath) Then
                        File.SetAttributes(deleteFilePath, FileAttributes.Normal)
                        File.Delete(deleteFilePath)
                    End If
                    deleteFilePath = clsLocalOptions.Instance.AssyModelsPath & RemoveInvalidChars(objRevisions.BoardName) & clsOptions.Instance.CADPartExt
                    If File.Exists(deleteFilePath) Then
                        File.SetAttributes(deleteFilePath, FileAttributes.Normal)
                        File.Delete(deleteFilePath)
                    End If
                End If
                ' CADPath is deleted only when it has a directory part, so an empty path or a bare
                ' file name is left alone.
                If Not String.IsNullOrEmpty(Path.GetDirectoryName(objRevisions.objECAD.Boards(0).CADPath)) Then
                    If File.Exists(objRevisions.objECAD.Boards(0).CADPath) Then
                        File.SetAttributes(objRevisions.objECAD.Boards(0).CADPath, FileAttributes.Normal)
                        File.Delete(objRevisions.objECAD.Boards(0).CADPath)
                    End If
                End If

            Catch ex As Exception
                'Do nothing
            End Try
        End If
    End Sub

    Private Sub UpdateRevisionStatusAndPreview()
        If Not objRevisions Is Nothing Then
            ' Pending changes are accepted only with the new IDX3 option and two or more
            ' revisions.
            If clsOptions.Instance.UseNewIDX3Project And objRevisions.nRevisions > 1 Then
                If objRevisions.AnyChangesOfType(clsRevision.RevisionStatus.Pending, False) Then
                    ' With an even revision count, Owner 1 on the latest revision and no EDMD
                    ' response file, only that latest revision is set to Accepted; otherwise
                    ' AcceptPendingChanges handles all pending ones. For example, with 4 revisions
                    ' the check reads Revisions(3).
                    If objRevisions.nRevisions Mod 2 = 0 And objRevisions.Revisions(objRevisions.nRevisions - 1).Owner = 1 And String.IsNullOrEmpty(objRevisions.Revisions(objRevisions.nRevisions - 1).EDMDResponseFile) Then
                        objRevisions.Revisions(objRevisions.nRevisions - 1).SetRevisionStatus(clsRevision.RevisionStatus.Accepted, True, False)
                    Else
                        objRevisions.AcceptPendingChanges()
                    End If
                End If
            End If
            ' Show the models in child form new models in preview window
            If (clsOptions.Instance.IsSwXDotWorks Or clsOptions.Instance.Is3DEXPConnector) And clsOptions.Instance.SW3DExperienceState = 1 And clsOptions.Instance.ShowCollaborationOptionUIPage AndAlso Not String.IsNullOrEmpty(GetAssemblyDocumentPlmId()) Then
                objChildForm.DisplayData(True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds every component of ComponentsIn(0)'s type in index order. Returns 1 when done, the
    ''' current BuildStage once it leaves BuildModels0, or 3 or 4 as passed back by
    ''' StartComponentBuildProcess. ComponentsIn must follow the board's Components order, because
    ''' CADPath is copied back by the same index cid.
    ''' </summary>
    Private Function BuildCADModels(ByRef ComponentsIn() As clsBaseComponent) As Byte
        Dim RetVal As Byte = 1
        Dim objComponent As clsBaseComponent
        Dim nComponents As Integer = 0
        Dim nFilteredComponents As Integer = 0
        Dim nActualComponents As Integer = 0
        Dim ShowMsg As String = ""
        Dim componentNum As Integer = 0
        Dim dotworksAlreadyAssociated As Boolean
        Dim isIDXFile As Boolean

        ' The extension check ignores case, so board.IDX also counts; the result is stored in the
        ' options as well.
        isIDXFile = objRevisions.ECADFilePath.EndsWith(".idx", StringComparison.InvariantCultureIgnoreCase)
        clsOptions.Instance.IsIDXFile = isIDXFile

        ' get list of all relevant components
        nActualComponents = objRevisions.objECAD.Boards(0).nComponentsOfType(ComponentsIn(0).Type, nFilteredComponents)
        nComponents = nActualComponents - nFilteredComponents ' Set nComponents to actual count of unfiltered components only
        objCADInterface.StartSWProgressBar(nActualComponents)

        For cid = 0 To nActualComponents - 1
            objComponent = ComponentsIn(cid)
            ' For IDX input from the ECAD partner named in the condition, with an integration flag
            ' and state 1, unfiltered SMT or THT components not yet associated are associated in
            ' the child form by their 1-based index.
            If isIDXFile AndAlso ((clsOptions.Instance.IsSwXDotWorks Or clsOptions.Instance.Is3DEXPConnector) _
                And clsOptions.Instance.SW3DExperienceState = 1) AndAlso _
                (objComponent.Type = clsBaseComponent.ComponentType.SMTComp Or objComponent.Type = clsBaseComponent.ComponentType.THTComp) _
            AndAlso (clsOptions.Instance.UseNewIDX3Project And clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE") AndAlso Not objComponent.IsFilteredOut() Then

                dotworksAlreadyAssociated = IsComponentAlreadyAssociated(objComponent)

                If Not IsNothing(objChildForm) And Not dotworksAlreadyAssociated Then
                    objChildForm.AssociateDotWorksComponent(cid + 1, False)
                End If
            End If

' Execution comes back to this label when a built but unsynchronised component is missing from the
' library; its status has then been reset to NOT_BUILT, so the loop body runs once more.
BuildComponent:
            ' The body runs at most once per pass, because every path through it ends in GoTo
            ' UpdateProgress or a Return.
            Do While objComponent.Buildstatus = clsBaseComponent.enmBuildStatus.NOT_BUILT And Not objComponent.IsFilteredOut()
                ShowMsg = langStr(2409, (cid + 1).ToString, nActualComponents.ToString)
                ShowFeedback(ShowMsg, 0)

                ' Zero-height components are skipped unless the option allows them, and they are
                ' not counted in componentNum.
                If objComponent.Height = 0 And clsOptions.Instance.ZeroHeightComponents = False Then
                    GoTo UpdateProgress
                End If

                ' The following code is also in ModelEnterpriseBoard except for the comments
                ' the models should be fetched and built if not existing in library
                If objRevisions.BuildStage <> clsECADRevisions.eBuildStage.BuildModels0 Then
                    'abort building models and return to construct state
                    objCADInterface.EndSWProgressBar()
                    Return objRevisions.BuildStage
                End If

                StartComponentBuildProcess(objComponent, RetVal)
                ' 3 and 4 abort the whole loop and close the CAD progress bar first.
                If RetVal = 3 Or RetVal = 4 Then
                    objCADInterface.EndSWProgressBar()
                    Return RetVal
                End If

                'When starting building components, make sure sure that Components newly
                'built are also referenced in the revision that holds the comonent
                If objComponent.Type = clsBaseComponent.ComponentType.THTComp Or objComponent.Type = clsBaseComponent.ComponentType.SMTComp Then
                    objRevisions.objECAD.Boards(0).Components(cid).CADPath = objComponent.CADPath
                    ' The first component of the latest revision whose Name and PartNumber both
                    ' match receives the new CADPath.
                    For cid2 = 0 To objRevisions.Revisions(objRevisions.nRevisions - 1).objECAD.Boards(0).nComponents - 1
                        If objRevisions.Revisions(objRevisions.nRevisions - 1).objECAD.Boards(0).Components(cid2).Name = objComponent.Name And objRevisions.Revisions(objRevisions.nRevisions - 1).objECAD.Boards(0).Components(cid2).PartNumber = objComponent.PartNumber Then
                            objRevisions.Revisions(objRevisions.nRevisions - 1).objECAD.Boards(0).Components(cid2).CADPath = objComponent.CADPath
                            Exit For
                        End If
                    Next
                End If
                ' componentNum counts only components built here, so the progress value can lag
                ' behind cid.
                componentNum = componentNum + 1
                GoTo UpdateProgress
            Loop

            'This part is only for the Dotworks integration
            If objComponent.Buildstatus = clsBaseComponent.enmBuildStatus.BUILT_NOT_SYNCHRONISED And Not objComponent.IsFilteredOut Then
                If Not objDatabase.IsComponentInLibrary(objComponent, True, True, False, False, False) Then
                    objComponent.Buildstatus = clsBaseComponent.enmBuildStatus.NOT_BUILT
                    GoTo BuildComponent
                End If

                ' With either integration flag set and state 2, a missing local CADPath file
                ' forces a rebuild. Continue For then skips the rest of this block and also the
                ' progress update for this item.
                If (clsOptions.Instance.IsSwXDotWorks And clsOptions.Instance.SW3DExperienceState = 2) Or (clsOptions.Instance.Is3DEXPConnector And clsOptions.Instance.SW3DExperienceState = 2) Then
                    If Not System.IO.File.Exists(objComponent.CADPath) Then
                        StartComponentBuildProcess(objComponent, RetVal)
                        If RetVal = 3 Or RetVal = 4 Then
                            objCADInterface.EndSWProgressBar()
                            Return RetVal
                        End If
                        componentNum = componentNum + 1
                        Continue For
                    End If
                End If

                ShowMsg = langStr(2410, (cid + 1).ToString, nActualComponents.ToString)
                ShowFeedback(ShowMsg, 0)
                'Add new configurations from SolidWorks if there are any
                objCADInterface.CheckAndAddComponentConfigurations(objComponent)
                ' In state 1, components whose swDocID is empty or the literal Temp are handled by
                ' flag, and the first flag wins. Under it, an existing CADPath is queued in
                ' cadPathList. Under the connector flag, a PLM id read from the cached copy is
                ' stored on the component and in the database when found.
                If clsOptions.Instance.IsSwXDotWorks And clsOptions.Instance.SW3DExperienceState = 1 Then
                    If System.IO.File.Exists(objComponent.CADPath) And (objComponent.swDocID = "Temp" Or objComponent.swDocID = "") Then
                        AddCadPathToList(objComponent.CADPath)
                    End If
                ElseIf clsOptions.Instance.Is3DEXPConnector And clsOptions.Instance.SW3DExperienceState = 1 Then
                    If (objComponent.swDocID = "Temp" Or objComponent.swDocID = "") Then
                        Dim fileName As String = Path.GetFileName(objComponent.CADPath)
                        Dim cachePath As String = ""
                        Dim cachePlmId As String = ""
                        objDatabase.GetCachePathForDocument(fileName, cachePath, False)
                        cachePlmId = clsSWFunc.Instance.GetFileConfigPLMID(cachePath)
                        If cachePlmId <> "" Then
                            objComponent.swDocID = cachePlmId
                            objDatabase.UpdatePLMIDForDocument(fileName, cachePlmId, False)
                        End If
                    End If
                End If
            End If
' The form's bar shows componentNum + 1 over the unfiltered total, while the CAD bar shows cid + 1
' over all components.
UpdateProgress: ProgressBarValue(componentNum + 1, nComponents)
            objCADInterface.UpdateSWProgressBar(cid + 1)
        Next

        objCADInterface.EndSWProgressBar()
        Return 1
    End Function

    ''' <summary>
    ''' True only for a BUILT_NOT_SYNCHRONISED component with a CADPath and a swDocID other than
    ''' Temp in any letter case; AndAlso keeps a null swDocID from reaching Equals.
    ''' </summary>
    Private Function IsComponentAlreadyAssociated(ByRef objComponent As clsBaseComponent) As Boolean
        Dim associated As Boolean = False
        If objComponent.Buildstatus = clsBaseComponent.enmBuildStatus.BUILT_NOT_SYNCHRONISED And Not String.IsNullOrEmpty(objComponent.CADPath) And (Not String.IsNullOrEmpty(objComponent.swDocID) AndAlso Not objComponent.swDocID.Equals("Temp", StringComparison.InvariantCultureIgnoreCase)) Then
            associated = True
        End If
        Return associated
    End Function

    ''' <summary>
    ''' Builds one component through BuildCADModel, logs the elapsed milliseconds and reports the
    ''' outcome. RetVal is shared by reference: a failed build with 4 returns False at once, and a
    ''' missing objRevisions sets 3. Every other path returns True, even when the build failed.
    ''' </summary>
    Private Function StartComponentBuildProcess(ByRef objComponent As clsBaseComponent, ByRef RetVal As Byte) As Boolean

        Dim startTime As DateTime = DateTime.Now
        Dim endTime As DateTime
        Dim duration As TimeSpan
        Dim ComponentBuild As Boolean = False
        Dim ComponentName As String

        ComponentName = objComponent.Name

        ComponentBuild = BuildCADModel(objComponent, True, RetVal, False)
        If Not ComponentBuild And RetVal = 4 Then
            RetVal = 4
            Return False
        End If

        endTime = DateTime.Now
        duration = endTime - startTime
        WriteTimerData("Time required to upload " & ComponentName & " is " & duration.TotalMilliseconds.ToString)

        ' Component is also IH component
        If objComponent.Type = clsBaseComponent.ComponentType.SMTComp Or
      objComponent.Type = clsBaseComponent.ComponentType.THTComp Or
      objComponent.Type = clsBaseComponent.ComponentType.Board Then
            ' SMT, THT and board components are marked in-house whenever the early return for 4
            ' did not fire, whatever the build result.
            objComponent.InHouseComponent = True
        End If

        If objRevisions Is Nothing Then
            RetVal = 3

        ElseIf objRevisions.BuildStage = clsECADRevisions.eBuildStage.ModelEnterpriseBoard Then
            ' This case happens when the user selected to model using SolidWorks and pressed Cancel
            ' In such cases we want to get out of building code and possiblely return user back to SolidWorks
            ' to fix the part.
            Return True
        Else
            ' A successful SMT or THT build is confirmed by a library lookup, and the feedback
            ' text and level 3 or 7 depend on that outcome.
            If ComponentBuild Then
                If objComponent.Type = clsBaseComponent.ComponentType.SMTComp Or objComponent.Type = clsBaseComponent.ComponentType.THTComp Then
                    ComponentBuild = objDatabase.IsComponentInLibrary(objComponent, True, False, False, False, False)
                    If ComponentBuild = True Then
                        ShowFeedback(langStr(32, ComponentName, False), 3)
                    Else
                        ShowFeedback(langStr(33, ComponentName, False), 7)
                    End If
                End If
            Else
                ShowFeedback(langStr(34, ComponentName, False), 7)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Replaces the plated or non-plated entries of objMainFormHoleslist. Each entry is named from
    ''' the localized prefix plus its 1-based position, so the third hole gets prefix 3, and it
    ''' keeps the hole's customName. A Nothing list leaves existing entries untouched, while an
    ''' empty array clears them.
    ''' </summary>
    Private Sub FillHolesListAfterBuildModel(ByRef clsHolesList() As clsHole, ByVal NonPlated As Boolean)
        If clsHolesList Is Nothing Then
            Exit Sub
        End If

        If NonPlated Then
            objMainFormHoleslist.listNonPlatedHoles.Clear()
            For idx = 0 To clsHolesList.Count - 1
                Dim HolesInfo As New cwUDTDEF.clsHolesInfo
                HolesInfo.CircuitWorksFeatureName = langStr(1571) & " " & (idx + 1)
                HolesInfo.userDefinedName = clsHolesList(idx).customName
                objMainFormHoleslist.listNonPlatedHoles.Insert(idx, HolesInfo)
            Next
        Else
            objMainFormHoleslist.listPlatedHoles.Clear()
            For idx = 0 To clsHolesList.Count - 1
                Dim HolesInfo As New cwUDTDEF.clsHolesInfo
                HolesInfo.CircuitWorksFeatureName = langStr(1571) & " " & (idx + 1)
                HolesInfo.userDefinedName = clsHolesList(idx).customName
                objMainFormHoleslist.listPlatedHoles.Insert(idx, HolesInfo)
            Next

        End If
    End Sub

    ''' <summary>
    ''' Writes only holes that have a user-defined name, non-plated first. The _NPTH and _PTH
    ''' suffixes keep plated and non-plated holes with the same generated number apart.
    ''' </summary>
    Private Sub AddCustomNamesToFile()

        For i = 0 To objMainFormHoleslist.listNonPlatedHoles.Count - 1
            If Not objMainFormHoleslist.listNonPlatedHoles.Item(i).userDefinedName = "" Then
                clsSWFunc.Instance.AddCustomHoleInfoToFile(objMainFormHoleslist.listNonPlatedHoles.Item(i).CircuitWorksFeatureName & "_NPTH", objMainFormHoleslist.listNonPlatedHoles.Item(i).userDefinedName, True)
            End If
        Next
        For i = 0 To objMainFormHoleslist.listPlatedHoles.Count - 1
            If Not objMainFormHoleslist.listPlatedHoles.Item(i).userDefinedName = "" Then
                clsSWFunc.Instance.AddCustomHoleInfoToFile(objMainFormHoleslist.listPlatedHoles.Item(i).CircuitWorksFeatureName & "_PTH", objMainFormHoleslist.listPlatedHoles.Item(i).userDefinedName, True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows one of two status messages, for SW3DExperienceState 1 or 2; any other state shows
    ''' nothing.
    ''' </summary>
    Private Sub ShowConnectedStatusMessage()
        If clsOptions.Instance.SW3DExperienceState = 1 Then
            StatusMessage(langStr(2718), 2)
            Exit Sub
        ElseIf clsOptions.Instance.SW3DExperienceState = 2 Then
            StatusMessage(langStr(2719), 2)
            Exit Sub
        End If
    End Sub

#End Region

End Class
