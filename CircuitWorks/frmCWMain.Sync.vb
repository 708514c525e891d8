' Handles the main form's window buttons, tooltip help ids, and the EDMD synchronisation and
' messaging commands. SyncToECAD picks one of three exporters (EDMD, EDMD3X, LORRELIO) from the
' source format and partner option, and collects the revisions still to send. It lets the user
' review them in frmEDMDChanges. Then it saves each file, stamps the matching clsRevision with
' creator, time and file name, and optionally mails the files or, on the LORRELIO path, pushes the
' last one to the platform as a task. Platform calls go through the shared platformClient, which
' fetchPlatformLoginInfo creates and initialises on demand, and the inbox and sent-items commands
' read messages from the shared folder through cwEDMDUDT.Messaging.
Imports System.IO
Imports PlatformApi = _cw3DXWebClient.API
Imports EDMD
Imports EDMD3X
Imports LORRELIO
Imports Pads = cwPADSUDT
Imports cwEDMDUDT
Imports cwOPTDEF
Imports cwUDTDEF
Imports swCADFunc
Imports belbeLor
Imports cwLanguage.clsLanguage

Partial Public Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "Declarations"

    ''' <summary>
    ''' Collaborator chosen in the last push dialog; it is handed to the next EDMDPushPull dialog,
    ''' and while it is empty a response push reloads the login and looks up the in-work task's
    ''' collaborator.
    ''' </summary>
    Private mPrevCollaboratorID As String

#End Region
    ''' <summary>
    ''' Copies the hovered control's Tag into HelpID so help opened while the tooltip shows targets
    ''' that control; an empty Tag falls back to "50", and a Nothing Tag leaves HelpID as it was.
    ''' </summary>
    Private Sub SuperTooltip1_BeforeTooltipDisplay(sender As Object, e As DevComponents.DotNetBar.SuperTooltipEventArgs) Handles SuperTooltip1.BeforeTooltipDisplay
        If e.Source.tag IsNot Nothing Then
            Dim HelpIDStr As String = e.Source.tag.ToString
            If HelpIDStr = "" Then HelpIDStr = "50"
            HelpID = HelpIDStr
        End If
    End Sub


    Private Sub SuperTooltip1_TooltipClosed(sender As Object, e As EventArgs) Handles SuperTooltip1.TooltipClosed
        ' Puts back the default help id 50 when the tooltip closes, the same value used above for
        ' an empty Tag.
        HelpID = 50
    End Sub


    Private Sub btnMinimize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMinimize.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub
    ''' <summary>
    ''' Toggles between maximised and normal, then swaps the image and tooltip so the button shows
    ''' the state a further click would switch to.
    ''' </summary>
    Private Sub btnMaximize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMaximize.Click
        If Me.WindowState = FormWindowState.Maximized Then
            Me.WindowState = FormWindowState.Normal
            btnMaximize.Image = SWColorScheme.imgMaximize
            btnMaximize.Tooltip = langStr(3007)
        Else
            Me.WindowState = FormWindowState.Maximized
            btnMaximize.Image = SWColorScheme.imgRestore
            btnMaximize.Tooltip = langStr(3008)
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnHorizontal_Click(sender As Object, e As EventArgs) Handles btnHorizontal.Click
        Me.LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub btnVertical_Click(sender As Object, e As EventArgs) Handles btnVertical.Click
        Me.LayoutMdi(MdiLayout.TileVertical)
    End Sub

    Private Sub btnArrange_Click(sender As Object, e As EventArgs) Handles btnArrange.Click
        Me.LayoutMdi(MdiLayout.Cascade)
    End Sub

    ''' <summary>
    ''' A manual sync passes False, so the auto-sync option and revision count checks are skipped.
    ''' </summary>
    Private Sub btnSync_Click(sender As Object, e As EventArgs) Handles btnSync.Click
        SyncToECAD(False)
    End Sub


    ''' <summary>
    ''' With checkAuto True the call is an automatic sync that runs only when EDMD use and auto-sync
    ''' are both on and more than one revision exists.
    ''' </summary>
    Public Sub SyncToECAD(checkAuto As Boolean)

        Dim sExportPath As String = clsOptions.Instance.EDMDSharedFolder
        Dim objDialog As FolderBrowserDialog
        Dim sExportDir As String = ""

        ' Only one of these arrays is filled, by whichever exporter runs below; mUDTRevs holds the
        ' clsRevision entries that the save loops pair with the exporter entries by the same
        ' index.
        Dim mEDMDRevs() As EDMD.EDMDMain = Nothing
        Dim mEDMD3XRevs() As EDMD3X.EDMDMain = Nothing
        Dim mLORRELIORevs() As LORRELIO.EDMDMain = Nothing
        Dim mUDTRevs() As clsRevision = Nothing
        Dim objEDMD As EDMD.EDMDMain
        Dim objEDMD3X As EDMD3X.EDMDMain
        Dim objLORRELIO As LORRELIO.EDMDMain
        Dim objUDTRev As clsRevision
        Dim objChanges As frmEDMDChanges

        ' Written file paths joined by semicolons, used as the mail attachment list.
        Dim sFilesString As String = ""

        If checkAuto Then
            ' Or does not short-circuit, so the revision count is read even when an option is off;
            ' one revision or none makes an automatic sync return before the folder prompt or any
            ' export.
            If (Not clsOptions.Instance.UseEDMD) Or
               (Not clsOptions.Instance.EDMDAutoSync) Or
               (objRevisions.Revisions.Count <= 1) Then
                Exit Sub
            End If
        End If

        ' With no shared folder configured the user picks one, and it is saved to the options so
        ' later syncs reuse it; cancelling ends the sync with no refresh.
        If sExportPath = "" Then
            objDialog = New FolderBrowserDialog
            objDialog.Description = langStr(1351)
            If objDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                sExportPath = objDialog.SelectedPath
                clsOptions.Instance.EDMDSharedFolder = sExportPath
                clsOptions.Instance.Save()
            Else
                Exit Sub
            End If
        End If

        'refresh cwECADRevisions object
        If objRevisions IsNot Nothing AndAlso objRevisions.objECAD.Boards Is Nothing Then
            ' When the main form's revisions hold no boards, the child form's revisions object is
            ' used instead, so the export runs on the loaded data.
            objRevisions = objChildForm.objRevisions
        End If

        Dim bAddExtrusions As Boolean = False
        ' Set only when the newest revision has both more layers and more board-shape extrusions
        ' than the one before it, e.g. layers 4 then 6 and extrusions 1 then 3; only the LORRELIO
        ' exporter and its change form receive it, the others get False.
        If objRevisions.nRevisions > 1 Then
            If (objRevisions.Revisions(objRevisions.nRevisions - 1).objECAD.nLayers > objRevisions.Revisions(objRevisions.nRevisions - 2).objECAD.nLayers) And
                (objRevisions.Revisions(objRevisions.nRevisions - 1).objECAD.Boards(0).Shape.nExtrusions > objRevisions.Revisions(objRevisions.nRevisions - 2).objECAD.Boards(0).Shape.nExtrusions) Then
                bAddExtrusions = True 'Added top layers
            End If
        End If

        ' IDF sources choose the exporter by the partner option, EDMD3X for one value and LORRELIO
        ' for the other, and any other value leaves mUDTRevs Nothing so the sync stops below.
        ' Other sources use EDMD. Each gets the folder, ".idx", units, degrees, schema version
        ' cast from the export version option, decimal delimiter, rotation and its own EDMDMain
        ' array variable.
        If clsECADRevisions.eSourceFormat.srIDF = objRevisions.SourceFormat Then
            If clsOptions.Instance.NewIDX3ECADPARTNER = "MENTOR" Then
                mUDTRevs = EDMD3X.EDMDMain.GetRevisionsToBeSaved(sExportPath, ".idx", objRevisions, EDMD.EDMDBase.UnitsEnumFromExportUnits(clsOptions.Instance.EDMDExportUnits),
                                               EDMD3X.EDMDBase.AngularUnitsEnum.euDegrees, CType(clsOptions.Instance.EDMDExportVersion, EDMD3X.Namespaces.EDMDSchemaVersion),
                                               clsOptions.Instance.GetEDMDDecimalDelimiter, clsOptions.Instance.EDMDRotate, mEDMD3XRevs)
            ElseIf clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE" Then
                mUDTRevs = LORRELIO.EDMDMain.GetRevisionsToBeSaved(sExportPath, ".idx", objRevisions, EDMD.EDMDBase.UnitsEnumFromExportUnits(clsOptions.Instance.EDMDExportUnits),
                                     LORRELIO.EDMDBase.AngularUnitsEnum.euDegrees, CType(clsOptions.Instance.EDMDExportVersion, LORRELIO.Namespaces.EDMDSchemaVersion),
                                     clsOptions.Instance.GetEDMDDecimalDelimiter, clsOptions.Instance.EDMDRotate, mLORRELIORevs, bAddExtrusions)
            End If
        Else
            mUDTRevs = EDMD.EDMDMain.GetRevisionsToBeSaved(sExportPath, ".idx", objRevisions, EDMD.EDMDBase.UnitsEnumFromExportUnits(clsOptions.Instance.EDMDExportUnits),
                                               EDMD.EDMDBase.AngularUnitsEnum.euDegrees, CType(clsOptions.Instance.EDMDExportVersion, EDMD.Namespaces.EDMDSchemaVersion),
                                               clsOptions.Instance.GetEDMDDecimalDelimiter, clsOptions.Instance.EDMDRotate, mEDMDRevs)
        End If

        ' With nothing to export no dialog is shown, and the message update and tree refresh at
        ' the end are skipped as well.
        If mUDTRevs Is Nothing OrElse mUDTRevs.Count = 0 Then Exit Sub


        ' The change form is built from the same exporter array used above, so later only the
        ' matching mEDMDRevs, mEDMD3XRevs or mLORRELIORevs property is tested to choose the save
        ' branch.
        If clsECADRevisions.eSourceFormat.srIDF = objRevisions.SourceFormat Then
            If clsOptions.Instance.NewIDX3ECADPARTNER = "MENTOR" Then
                objChanges = New frmEDMDChanges(mEDMD3XRevs, mUDTRevs, False)
            ElseIf clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE" Then
                objChanges = New frmEDMDChanges(mLORRELIORevs, mUDTRevs, bAddExtrusions)
            End If
        Else
            objChanges = New frmEDMDChanges(mEDMDRevs, mUDTRevs, False)
        End If

        ' OK commits: a new revision built in the form is added and shown, the files are saved and
        ' the revisions marked synchronised; any other result goes straight to the message update
        ' and refresh.
        If objChanges.ShowDialog = Windows.Forms.DialogResult.OK Then
            If objChanges.NewUDTRev IsNot Nothing Then
                objRevisions.AddExistingRevision(objChanges.NewUDTRev)
                objChildForm.DisplayData(True)
            End If

            ' Each EDMD file is saved, passing whether it has no changes, and its revision then
            ' takes creator and creator system from the dataset header. The date and the
            ' attachment path come from SavedFileName, while the folder and recorded file name
            ' come from fileName.
            If objChanges.mEDMDRevs IsNot Nothing Then
                For i As Integer = 0 To objChanges.mEDMDRevs.Count - 1
                    objEDMD = objChanges.mEDMDRevs(i)
                    objUDTRev = objChanges.mUDTRevs(i)
                    objEDMD.Save(objEDMD.fileName, objEDMD.changes Is Nothing, True, clsOptions.Instance.EDMDExportVersion, clsOptions.Instance.GetEDMDDecimalDelimiter, False)
                    sExportDir = System.IO.Path.GetDirectoryName(objEDMD.fileName)

                    objUDTRev.EDMDChangedBy = objEDMD.dataset.Header.Creator
                    objUDTRev.EDMDChangedDate = New System.IO.FileInfo(objEDMD.SavedFileName).LastWriteTime
                    objUDTRev.EDMDChangeSystem = objEDMD.dataset.Header.CreatorSystem
                    objUDTRev.EDMDChangeFile = System.IO.Path.GetFileName(objEDMD.fileName)

                    ' Full paths joined with ";" form the mail attachment list, e.g.
                    ' "a.idx;b.idx" (the archive written, with the IDZ format chosen).
                    If sFilesString <> "" Then sFilesString += ";"
                    sFilesString += objEDMD.SavedFileName
                Next

                ' Send errors in this branch are caught and shown in a message box, so the sync
                ' goes on to mark the revisions synchronised.
                If clsOptions.Instance.EDMDCommunication = clsOptions.enumEDMDCommunication.ecMail Then
                    Try
                        MAPI.SendMail(clsOptions.Instance.EDMDReceiverEmail,
                                      langStr(1367, mEDMDRevs(0).boardInfo.boardName), "", sFilesString)
                    Catch ex As Exception
                        MessageBox.Show("Error in sending email attachments!")
                    End Try
                End If
            ElseIf objChanges.mEDMD3XRevs IsNot Nothing Then
                ' Same steps as the EDMD loop but fileName is used throughout; with the IDX3
                ' project option the child form rewrites the file after saving and before its
                ' write time is read, so the recorded date is that of the rewritten file.
                For i As Integer = 0 To objChanges.mEDMD3XRevs.Count - 1
                    objEDMD3X = objChanges.mEDMD3XRevs(i)
                    objUDTRev = objChanges.mUDTRevs(i)
                    objEDMD3X.Save(objEDMD3X.fileName, objEDMD3X.changes Is Nothing, True, clsOptions.Instance.EDMDExportVersion, clsOptions.Instance.GetEDMDDecimalDelimiter, False)
                    If clsOptions.Instance.UseNewIDX3Project Then
                        objChildForm.AlterIDXFileToIDX3Format(objEDMD3X.fileName)
                    End If
                    sExportDir = System.IO.Path.GetDirectoryName(objEDMD3X.fileName)
                    objUDTRev.EDMDChangedBy = objEDMD3X.dataset.Header.Creator
                    objUDTRev.EDMDChangedDate = New System.IO.FileInfo(objEDMD3X.fileName).LastWriteTime
                    objUDTRev.EDMDChangeSystem = objEDMD3X.dataset.Header.CreatorSystem
                    objUDTRev.EDMDChangeFile = System.IO.Path.GetFileName(objEDMD3X.fileName)

                    If sFilesString <> "" Then sFilesString += ";"
                    sFilesString += objEDMD3X.fileName
                Next

                ' The mail subject takes the board name from the first exported file.
                If clsOptions.Instance.EDMDCommunication = clsOptions.enumEDMDCommunication.ecMail Then
                    MAPI.SendMail(clsOptions.Instance.EDMDReceiverEmail,
                                      langStr(1367, objChanges.mEDMD3XRevs(0).boardInfo.boardName), "", sFilesString)
                End If



            ElseIf objChanges.mLORRELIORevs IsNot Nothing Then
                ' Beyond the common steps, LORRELIO files route the description and file name into
                ' change or response fields by message type and record transaction ids.
                For i As Integer = 0 To objChanges.mLORRELIORevs.Count - 1
                    objLORRELIO = objChanges.mLORRELIORevs(i)
                    ' A header description containing "<" or ">" is cleared before it is copied
                    ' into the revision or saved into the file.
                    If objLORRELIO.dataset.Header.Description.Contains("<") Or objLORRELIO.dataset.Header.Description.Contains(">") Then
                        objLORRELIO.dataset.Header.Description = ""
                    End If
                    objUDTRev = objChanges.mUDTRevs(i)
                    ' The message type decides whether the description becomes the change note or
                    ' the response note; any other type records neither, and the file name is
                    ' routed the same way further down.
                    If objLORRELIO.MessageType = "Change" Then
                        objUDTRev.EDMDChangeNote = objLORRELIO.dataset.Header.Description
                    ElseIf objLORRELIO.MessageType = "Response" Then
                        objUDTRev.EDMDResponseNote = objLORRELIO.dataset.Header.Description
                    End If
                    objLORRELIO.Save(objLORRELIO.fileName, objLORRELIO.changes Is Nothing, True, clsOptions.Instance.EDMDExportVersion, clsOptions.Instance.GetEDMDDecimalDelimiter, False)
                    If clsOptions.Instance.UseNewIDX3Project Then
                        objChildForm.AlterIDXFileToIDX3Format(objLORRELIO.fileName)
                        ' After the IDX3 rewrite, TransactionIDS is resized to the number of
                        ' abstract changes, keeping existing entries, and slot n receives the id
                        ' of the first Change of abstract change n, e.g. three abstract changes
                        ' fill slots 0 to 2; a Nothing entry leaves its slot unset and shows a
                        ' warning.
                        If Not IsNothing(objLORRELIO.changes) AndAlso Not IsNothing(objLORRELIO.changes.AbstractChanges) Then
                            ReDim Preserve objUDTRev.TransactionIDS(objLORRELIO.changes.AbstractChanges.Length - 1)
                            For cnt As Integer = 0 To objLORRELIO.changes.AbstractChanges.Length - 1
                                If Not objLORRELIO.changes.AbstractChanges(cnt) Is Nothing Then
                                    objUDTRev.TransactionIDS(cnt) = objLORRELIO.changes.AbstractChanges(cnt).Change(0).id
                                Else
                                    ShowMessage(langStr(3001), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                End If
                            Next
                        End If
                    End If
                    sExportDir = System.IO.Path.GetDirectoryName(objLORRELIO.fileName)
                    objUDTRev.EDMDChangedBy = objLORRELIO.dataset.Header.Creator
                    objUDTRev.EDMDChangedDate = New System.IO.FileInfo(objLORRELIO.fileName).LastWriteTime
                    objUDTRev.EDMDChangeSystem = objLORRELIO.dataset.Header.CreatorSystem
                    If objLORRELIO.MessageType = "Change" Then
                        objUDTRev.EDMDChangeFile = System.IO.Path.GetFileName(objLORRELIO.fileName)
                    ElseIf objLORRELIO.MessageType = "Response" Then
                        objUDTRev.EDMDResponseFile = System.IO.Path.GetFileName(objLORRELIO.fileName)
                    End If

                    If sFilesString <> "" Then sFilesString += ";"
                    sFilesString += objLORRELIO.fileName
                Next

                ' Platform exchange uses objLORRELIO as the loop left it, so only the last file is
                ' pushed.
                If (clsOptions.Instance.IsSwXDotWorks And clsOptions.Instance.SW3DExperienceState = clsOptions.E3dExperienceState.sw3DExpActivated) Or (clsOptions.Instance.Is3DEXPConnector And clsOptions.Instance.SW3DExperienceState = clsOptions.E3dExperienceState.sw3DExpActivated) Then
                    ' The task state starts as Open for a change message and becomes Reviewed for
                    ' a response; Open creates a new task and Reviewed updates the existing one.
                    Dim filename As String = objLORRELIO.fileName
                    Dim TaskState As PlatformApi.TaskState
                    TaskState = PlatformApi.TaskState.Open

                    If objLORRELIO.MessageType = "Response" Then
                        TaskState = PlatformApi.TaskState.Reviewed
                    End If

                    ' Only files whose lower-cased name contains ".idx" are pushed; the header
                    ' description seeds the dialog's comment text and the remembered collaborator
                    ' is passed in.
                    If filename.ToLower.Contains(".idx") Then
                        fetchPlatformLoginInfo()
                        platformClient.GlobalTaskComments = objLORRELIO.dataset.Header.Description
                        Dim ft As New EDMDPushPull
                        ft.platformClient = platformClient
                        ft.DescriptionText = platformClient.GlobalTaskComments
                        ft.prevCollaboratorID = mPrevCollaboratorID
                        Dim result As DialogResult = ft.ShowDialog

                        ' The push continues only when the dialog returns OK.
                        If DialogResult.Cancel <> result AndAlso DialogResult.OK = result Then
                            SetEDMDPushPullDescription(ft, objLORRELIO.MessageType)
                            ' For a response with no remembered collaborator the login is reloaded
                            ' and the assembly's in-work task is searched with the dialog's
                            ' collaborator. The user id is the text between the first "(" and the
                            ' first ")", e.g. "Name (user1)" gives start 5, end 11 and "user1"; if
                            ' either bracket is missing the dialog's ECAD user name is used.
                            If String.IsNullOrEmpty(mPrevCollaboratorID) And TaskState = PlatformApi.TaskState.Reviewed Then
                                fetchPlatformLoginInfo(True)
                                Dim parentAssemblyPLMID As String = GetAssemblyDocumentPlmId()
                                platformClient.SearchUserAssignedTask(PlatformApi.TaskState.InWork, parentAssemblyPLMID, ft.prevCollaboratorID, PlatformApi.TaskSynopsis.None)
                                Dim ind_start As Integer = ft.prevCollaboratorID.IndexOf("(")
                                Dim ind_end As Integer = ft.prevCollaboratorID.IndexOf(")")
                                If -1 <> ind_start And -1 <> ind_end Then
                                    Dim user As String = ft.prevCollaboratorID.Substring(ind_start + 1, ind_end - ind_start - 1)
                                    platformClient.CollaboratorID = user
                                Else
                                    platformClient.CollaboratorID = ft.ECADUserName
                                End If
                            End If
                            ' Remembered for the next push whether or not the lookup above ran.
                            mPrevCollaboratorID = ft.prevCollaboratorID

                            ' The description from the dialog is written into the file header
                            ' before the upload.
                            AddHeaderCommentsToIDXFile(objLORRELIO.fileName, ft.DescriptionText)

                            ' A new task needs the parent PLM id of the active document; without
                            ' it a warning is shown and the method returns, skipping the mail, the
                            ' synchronised flags and the final refresh.
                            If TaskState = PlatformApi.TaskState.Open Then
                                Dim parentAssemblyPLMID As String = GetAssemblyDocumentPlmId()
                                If String.IsNullOrEmpty(parentAssemblyPLMID) Then
                                    MessageBox.Show(langStr(2816), clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Return
                                End If

                                'Create Task and upload file to Platform
                                platformClient.CreateTaskAndUploadDeliverableFile(objLORRELIO.fileName, parentAssemblyPLMID, PlatformApi.DocumentAttribute.IDX3, PlatformApi.TaskSynopsis.EDMD_Incremental)

                                MessageBox.Show(langStr(2935), clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)

                                ' Only non-baseline pushes set the ECAD response flag on the panel
                                ' and refresh its task status.
                                If Not ft.IsBaseline Then
                                    obj3DExperiencePanel.SetEcadResponseStatusFlag(True)
                                    obj3DExperiencePanel.SetECADResponseAndTaskStatus()
                                End If
                            ElseIf TaskState = PlatformApi.TaskState.Reviewed Then
                                ' A response uploads the file into the existing task with the
                                ' Reviewed state.
                                platformClient.UpdateTaskAndUploadDeliverableFile(objLORRELIO.fileName, TaskState, PlatformApi.TaskSynopsis.None)
                                MessageBox.Show(langStr(2936), clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                    End If
                End If
                ' Mail is sent after the platform step, with the board name of the first exported
                ' file.
                If clsOptions.Instance.EDMDCommunication = clsOptions.enumEDMDCommunication.ecMail Then
                    MAPI.SendMail(clsOptions.Instance.EDMDReceiverEmail,
                                  langStr(1367, objChanges.mLORRELIORevs(0).boardInfo.boardName), "", sFilesString)
                End If
            End If


            ' All revisions are marked synchronised and the source format is taken from the export
            ' version; a newly added revision stays unsynchronised, and with no new revision the
            ' sync button is disabled.
            For Each r As clsRevision In objRevisions.Revisions
                r.synchronised = True
            Next
            objRevisions.SourceFormat = frmCWChild.GetSourceFormatFromEDMDVersion(clsOptions.Instance.EDMDExportVersion)
            If objChanges.NewUDTRev IsNot Nothing Then
                objChanges.NewUDTRev.synchronised = False
            Else
                btnSync.Enabled = False
            End If
        End If

        ' Records a sent message for the folder of the last saved file; sExportDir stays "" when
        ' the dialog was not confirmed. If the message list is showing, tag 1 reloads the inbox
        ' and tag 2 the sent items.
        cwEDMDUDT.Messaging.UpdateMessage(sExportDir, enumEDMDMessageType.Send, enumEDMDMessageAcknowledge.Send)
        If tvProgress.Tag IsNot Nothing Then
            If tvProgress.Tag = 1 Then
                ShowMailItems(cwEDMDUDT.Messaging.GetMessages(clsOptions.Instance.EDMDSharedFolder, True, False, clsEDMDMessage.Inbox))
            ElseIf tvProgress.Tag = 2 Then
                ShowMailItems(cwEDMDUDT.Messaging.GetMessages(clsOptions.Instance.EDMDSharedFolder, True, True, clsEDMDMessage.Sent))
            End If
        End If
        ' The child form gets the revisions object back and redraws its tree and data.
        objChildForm.SetobjRevisions(objRevisions)
        objChildForm.ctlUDTTree2.RefreshTree("", False, False)
        objChildForm.DisplayData(False)


    End Sub

    ''' <summary>
    ''' The database sync runs first so the inbox reads from a built database.
    ''' </summary>
    Private Sub btnInbox_Click(sender As Object, e As EventArgs) Handles btnInbox.Click
        SyncEDMDMessagesDatabase()

        Dim messages() As clsDatabase.Message = cwEDMDUDT.Messaging.GetMessages(clsOptions.Instance.EDMDSharedFolder, True, False, clsEDMDMessage.Inbox)
        ShowFeedbackWindow(enumEDMDMessageType.Receive, True, False, True)
        ShowMailItems(messages)
        RefreshMainForm()
    End Sub

    ''' <summary>
    ''' Builds the message database from the shared folder only when no synchronisation time is
    ''' recorded yet; DoEvents lets the wait form paint before the blocking call, and Finally closes
    ''' it even if the sync throws.
    ''' </summary>
    Private Sub SyncEDMDMessagesDatabase()
        If cwEDMDUDT.Messaging.GetLastSynchronisation = Nothing Then
            Dim frmW As New frmWait(clsOptions.Instance.ShortAppName, langStr(1357))
            frmW.Show()
            Application.DoEvents()
            Try
                cwEDMDUDT.Messaging.SyncToDB(clsOptions.Instance.EDMDSharedFolder, True, False)
            Finally
                frmW.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Unlike the inbox command, no database sync runs before reading.
    ''' </summary>
    Private Sub btnSentItems_Click(sender As Object, e As EventArgs) Handles btnSentItems.Click
        ShowFeedbackWindow(enumEDMDMessageType.Send, True, False, True)
        ShowMailItems(cwEDMDUDT.Messaging.GetMessages(clsOptions.Instance.EDMDSharedFolder, True, True, clsEDMDMessage.Sent))
        RefreshMainForm()
    End Sub

    ''' <summary>
    ''' Keeps one shared platformClient, and reloadSecurityContext drops it so a new one is made.
    ''' Initialisation runs only while the client reports it is not initialised, reading tenant,
    ''' user name, password and role from the CAD login info, with the role lower-cased.
    ''' </summary>
    Private Sub fetchPlatformLoginInfo(Optional reloadSecurityContext As Boolean = False)
        If reloadSecurityContext Then
            platformClient = Nothing
        End If
        If platformClient Is Nothing Then
            platformClient = New PlatformApi.PlatformClient
        End If

        If Not platformClient.IsPlatformInitialized Then
            Dim tenant_11 As String
            clsSWFunc.Instance().Get3DXPlatformLoginInfo(UserLoginInfoType.Tenant, tenant_11)
            Dim user_11 As String
            clsSWFunc.Instance().Get3DXPlatformLoginInfo(UserLoginInfoType.Username, user_11)
            Dim password_11 As String
            clsSWFunc.Instance().Get3DXPlatformLoginInfo(UserLoginInfoType.Password, password_11)
            Dim RoleName_11 As String
            clsSWFunc.Instance().Get3DXPlatformLoginInfo(UserLoginInfoType.RoleName, RoleName_11)
            RoleName_11 = RoleName_11.ToLower
            platformClient.InitializePlatform(tenant_11, user_11, password_11, RoleName_11)
        End If
    End Sub

    ''' <summary>
    ''' Answers the component control's request with the ECAD file path of the current revisions.
    ''' </summary>
    Private Sub GetECADFilePath(ByRef filePath As String) Handles ctlComponent.GetECADFilePath
        filePath = objRevisions.ECADFilePath
    End Sub

    ''' <summary>
    ''' Finds a PLM PCB component by part number, downloads it to cachePathOut and returns its PLM
    ''' id. Included collab spaces are searched in order and the first with results wins; if none
    ''' has results, one search runs with an empty space name.
    ''' </summary>
    Private Sub GetElectronicPhysicalComponent(ByRef compPartNumIn As String, ByRef cachePathOut As String, ByRef plmIDOut As String) Handles objChildForm.GetElectronicPhysicalComponent, ctlComponent.GetElectronicPhysicalComponent

        Dim searchResult As New List(Of String)
        Dim compFound = False
        ' The search result is a flat list of nine strings per component: 0 is the title (the
        ' part number), 1 the name, 5 the PLM id. With 27 strings there are three components, and
        ' the third one's id sits at 2*9+5 = 23.
        Dim componentColumns As Integer = 9

        ' Any exception from login, search, dialog or download is swallowed, so the outputs keep
        ' whatever values they had at that point.
        Try
            fetchPlatformLoginInfo()
            For Each collabSpace In clsOptions.Instance.CollabSpacesNames
                If collabSpace.isIncluded Then
                    searchResult = platformClient.SearchPLMPCBComponent(compPartNumIn, collabSpace.CollabSpaceName)
                    If searchResult.Count > 0 Then
                        compFound = True
                        Exit For
                    End If
                End If
            Next
            If Not compFound Then
                searchResult = platformClient.SearchPLMPCBComponent(compPartNumIn, "")
            End If

            ' No result leaves both outputs unchanged; exactly nine strings is a single component,
            ' which is downloaded without asking.
            If searchResult.Count = 0 Then Return
            If componentColumns = searchResult.Count Then
                Dim componentName As String = searchResult(0)
                Dim revision As String = searchResult(1)
                plmIDOut = searchResult(5)

                clsSWFunc.Instance().DownloadFileFromPlatform(plmIDOut, cachePathOut)
                Return
            End If

            ' Several components are listed for the user to pick; cancelling closes the form and
            ' leaves the outputs unchanged.
            Dim objForm As New frmElectronicComponents()
            objForm.SetElectronicComponentList(searchResult)
            If System.Windows.Forms.DialogResult.OK = objForm.ShowDialog() Then
                If objForm.electronicCompsLstView.SelectedItems.Count > 0 Then
                    Dim searchCriteria As ListViewItem = objForm.electronicCompsLstView.SelectedItems(0)
                    ' The count is divided with "/", a Double; 27 strings give 3, so listIndex
                    ' runs 0 to 2. If no row matches, plmIDOut keeps its incoming value and the
                    ' download below still uses it.
                    For listIndex As Integer = 0 To searchResult.Count / componentColumns - 1
                        ' The picked row is matched back to the list by both name and part number.
                        If searchCriteria.SubItems(0).Text.Equals(searchResult(listIndex * componentColumns + 1)) And searchCriteria.SubItems(1).Text.Equals(searchResult(listIndex * componentColumns)) Then
                            plmIDOut = searchResult(listIndex * componentColumns + 5)
                            Exit For
                        End If
                    Next

                    clsSWFunc.Instance().DownloadFileFromPlatform(plmIDOut, cachePathOut)
                End If
            Else
                objForm.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the active configuration's PLM id when it is set and differs from the document's,
    ''' else the document's id, which may be empty; the Open push path treats an empty id as no
    ''' assembly.
    ''' </summary>
    Private Function GetAssemblyDocumentPlmId() As String
        Dim parentAssemblyPLMID As String = objCADInterface.GetActiveDocPLMID()
        Dim configPLMID As String = objCADInterface.GetActiveConfigPLMID()

        If Not String.IsNullOrEmpty(configPLMID) AndAlso configPLMID <> parentAssemblyPLMID Then
            ' This is a 3dx part config in the assembly
            parentAssemblyPLMID = configPLMID
        End If

        Return parentAssemblyPLMID
    End Function
End Class
