Imports _cw3DXWebClient.API
Imports _cw3DXWebClient.API.Interfaces
Imports cwEDMDUDT
Imports cwLanguage
Imports cwLibrary
Imports cwOPTDEF
Imports cwPADSUDT
Imports cwUDTDEF

Partial Public Class frmCWMain
  Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "Variable Declarations"

#End Region

#Region "Push Pull Form Events"
  Private Sub btnPush_Click(sender As Object, e As System.EventArgs) Handles btnPush.Click
    Dim is3DEXPLoggedIn As Integer = swCADFunc.clsSWFunc.Instance().GetSW3DExperienceState()
    Dim PropertyTableName = swCADFunc.clsSWFunc.Instance().GetComponentTableName()

    If (Not cwOPTDEF.clsOptions.Instance.IsSwXDotWorks And Not cwOPTDEF.clsOptions.Instance.Is3DEXPConnector) Or
        cwOPTDEF.clsOptions.Instance.SW3DExperienceState <> 1 Then
      MessageBox.Show(clsLanguage.langStr(2726), clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      ' only for 3DXDotWorks/3DEXPConnector preview
      Return
    End If

    Dim plmDocTitle As String = GetAssemblyDocumentPlmId()
    If String.IsNullOrEmpty(plmDocTitle) Then
      MessageBox.Show(clsLanguage.langStr(2816), clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      Return
    End If
    fetchPlatformLoginInfo(False)

    Dim EDMDIDXFile As String = String.Empty

    'Find the correct idx file
    Dim files As String() = System.IO.Directory.GetFiles(cwOPTDEF.clsOptions.Instance.EDMDSharedFolder, "*" & EDMD.EDMDMain.GetFileExtensionFromOptions())
    ' With no .idx (.idz with the IDZ format chosen) in the shared folder, the child form saves one. With no
    ' child form, EDMDIDXFile stays empty.
    If files.Length = 0 Then
      If Not IsNothing(objChildForm) Then
        EDMDIDXFile = objChildForm.SavePlatformProSTEPIDXFile
      End If


    ElseIf files.Length = 1 Then
      EDMDIDXFile = files(0)
    ElseIf files.Length > 1 Then
      Dim times As New List(Of DateTime)
      For Each file In files
        times.Add(New System.IO.FileInfo(file).LastWriteTime)
      Next
      ' Array.Sort(keys, items) reorders the file names by their last-write times, oldest first,
      ' so the newest .idx ends up last. For example, files written in the order B, C, A end up
      ' sorted as B, C, A, and A is picked.
      Array.Sort(times.ToArray, files) 'Sorts both arrays
      EDMDIDXFile = files(files.Length - 1) 'Grab the latest time
    End If

    Dim EDMDPushPull As New EDMDPushPull
    ' The collaborator ID goes through the dialog and is read back after OK, so it carries over to
    ' the next push.
    EDMDPushPull.prevCollaboratorID = Me.mPrevCollaboratorID
    EDMDPushPull.platformClient = Me.platformClient
    EDMDPushPull.DescriptionText = platformClient.GlobalTaskComments
    If Not IsNothing(objRevisions) Then
      ' IsBaseline is set only when revisions are loaded. More than one revision means this push
      ' is an increment.
      If objRevisions.nRevisions > 1 Then
        EDMDPushPull.IsBaseline = False
      Else
        EDMDPushPull.IsBaseline = True
      End If
    End If
    'Show form for options and to capture description
    If DialogResult.Cancel <> EDMDPushPull.ShowDialog Then
      Dim iRevType As Integer = 0
      Me.mPrevCollaboratorID = EDMDPushPull.prevCollaboratorID
      'Once user hits Okay then take the previous settings on the form and complete the push

      ' test for Baseline
      If files.Length = 0 Or files.Length = 1 Then
        iRevType = 1

        'check and remove any < > in the description. This code can be removed after a complete CW release.
        If EDMDPushPull.DescriptionText.Contains("<") Or EDMDPushPull.DescriptionText.Contains(">") Then EDMDPushPull.DescriptionText = ""
        AddHeaderCommentsToIDXFile(EDMDIDXFile, EDMDPushPull.DescriptionText)
        If Not IsNothing(objRevisions) Then objRevisions.Revisions(0).EDMDChangeNote = EDMDPushPull.DescriptionText

        platformClient.CreateTaskAndUploadDeliverableFile(EDMDIDXFile, plmDocTitle, DocumentAttribute.MAIN, TaskSynopsis.COMMIT)
        ' Since CircuitWorks does not support the distinguishation between Baseline and Increment, we're assuming the code here always operated on Baseline.
        If Not IsNothing(objRevisions) AndAlso objRevisions.SourceFormat = cwUDTDEF.clsECADRevisions.eSourceFormat.CircuitWorks Then
          objRevisions.SourceFormat = cwUDTDEF.clsECADRevisions.eSourceFormat.CircuitWorksBaseline
        End If

      ElseIf files.Length > 1 Then
        '// is increment,
        '// --- if prev CollaboratorID exist good, if not fail
        '// create a UpdateTask, state "create" and modify the CW role to the collaborator Id and attach the increment file. Note if this fails no idx file shoul dbe saved.
        Dim fName As String = EDMDIDXFile.ToLower
        ' fName is already lower case, so Contains is effectively case-insensitive. An
        ' "_increment" file counts as a change only when the last revision is owned by the client.
        If fName.Contains("_change") OrElse (fName.IndexOf("_increment", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
                                             objRevisions.Revisions(objRevisions.nRevisions - 1).Owner = cwUDTDEF.clsRevision.RevisionOwner.Client) Then
          iRevType = 2
        ElseIf fName.IndexOf("_response", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
          iRevType = 3
        End If
        ' When iRevType stays 0, nothing is uploaded and no result message is shown. The
        ' description is stored only if there is a single revision.
        SetEDMDPushPullDescription(EDMDPushPull, If(iRevType = 2, "Change", If(iRevType = 3, "Response", "")))
        Dim pushTaskState As TaskState = TaskState.Create
        If iRevType = 2 Then
          platformClient.CreateTaskAndUploadDeliverableFile(EDMDIDXFile, plmDocTitle, DocumentAttribute.SECONDARY, TaskSynopsis.INCREMENT)
        ElseIf iRevType = 3 Then
          ' A response updates the existing task and moves it to IsAssignedToSupervisor. A change
          ' instead creates a new SECONDARY task.
          pushTaskState = TaskState.IsAssignedToSupervisor
          platformClient.UpdateTaskAndUploadDeliverableFile(EDMDIDXFile, pushTaskState, TaskSynopsis.UNKNOWN)
        End If
      End If

      'Update the feedback window and icons
      ShowFeedbackWindow(2, True, False, True)
      RefreshMainForm()

      ' Need to reset this setting as a push to any role (like SMarket) defeats the workflow that the MCAD customer needs to approve the 3DEXP MCAD data
      If Not EDMDPushPull.IsBaseline Then
        obj3DExperiencePanel.SetEcadResponseStatusFlag(True)
        obj3DExperiencePanel.SetECADResponseAndTaskStatus()
      End If
      If iRevType = 1 Then
        MessageBox.Show(clsLanguage.langStr(2937), clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
      ElseIf iRevType = 2 Then
        MessageBox.Show(clsLanguage.langStr(2935), clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
      ElseIf iRevType = 3 Then
        MessageBox.Show(clsLanguage.langStr(2936), clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Rewrites the IDX through a temporary file in the same folder, then copies it over the
  ''' original. A path with no separator leaves the file untouched.
  ''' </summary>
  Private Sub AddHeaderCommentsToIDXFile(IdxFileFullPath As String, DescriptionText As String)
    Dim idxFolderPath As String
    Dim lastSlashIndex As Integer = IdxFileFullPath.LastIndexOf(IO.Path.DirectorySeparatorChar)
    If -1 <> lastSlashIndex Then
      idxFolderPath = IdxFileFullPath.Substring(0, lastSlashIndex)
      ' The temporary name is fixed, so an earlier leftover is overwritten by CreateText.
      Dim tmpIdxFilePath As String = idxFolderPath & IO.Path.DirectorySeparatorChar & "TempIDX.txt"
      Dim idxFile As System.IO.StreamWriter
      Dim orgFile As System.IO.StreamReader
      ' An archive (.idz) is rewritten in its first .idx entry, which keeps its time.
      Dim entryName As String = Nothing, entryTime As DateTime
      orgFile = EDMD.EDMDMain.OpenIdxText(IdxFileFullPath, entryName, entryTime)
      idxFile = System.IO.File.CreateText(tmpIdxFilePath)
      Dim fileLine As String = orgFile.ReadLine
      Dim found As Boolean = False
      While Not IsNothing(fileLine)
        ' Only the first line that contains foundation:description, in any case, is replaced. The
        ' whole line is replaced, so anything else on it is lost.
        If Not found And fileLine.Length > 0 And fileLine.ToLower.Contains("foundation:description") Then
          fileLine = "<foundation:Description>" + System.Security.SecurityElement.Escape(DescriptionText) + "</foundation:Description>"
          found = True
        End If
        idxFile.WriteLine(fileLine)
        fileLine = orgFile.ReadLine
      End While
      ' Both streams must be closed before the copy, because the original is still open for
      ' reading until then.
      orgFile.Close()
      idxFile.Close()
      EDMD.EDMDMain.PutBackIdxText(tmpIdxFilePath, IdxFileFullPath, entryName, entryTime)
      System.IO.File.Delete(tmpIdxFilePath)
      cwEDMDUDT.Messaging.DescribeSent(IdxFileFullPath)
    End If
  End Sub

  ''' <summary>
  ''' With a single revision, the note always goes to revision 0 whatever the message type.
  ''' Otherwise only "Change" or "Response" writes to the last revision, and any other type writes
  ''' nothing.
  ''' </summary>
  Private Sub SetEDMDPushPullDescription(ByRef dlg As EDMDPushPull, MessageType As String)
    If objRevisions.nRevisions = 1 Then
      objRevisions.Revisions(0).EDMDChangeNote = dlg.DescriptionText
    Else
      If MessageType = "Change" Then
        objRevisions.Revisions(objRevisions.nRevisions - 1).EDMDChangeNote = dlg.DescriptionText
      ElseIf MessageType = "Response" Then
        objRevisions.Revisions(objRevisions.nRevisions - 1).EDMDResponseNote = dlg.DescriptionText
      End If
    End If
  End Sub

#End Region

  Private Sub btnRevertMCADChanges_Click(sender As Object, e As EventArgs) Handles btnRevertMCADChanges.Click
    Try
      ' If logged in and not JavaScript preview, make sure idx contains the latest metadata before we refresh the assembly
      Dim is3DEXPLoggedIn As Integer = swCADFunc.clsSWFunc.Instance().GetSW3DExperienceState
      Dim PropertyTableName = swCADFunc.clsSWFunc.Instance().GetComponentTableName()

      Dim bUnDoCreatedTask = False ' does not apply for Snapshot (SW 2014)
      ' The platform undo is tried only when online. Offline, the local revert goes straight to
      ' the confirmation.
      If (cwOPTDEF.clsOptions.Instance.IsSwXDotWorks Or cwOPTDEF.clsOptions.Instance.Is3DEXPConnector) And cwOPTDEF.clsOptions.Instance.SW3DExperienceState = 1 Then
        Dim plmDocTitle As String = GetAssemblyDocumentPlmId()
        If String.IsNullOrEmpty(plmDocTitle) Then
          MessageBox.Show(clsLanguage.langStr(2816), clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
          Exit Sub
        End If
        fetchPlatformLoginInfo(False)
        bUnDoCreatedTask = platformClient.UNDOCreatedTask
        If Not bUnDoCreatedTask Then
          MessageBox.Show(clsLanguage.langStr(3020), clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
          Exit Sub
        End If
      End If
      ' By this point the platform task has already been undone, so answering No only skips the
      ' local revert.
      Dim Response As DialogResult = MessageBox.Show(cwLanguage.clsLanguage.langStr(3021), Appname, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
      If Response = Windows.Forms.DialogResult.No Then Exit Sub

      If (bUnDoCreatedTask Or cwOPTDEF.clsOptions.Instance.SW3DExperienceState <> 1) Then
        ' Only a last revision owned by the client is reverted. It is deleted, and the assembly is
        ' rebuilt from revision 0.
        If objRevisions.Revisions(objRevisions.nRevisions - 1).Owner = cwUDTDEF.clsRevision.RevisionOwner.Client Then
          isRevertMCADChangesBtnClicked = True
          Dim SharedFolder = cwOPTDEF.clsOptions.Instance.EDMDSharedFolder
          If cwOPTDEF.clsOptions.Instance.SW3DExperienceState <> 1 Then
            Dim ECADBaseFolder = cwOPTDEF.clsOptions.Instance.EDMDSharedBaseFolder
          End If
          Try
            ' File.Delete fails on read-only files, so the attribute is cleared first. Any failure
            ' here is ignored and the rebuild still runs.
            System.IO.File.SetAttributes(objRevisions.Revisions(objRevisions.nRevisions - 1).ECADFilePath, System.IO.FileAttributes.Normal)
            System.IO.File.Delete(objRevisions.Revisions(objRevisions.nRevisions - 1).ECADFilePath)
          Catch ex As Exception

          End Try

          Dim filePath As String = objRevisions.Revisions(0).ECADFilePath

          ' Reload revision metadata from expected folder in case HUB has not finished UNDO and refreshing last baseline XML files
          objChildForm.Close()

          OpenECADFile(filePath)
          Dim strSWAssemblyName As String = ""

          Dim nRes As Integer = Build(False, strSWAssemblyName, "", True)
          ' A nonzero result from Build is treated as a completed build. Only then is the view
          ' zoomed and success shown.
          If 0 <> nRes Then
            objCADInterface.ZoomIsometric()
            ShowFeedbackWindow(0, True, False, True)
            ShowFeedback(clsLanguage.langStr(1115), eFeedbackIcons.Checked)
          End If


          ' This flag is cleared on both the normal path and the exception path, so it is only set
          ' while the revert is running.
          isRevertMCADChangesBtnClicked = False
        End If 'imAuthor
      End If
    Catch ex As Exception
      isRevertMCADChangesBtnClicked = False
      MessageBox.Show(ex.Message, clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

#Region "Pull requesting"
  Private Sub btnPull_Click(sender As Object, e As EventArgs) Handles btnPull.Click
    Dim is3DEXPLoggedIn As Integer = swCADFunc.clsSWFunc.Instance().GetSW3DExperienceState()
    Dim PropertyTableName = swCADFunc.clsSWFunc.Instance().GetComponentTableName()

    If (Not cwOPTDEF.clsOptions.Instance.IsSwXDotWorks And Not cwOPTDEF.clsOptions.Instance.Is3DEXPConnector) Or
        cwOPTDEF.clsOptions.Instance.SW3DExperienceState <> 1 Then
      MessageBox.Show(clsLanguage.langStr(2726), clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      ' only for 3DXDotWorks/3DEXPConnector preview
      Return
    End If

    Dim plmDocTitle As String = GetAssemblyDocumentPlmId()

    If String.IsNullOrEmpty(plmDocTitle) Then
      MessageBox.Show(clsLanguage.langStr(2816), clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      Return
    End If
    fetchPlatformLoginInfo(False)
    Dim targetDir = cwOPTDEF.clsOptions.Instance.EDMDSharedFolder

    Dim pullTaskState As TaskState = TaskState.Create
    ' The default is to pull a newly created task. This check needs at least two revisions.
    If Not IsNothing(objRevisions) AndAlso objRevisions.nRevisions > 1 Then
      If objRevisions.Revisions(objRevisions.nRevisions - 1).Owner = cwUDTDEF.clsRevision.RevisionOwner.Client Then
        Dim fname As String = System.IO.Path.GetFileName(objRevisions.Revisions(objRevisions.nRevisions - 1).ECADFilePath)
        Dim creator As String = LORRELIO.EDMDMain.DetermineCreatorFromIDXFile(objRevisions.Revisions(objRevisions.nRevisions - 1).ECADFilePath)
        ' A client-owned last revision whose IDX was written by SOLIDWORKS as a response or
        ' increment means the next deliverable is waiting with the supervisor.
        If (fname.IndexOf("_RESPONSE", StringComparison.InvariantCultureIgnoreCase) >= 0 And creator.Equals("SOLIDWORKS", StringComparison.InvariantCultureIgnoreCase)) OrElse
           (fname.IndexOf("_INCREMENT", StringComparison.InvariantCultureIgnoreCase) >= 0 And creator.Equals("SOLIDWORKS", StringComparison.InvariantCultureIgnoreCase)) Then
          pullTaskState = TaskState.IsAssignedToSupervisor
        End If
      End If
    End If
    platformClient.DownloadAssignedTaskDeliverableFile(pullTaskState, plmDocTitle, targetDir, TaskSynopsis.UNKNOWN)
    'Update the feedback window and icons
    ShowFeedbackWindow(2, True, False, True)
    StatusMessage("", 2) ' Clear
  End Sub
#End Region

#Region "CircuitWorks - Connection to 3D Experience Web Platform "
  Private Sub btnRefreshConnection_Click(sender As Object, e As EventArgs) Handles btnRefreshConnection.Click
    Dim is3DEXPLoggedIn As Integer = swCADFunc.clsSWFunc.Instance().GetSW3DExperienceState()
    Dim PropertyTableName = swCADFunc.clsSWFunc.Instance().GetComponentTableName()

    If (Not cwOPTDEF.clsOptions.Instance.IsSwXDotWorks And Not cwOPTDEF.clsOptions.Instance.Is3DEXPConnector) Or
       cwOPTDEF.clsOptions.Instance.SW3DExperienceState <> 1 Then
      MessageBox.Show(clsLanguage.langStr(2726), clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      ' only for 3DXDotWorks/3DEXPConnector
      Return
    End If
    ' Passes True here, where push, pull and revert pass False.
    fetchPlatformLoginInfo(True)
    MessageBox.Show(clsLanguage.langStr(2938), clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
  End Sub
#End Region

  Private Sub mnuUpdate1_Click(sender As Object, e As System.EventArgs) Handles mnuUpdate1.Click
    UpdateSelected() ' Refactored some code that is being re-used
  End Sub

#Region "Update menu options"
  ' Refactored some code that is being re-used
  Private Sub UpdateSelected()
    Dim bAddedFeatureRows As Boolean = False
    Dim strSubItems() As String
    Dim tmpString As String

    Dim ID As String
    Dim instanceIndex, partIndex As Integer
    Dim objSelectedItem As ListViewItem

    If lvResults.SelectedItems.Count > 0 Then
      ' Row tags have the form "ID,instanceIndex,partIndex". For example, "CO,3,1" means component
      ' 3, instance 1.
      strSubItems = Split(lvResults.SelectedItems.Item(0).Tag, ",")
      ID = strSubItems(0)
      instanceIndex = CInt(strSubItems(1))
      partIndex = CInt(strSubItems(2))

      ' "CW" merges the change into the ECAD data and removes the matching rows. "SW" applies the
      ' selected rows to the assembly.
      If mnuUpdate1.Tag = "CW" Then
        If objCompare.MergeChange(ID, instanceIndex, partIndex, True) = True Then
          ' Update the main form and any child forms
          RefreshChildForms(False, False, "", True, True)
          For Each objSelectedItem In lvResults.Items
            strSubItems = Split(objSelectedItem.Tag, ",")
            If strSubItems(0) = ID And CInt(strSubItems(1)) = instanceIndex And CInt(strSubItems(2)) = partIndex Then
              objSelectedItem.Remove()
            End If
          Next objSelectedItem
        End If
      ElseIf mnuUpdate1.Tag = "SW" Then
        Dim nTotalCount As Integer
        Dim nItemCount As Integer
        Dim objFeatureRow As ListViewItem

        nItemCount = 1
        Me.Cursor = Cursors.WaitCursor
        ShowProgressBar(True)
        ProgressBarMessage(clsLanguage.langStr(1084))

        nTotalCount = lvResults.SelectedItems.Count

        ' Another component can change BuildStage away from InitializatioinStarted on cancel or
        ' failure. The loop stops on the first such change.
        objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.InitializatioinStarted
        For Each objFeatureRow In lvResults.SelectedItems
          ListItemUpdate(objCompare.objResults, objFeatureRow)
          ProgressBarValue(nItemCount, nTotalCount)
          nItemCount += 1
          ' Added a sanity check becuase the action was canceled by the user or the update failed.
          If objRevisions.BuildStage <> cwUDTDEF.clsECADRevisions.eBuildStage.InitializatioinStarted Then
            Exit For
          End If
        Next
        objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.None

        Me.Cursor = Cursors.Default
        ShowFeedback(clsLanguage.langStr(1115), eFeedbackIcons.Checked)
      End If
    End If
    ' An emptied list gets the "XX,0,0" placeholder row, which CompareListEmpty treats as no
    ' differences.
    If lvResults.Items.Count = 0 Then
      Dim objNoChangeRow As New ListViewItem
      objNoChangeRow.Text = ""
      tmpString = " (" & clsLanguage.langStr(183) & ")" '"There are no differences between iDF files."
      objNoChangeRow.SubItems.Add(tmpString)
      objNoChangeRow.ImageIndex = 0
      objNoChangeRow.Tag = "XX,0,0"
      lvResults.Items.Add(objNoChangeRow)
    Else
      If bAddedFeatureRows Then
        lvResults.Columns(0).Width = 80
        lvResults.Columns(1).Width = 100
        ' The first two columns take 80 + 100 = 180 pixels, and 10 more are left as margin. For
        ' example, a 600-pixel list gives column 2 a width of 410.
        tmpString = CStr(lvResults.Width - 190) ' Just the div by 3 is no longer valid since we show less columns.  We can make the changed column significantly wider.
        lvResults.Columns(2).Width = CInt(tmpString)
      End If
    End If
    ' The assembly is rebuilt and BuildStage reset even when nothing was applied.
    objCADInterface.RebuildAssembly()
    objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.None
    ProgressBarMessage("")
    Me.Cursor = Cursors.Default
  End Sub

  Private Sub mnuUpdate2_Click(sender As Object, e As System.EventArgs) Handles mnuUpdate2.Click
    UpdateAll() ' Refactored some code that is being re-used
  End Sub

  ' Refactored some code that is being re-used
  Private Function UpdateAll(Optional ByRef UserCancelled As Boolean = False) As Boolean
    ' For code style purposes I'm changing 'rtn' to a more descriptive 'result'
    Dim result As Boolean
    Dim bAddedFeatureRows As Boolean = False
    Dim strSubItems() As String
    Dim ID As String
    Dim instanceIndex, partIndex As Integer
    Dim objSelectedItem As ListViewItem
    Try
      UserCancelled = False
      If mnuUpdate2.Tag = "CW" Then
        If lvResults.SelectedItems.Count > 0 Then
          strSubItems = Split(lvResults.SelectedItems.Item(0).Tag, ",")
          ID = strSubItems(0)
          instanceIndex = CInt(strSubItems(1))
          partIndex = CInt(strSubItems(2))
          ' Passes False where UpdateSelected passes True to MergeChange.
          If objCompare.MergeChange(ID, instanceIndex, partIndex, False) = True Then
            ' Update the main form and any child forms
            RefreshChildForms(False, False, "", True, True)
            ' Start with the item that was selected.
            For Each objSelectedItem In lvResults.Items
              strSubItems = Split(objSelectedItem.Tag, ",")
              If strSubItems(0) = ID And CInt(strSubItems(1)) = instanceIndex And CInt(strSubItems(2)) = partIndex Then
                objSelectedItem.Remove()
              End If
            Next objSelectedItem
          End If
        End If
      ElseIf mnuUpdate2.Tag = "SW" Then
        If lvResults.Items.Count > 0 Then
          objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.InitializatioinStarted ' Added a sanity check becuase the action was canceled by the user or the update failed.
          ' On failure the list is kept and reported as cancelled, so the rows can still be
          ' retried.
          If UpdateAllComponents(objCompare.objResults) = True Then
            ShowFeedback(clsLanguage.langStr(1115), eFeedbackIcons.Checked)
            lvResults.Items.Clear()
          Else
            UserCancelled = True
          End If
        End If
      End If
      If lvResults.Items.Count = 0 Then
        Dim objNoChangeRow As New ListViewItem
        objNoChangeRow.Text = ""
        objNoChangeRow.ImageIndex = 0
        objNoChangeRow.Tag = "XX,0,0"
        objNoChangeRow.SubItems.Add(" (" & clsLanguage.langStr(183) & ")")
        lvResults.Items.Add(objNoChangeRow)
      Else
        If bAddedFeatureRows Then
          lvResults.Columns(0).Width = 80
          lvResults.Columns(1).Width = 100
          lvResults.Columns(2).Width = lvResults.Width - 190 ' 80 - 80 - 2: Just the div by 3 is no longer valid since we show less columns.  We can make the changed column significantly wider.
        End If
      End If

      objCADInterface.RebuildAssembly()
      objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.None
      ProgressBarMessage("")
      Me.Cursor = Cursors.Default
      result = True
    Catch ex As Exception
      objRevisions.BuildStage = cwUDTDEF.clsECADRevisions.eBuildStage.None
      ProgressBarMessage("")
      Me.Cursor = Cursors.Default
      result = False
      MessageBox.Show(ex.Message, clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
    Return result
  End Function

#End Region

  ''' <summary>
  ''' 'Check if any MCAD updates are ready to push
  ''' </summary>
  ''' <returns>
  ''' True if there are no updates to push
  ''' </returns> 
  Private Function CompareListEmpty() As Boolean
    ' True for an empty list, and also for a list holding only the "XX,0,0" placeholder row.
    If lvResults.Items.Count = 0 Then
      Return True
    Else
      If lvResults.Items.Count = 1 And lvResults.Items(0).Tag = "XX,0,0" Then 'Shows no differences
        Return True
      End If
    End If
    Return False
  End Function

  ''' <summary>
  ''' Update list items in the file in the compare window
  ''' </summary>
  ''' <param name="objResultsIn">Results from compare form</param>
  ''' <param name="item">Updates results form list view</param>
  Private Function ListItemUpdate(ByRef objResultsIn As cwUDTDEF.clsRevision, ByRef item As ListViewItem) As Boolean
    Dim strSubItems() As String
    Dim ID As String
    Dim instanceIndex, partIndex As Integer
    strSubItems = Split(item.Tag, ",")
    ID = strSubItems(0)
    instanceIndex = CInt(strSubItems(1))
    partIndex = CInt(strSubItems(2))
    Select Case ID
      ' All board-level rows share a single board update applied to Boards(0). One success
      ' therefore clears every board-level row at once.
      Case "BD", "NH", "PH", "RI", "CI", "RK", "CK", "VK", "TK", "PK", "SK", "HK", "OO", "CG", "UG" 'row a board update
        If ApplyBoardUpdate(objResultsIn.objECAD.Boards(0), "") Then
          For Each objSelectedItem As ListViewItem In lvResults.Items
            ' This prefix list must match the Case list above, or board rows that were applied
            ' stay listed.
            If objSelectedItem.Tag.ToString.StartsWith("BD") Or objSelectedItem.Tag.ToString.StartsWith("RI") Or objSelectedItem.Tag.ToString.StartsWith("CI") Or objSelectedItem.Tag.ToString.StartsWith("RK") Or
                                                                      objSelectedItem.Tag.ToString.StartsWith("CK") Or
                         objSelectedItem.Tag.ToString.StartsWith("VK") Or
                         objSelectedItem.Tag.ToString.StartsWith("TK") Or
                         objSelectedItem.Tag.ToString.StartsWith("PK") Or
                         objSelectedItem.Tag.ToString.StartsWith("SK") Or
                         objSelectedItem.Tag.ToString.StartsWith("HK") Or
                         objSelectedItem.Tag.ToString.StartsWith("OO") Or
              objSelectedItem.Tag.ToString.StartsWith("NH") Or
              objSelectedItem.Tag.ToString.StartsWith("PH") Or
                         objSelectedItem.Tag.ToString.StartsWith("CG") Or
                         objSelectedItem.Tag.ToString.StartsWith("UG") Then
              objSelectedItem.Remove()
            End If
          Next objSelectedItem
          objResultsIn.objECAD.Boards(0).FilterOut()
          Return True
        Else
          ' On failure the row stays in the list, marked in column 1, and is scrolled into view.
          item.SubItems(1).Text = "[" & clsLanguage.langStr(1082) & "]"
          item.EnsureVisible()
          Return False
        End If

      Case "CO" 'Component update
        ' instanceIndex selects the component and partIndex selects its instance.
        If ApplyComponentUpdate(objResultsIn.objECAD.Boards(0).Components(instanceIndex), partIndex) Then
          objResultsIn.objECAD.Boards(0).Components(instanceIndex).Instances(partIndex).FilterOut()
          item.Remove()
          Return True
        Else
          item.SubItems(1).Text = "[" & clsLanguage.langStr(1082) & "]"
          ' The failure reason in column 2 comes from how the instance changed. Other change kinds
          ' leave the column as it was.
          Select Case objResultsIn.objECAD.Boards(0).Components(instanceIndex).Instances(partIndex).Changed
            Case cwUDTDEF.clsInstance.InstanceChanged.Replaced
              item.SubItems(2).Text = clsLanguage.langStr(1085)
            Case cwUDTDEF.clsInstance.InstanceChanged.PartsOnly
              item.SubItems(2).Text = clsLanguage.langStr(1086)
            Case cwUDTDEF.clsInstance.InstanceChanged.Moved
              item.SubItems(2).Text = clsLanguage.langStr(1087)
          End Select
          item.EnsureVisible()
          Return False
        End If
      ' Unknown tags, including the "XX" placeholder, are not applied.
      Case Else
        Return False
    End Select
  End Function

  Private Sub mnuCompare_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles mnuCompare.Opening
    ShowCompareMenuForItem()
  End Sub
End Class
