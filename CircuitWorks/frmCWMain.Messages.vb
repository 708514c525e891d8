' Reports results and messages to the user from the main form. It adds compare rows for keepouts
' and errors to the results list, writes progress lines, drives the progress bar, and fills the
' shared tvProgress tree with EDMD mailbox items grouped by folder. tvProgress serves all of these
' uses, and its Tag records the layout last chosen; the double-click and Delete handlers read it
' back as mailbox 1 or 2. Each mailbox node keeps its messages in an ArrayList in its Tag and a
' display path in cell 3, which the open and delete paths turn back into files and messages.
' Folder-watcher events arrive off the UI thread and are marshalled with Invoke before
' EDMDReloadFile touches controls or asks whether to reload or discard an incoming file.
Imports cwLanguage.clsLanguage
Imports cwOPTDEF
Imports cwUDTDEF
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    ''' <summary>
    ''' Adds one results row for each change flag set on the keepout's first instance. Changed is a
    ''' bit set tested with And, so one keepout can yield several rows; a keepout that was both
    ''' moved and changed in height gives two. Every row's Tag is "TypeCode,KeepoutNo,0", the same
    ''' three-part form DisplayCompareError uses. Lengths are divided by UnitsFactor and followed by
    ''' UnitsString, while rotation is shown without any units conversion.
    ''' </summary>
    Private Sub DisplayKeepoutResults(ByRef tmpKeepout As clsKeepout, ByVal UnitsFactor As Double, ByVal UnitsString As String, ByVal KeepoutNo As Integer)
        Dim Text As String = ""
        Dim dVal As Double
        Dim ViewAName As String = objCompare.GetobjAName
        Dim ViewBName As String = objCompare.GetobjBName
        Dim lvr As ListViewItem

        'Check if keepout was moved
        If (tmpKeepout.Instances(0).Changed And clsInstance.InstanceChanged.MOVED) Then
            ' The moved row has the name, a description, and a third column that lists only the
            ' offsets that are not zero.
            lvr = New ListViewItem

            lvr.Text = tmpKeepout.Name
            lvr.SubItems.Add(langStr(1346, tmpKeepout.Name))


            ' The numeric location is used as a Boolean, so an axis with a zero offset is left out
            ' of the text. With Obj1View set, the offset is negated so it reads from the other
            ' model's side. For example, Xpos 2.54 with UnitsFactor 25.4 gives 0.1, which is shown
            ' as -0.1 in that view.
            If tmpKeepout.Instances(0).dLocation.Xpos Then
                If Obj1View Then
                    Text = langStr(185, -(tmpKeepout.Instances(0).dLocation.Xpos / UnitsFactor)) & UnitsString
                Else
                    Text = langStr(185, (tmpKeepout.Instances(0).dLocation.Xpos / UnitsFactor)) & UnitsString
                End If
            End If
            If tmpKeepout.Instances(0).dLocation.Ypos Then
                If Obj1View Then
                    Text = Text & langStr(186, -(tmpKeepout.Instances(0).dLocation.Ypos / UnitsFactor)) & UnitsString
                Else
                    Text = Text & langStr(186, (tmpKeepout.Instances(0).dLocation.Ypos / UnitsFactor)) & UnitsString
                End If
            End If
            If tmpKeepout.Instances(0).dLocation.Zpos Then
                If Obj1View Then
                    Text = Text & langStr(187, -(tmpKeepout.Instances(0).dLocation.Zpos / UnitsFactor)) & UnitsString
                Else
                    Text = Text & langStr(187, (tmpKeepout.Instances(0).dLocation.Zpos / UnitsFactor)) & UnitsString
                End If
            End If
            ' Rotation gets the same sign flip and then picks one of two messages by direction. A
            ' value of zero never reaches the direction test because of the Boolean check above.
            If tmpKeepout.Instances(0).dLocation.Rotation Then
                If Obj1View Then
                    dVal = -(tmpKeepout.Instances(0).dLocation.Rotation)
                Else
                    dVal = tmpKeepout.Instances(0).dLocation.Rotation
                End If
                If dVal > 0 Then
                    Text = Text & langStr(188, dVal)
                Else
                    Text = Text & langStr(189, dVal)
                End If
            End If
            ' OnTop only appends a fixed message that carries no value.
            If tmpKeepout.Instances(0).dLocation.OnTop Then
                Text = Text & langStr(190)
            End If

            lvr.ImageIndex = eListViewImages.imgCompComponentMoved
            lvr.SubItems.Add(Text)
            lvr.Tag = tmpKeepout.TypeCode & "," & KeepoutNo & ",0"
            lvr.ToolTipText = lvr.Text & ": " & Text

            lvResults.Items.Add(lvr)

        End If


        ' The added and deleted rows use the same pair of messages and images in mirror image.
        ' With Obj1View, the added row gets message 1347 and image 31 against ViewBName, while the
        ' deleted row gets 1348 and image 29; the other view reverses this. The wording therefore
        ' follows whichever model is being shown.
        If (tmpKeepout.Instances(0).Changed And clsInstance.InstanceChanged.ADDED) Then
            lvr = New ListViewItem

            lvr.Text = tmpKeepout.Name
            If Obj1View Then
                lvr.SubItems.Add(langStr(1347, tmpKeepout.Name, ViewBName))
                lvr.ImageIndex = 31
            Else
                lvr.SubItems.Add(langStr(1348, tmpKeepout.Name, ViewAName))
                lvr.ImageIndex = 29
            End If

            lvr.Tag = tmpKeepout.TypeCode & "," & KeepoutNo & ",0"
            lvr.ToolTipText = lvr.Text & ": " & Text
            lvResults.Items.Add(lvr)
        End If

        If (tmpKeepout.Instances(0).Changed And clsInstance.InstanceChanged.Deleted) Then
            lvr = New ListViewItem
            lvr.Text = tmpKeepout.Name
            If Obj1View Then
                lvr.SubItems.Add(langStr(1348, tmpKeepout.Name, ViewBName))
                lvr.ImageIndex = 29
            Else
                lvr.SubItems.Add(langStr(1347, tmpKeepout.Name, ViewAName))
                lvr.ImageIndex = 31
            End If
            lvr.Tag = tmpKeepout.TypeCode & "," & KeepoutNo & ",0"
            lvr.ToolTipText = lvr.Text & ": " & Text
            lvResults.Items.Add(lvr)
        End If

        'Check to see if height was changed
        If (tmpKeepout.Instances(0).Changed And clsInstance.InstanceChanged.HeightChanged) Then
            'Height Changed
            lvr = New ListViewItem

            lvr.Text = tmpKeepout.Name
            lvr.SubItems.Add(langStr(1419))
            lvr.ImageIndex = eListViewImages.imgCompComponentHeight

            ' Height is converted to display units and rounded to four places, so 12.7 with a
            ' factor of 25.4 gives 0.5.
            Text = langStr(1420, Math.Round(tmpKeepout.Height / UnitsFactor, 4)) & UnitsString
            lvr.SubItems.Add(Text)

            lvr.Tag = tmpKeepout.TypeCode & "," & KeepoutNo & ",0"
            lvr.ToolTipText = lvr.Text & ": " & Text
            lvResults.Items.Add(lvr)
        End If
    End Sub

    ''' <summary>
    ''' Shows a single error row in the compare results. It opens the compare window first and tiles
    ''' the child windows vertically when more than one is open.
    ''' </summary>
    Private Sub DisplayCompareError(ByVal ErrorMessage As String)
        Dim lvr As New ListViewItem

        ShowCompareWindow(True)
        If nWindows > 1 Then Me.LayoutMdi(MdiLayout.TileVertical)

        ' The third column gets zero width and the second is widened, so the message takes up the
        ' whole row.
        lvResults.Columns.Item(0).Width = 80
        lvResults.Columns.Item(1).Width = 750
        lvResults.Columns.Item(2).Width = 0

        lvr.Text = langStr(1282) ' Compare Error
        lvr.SubItems.Add(ErrorMessage)
        lvr.ImageIndex = 7
        ' The tag keeps the three-part comma form used by result rows, with XX in place of a type
        ' code.
        lvr.Tag = "XX,0,0"
        lvr.ToolTipText = lvr.Text & ": " & ErrorMessage

        lvResults.Items.Add(lvr)
    End Sub

    ''' <summary>
    ''' Pushes the compare results into the model through UpdateAllComponents and returns whatever
    ''' that call returns. BuildStage stays InProgress for the duration, which is what lets
    ''' barProgress_Click offer a cancel. It is reset to NotInprogress afterwards, whether the
    ''' update succeeded or not.
    ''' </summary>
    Private Function ApplyAllChangesToSW(ByRef objResultsIn As clsRevision) As Boolean
        objRevisions.BuildStage = clsECADRevisions.eBuildStage.InProgress
        ApplyAllChangesToSW = UpdateAllComponents(objCompare.objResults)

        ' Only when the newest revision is owned by the board is its ECAD file path recorded as
        ' the external location of the current document, using the EDMD decimal delimiter option.
        If clsRevision.RevisionOwner.Board = objRevisions.Revisions(objRevisions.Revisions.Length - 1).Owner Then
            EDMD.EDMDMain.SetExternalLocation(objRevisions.Revisions(objRevisions.Revisions.Count - 1).ECADFilePath, swCADFunc.clsSWFunc.Instance.GetCurrentDocName, True, clsOptions.Instance.GetEDMDDecimalDelimiter)
        End If

        objRevisions.BuildStage = clsECADRevisions.eBuildStage.NotInprogress
        ' Image 8 is one of the two values that ShowFeedback still shows when progress messages
        ' are limited.
        ShowFeedback(langStr(1115, False), 8)    '"Save all changes to SolidWorks before saving MCAD file."

        ProgressBarMessage("")
        Me.Cursor = Cursors.Default
    End Function


    ''' <summary>
    ''' Shows or hides the docked bar that hosts tvProgress, and sets its heading and column layout
    ''' for the use given.
    ''' </summary>
    Private Sub ShowFeedbackWindow(ByVal WindowUse As Byte, Optional ByVal ShowWindow As Boolean = True, Optional ByVal ShowProgBar As Boolean = True, Optional ByVal ClearWindow As Boolean = False)
        'This function is used to show or hide the Child Progress window.

        If ShowWindow Then
            'Each window type has a different label and columns displayed
            Select Case WindowUse
                ' Layouts 1 and 2 show column headers and auto-size the first column. These are
                ' the values the double-click and Delete handlers later read back from the Tag as
                ' mailbox 1 and mailbox 2.
                Case 1
                    barProgress.Text = langStr(1334) '"Compare results"
                    DockContainerItemProgress.Text = langStr(1334)
                    tvProgress.ColumnsVisible = True
                    tvProgress.Columns.Item(0).Width.AutoSize = True
                    tvProgress.Columns.Item(0).Width.AutoSizeMinHeader = True
                Case 2
                    barProgress.Text = langStr(1335) '"Build About"
                    DockContainerItemProgress.Text = langStr(1335)
                    tvProgress.ColumnsVisible = True
                    tvProgress.Columns.Item(0).Width.AutoSize = True
                    tvProgress.Columns.Item(0).Width.AutoSizeMinHeader = True
                ' Any other value gives a plain progress list, with headers hidden and the single
                ' column fixed at the tree's current width so each line spans the tree.
                Case Else
                    barProgress.Text = langStr(1133) '"Progress"
                    DockContainerItemProgress.Text = langStr(1133)

                    tvProgress.ColumnsVisible = False
                    tvProgress.Columns.Item(0).Width.AutoSize = False
                    tvProgress.Columns.Item(0).Width.AutoSizeMinHeader = False
                    tvProgress.Columns.Item(0).Width.Absolute = tvProgress.Width
            End Select

            ' Remember which window is visible. Used when mouse leaves window.
            tvProgress.Tag = WindowUse

            ' The bar, the dock container and the dock item are shown or hidden together, and only
            ' when the bar's visibility actually changes.
            If Not barProgress.Visible Then
                barProgress.Visible = True
                ProgressDockContainer.Visible = True
                DockContainerItemProgress.Visible = True
            End If
            ' Nodes are cleared only on request, so successive calls can keep appending to the
            ' same log, but the feedback label is reset every time the window is shown.
            If ClearWindow Then tvProgress.Nodes.Clear()
            lblFeedback.Text = ""
        Else
            If barProgress.Visible Then
                DockContainerItemProgress.Visible = False
                ProgressDockContainer.Visible = False
                barProgress.Visible = False
            End If
        End If
        ' This runs in both branches, so the progress controls follow ShowProgBar independently of
        ' ShowWindow.
        ShowProgressBar(ShowProgBar)
    End Sub


    ''' <summary>
    ''' Appends one line to tvProgress, but only while the form is visible. ImageNo serves here only
    ''' as a filter key. With ShowProgressMessages at 0 every message is shown; at 1 only images 7
    ''' and 8 are shown; at any other value nothing is shown.
    ''' </summary>
    Private Sub ShowFeedback(ByVal MessageIn As String, Optional ByVal ImageNo As Integer = 0)
        'Show message in feedback window

        Dim objNode As DevComponents.AdvTree.Node

        If Me.Visible Then
            If CInt(clsOptions.Instance.ShowProgressMessages) = 0 Or (CInt(clsOptions.Instance.ShowProgressMessages) = 1 And ImageNo = 7) Or (CInt(clsOptions.Instance.ShowProgressMessages) = 1 And ImageNo = 8) Then
                ' If a mailbox layout left the first column auto-sized, it is switched back to a
                ' fixed width equal to the tree before the plain text is added.
                If Not tvProgress.Columns.Item(0).Width.Absolute = tvProgress.Width Then
                    tvProgress.Columns.Item(0).Width.AutoSize = False
                    tvProgress.Columns.Item(0).Width.AutoSizeMinHeader = False
                    tvProgress.Columns.Item(0).Width.Absolute = tvProgress.Width
                End If
                MessageIn = " " & MessageIn
                objNode = New DevComponents.AdvTree.Node(MessageIn)
                tvProgress.Nodes.Add(objNode)
                ' Scrolls to the new line and pumps the message queue so the line is painted
                ' during long operations. This also lets other queued UI events run at this point.
                objNode.EnsureVisible()
                System.Windows.Forms.Application.DoEvents()
                objNode = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds tvProgress as a mailbox from database messages, with one top-level node per folder.
    ''' The first message seen for a folder supplies the node's text and cells. Later messages from
    ''' the same folder are only added to the ArrayList kept in that node's Tag, which
    ''' GetSelectedMsgsFromMailbox later flattens. A Nothing array leaves the tree empty but still
    ''' sorted.
    ''' </summary>
    Private Sub ShowMailItems(ByVal messages() As belbeLor.clsDatabase.Message)
        Dim objNode As DevComponents.AdvTree.Node
        Dim objCell As Cell
        Dim objSubNode As DevComponents.AdvTree.Node
        Dim htbl As Hashtable
        Dim al As New ArrayList
        Dim strDescr() As String
        Dim strComp As String

        tvProgress.Nodes.Clear()

        If Not messages Is Nothing Then
            htbl = New Hashtable(messages.Length)
            For Each msg As belbeLor.clsDatabase.Message In messages
                ' Folders are keyed by their full directory name in a Hashtable, whose default
                ' string comparison is case-sensitive, so the same folder spelled in another case
                ' forms a separate group.
                If Not htbl.ContainsKey(IO.Path.GetDirectoryName(msg.Filename)) Then
                    'Message from a specific directory
                    al = New ArrayList
                    al.Add(msg)

                    ' Every mailbox node has the same cell layout: the node text is the message
                    ' type, followed by the folder relative to the shared folder, the description,
                    ' the display path and the timestamp. OpenSelectedItem reads the display path
                    ' from cell 3, and the final sort uses column 4.
                    objNode = New DevComponents.AdvTree.Node(msg.MessageType)
                    objCell = New Cell
                    Select Case msg.MessageType
                        Case "Response"
                            objNode.ImageIndex = eListViewImages.imgEDMDMailItemSent    ' 26
                        Case "Change"
                            objNode.ImageIndex = eListViewImages.imgEDMDMailItemAmend   '27
                        Case Else
                            objNode.ImageIndex = eListViewImages.imgEDMDMailItemIDF     '32
                    End Select

                    ' Removing the shared folder prefix leaves the board folder name, which is
                    ' compared with objRevisions.BoardName below. Replace is case-sensitive and
                    ' removes every occurrence of the prefix text.
                    strComp = IO.Path.GetDirectoryName(msg.Filename).Replace(clsOptions.Instance.EDMDSharedFolder, "")
                    objCell = New Cell(strComp)
                    objNode.Cells.Add(objCell)

                    If msg.Description <> "" Then
                        'Multiple instances of different boards have to be a level deeper in order to reflect the proper amount of comments.
                        strDescr = msg.Description.Split(";"c)
                        If strDescr.Length > 1 Then
                            For i As Integer = 0 To strDescr.Length - 1
                                objSubNode = New DevComponents.AdvTree.Node("[" & (i + 1).ToString & "]")
                                objCell = New Cell(IO.Path.GetDirectoryName(msg.Filename).Replace(clsOptions.Instance.EDMDSharedFolder, ""))
                                objSubNode.Cells.Add(objCell)
                                objCell = New Cell(strDescr(i))
                                objSubNode.Cells.Add(objCell)
                                objNode.Nodes.Add(objSubNode)
                            Next i
                        End If
                    End If
                    objCell = New Cell(msg.Description)
                    objNode.Cells.Add(objCell)

                    objCell = New Cell(msg.Filename.Replace(clsOptions.Instance.EDMDSharedFolder, "[EDMD]:\"))
                    objNode.Cells.Add(objCell)

                    ' The timestamp is read as ticks counted from DateTime's zero value and shown
                    ' in the current culture's default format.
                    Dim t As New DateTime
                    t = t.AddTicks(msg.Timestamp)
                    objCell = New Cell(t.ToString)
                    objNode.Cells.Add(objCell)

                    objNode.Tag = al
                    ' Read items are shown in grey text, while unread items keep their default
                    ' colours. Either kind is highlighted, pink for read and red for unread, when
                    ' it belongs to the loaded board and the list is not already filtered to that
                    ' board.
                    If msg.IsRead = 1 Then
                        'Set text color of already read items
                        objNode.Style = New ElementStyle
                        objNode.Style.TextColor = System.Drawing.Color.Gray
                        If Not objRevisions Is Nothing AndAlso (strComp = objRevisions.BoardName And Not clsOptions.Instance.EDMDShowCurrentFilesOnly) Then
                            objNode.Style.BackColor = System.Drawing.Color.LightPink
                        End If
                    Else
                        'Set text color of unread items
                        If Not objRevisions Is Nothing AndAlso (strComp = objRevisions.BoardName And Not clsOptions.Instance.EDMDShowCurrentFilesOnly) Then
                            objNode.Style = New ElementStyle
                            objNode.Style.BackColor = System.Drawing.Color.Red
                        End If
                    End If

                    'Display records depending on the show current files only checkbox
                    If clsOptions.Instance.EDMDShowCurrentFilesOnly Then
                        If Not objRevisions Is Nothing AndAlso strComp = objRevisions.BoardName Then
                            tvProgress.Nodes.Add(objNode)
                        End If
                    Else
                        tvProgress.Nodes.Add(objNode)
                    End If
                    htbl.Add(IO.Path.GetDirectoryName(msg.Filename), objNode)
                Else
                    objNode = DirectCast(htbl.Item(IO.Path.GetDirectoryName(msg.Filename)), DevComponents.AdvTree.Node)
                    al = DirectCast(objNode.Tag, ArrayList)
                    al.Add(msg)
                End If
            Next
        End If
        System.Windows.Forms.Application.DoEvents()
        ' Rows are sorted by column 4, the timestamp, after pending UI events have been pumped.
        tvProgress.Columns(4).Sort(True)
        objNode = Nothing
    End Sub

    ''' <summary>
    ''' Handles an incoming EDMD file on the UI thread. A file produced on the MCAD side, recognised
    ''' by an MCAD_ name or by the IDX creator, only clears the pending ECAD task and response
    ''' flags. Any other file matters only when a child window already holds the board from that
    ''' folder; the user then either reloads it or discards the file.
    ''' </summary>
    Private Sub EDMDReloadFile(EDMDFile As EDMD.EDMDMain)
        'need to reload par/idf file into the same window
        'EDMD/3DEXP functionality - Check IDX file for MCAD Owner
        Dim mcadName As String = LORRELIO.EDMDMain.DetermineCreatorFromIDXFile(EDMDFile.fileName)
        If EDMDFile.fileName.ToUpper().Contains("MCAD_") OrElse mcadName.Equals("SOLIDWORKS", StringComparison.OrdinalIgnoreCase) Then
            ' Each flag is cleared separately, so the status refresh runs once for every flag that
            ' was set.
            If obj3DExperiencePanel.GetEcadTaskStatusFlag() Then
                obj3DExperiencePanel.SetEcadTaskStatusFlag(False)
                obj3DExperiencePanel.SetECADResponseAndTaskStatus()
            End If
            If obj3DExperiencePanel.GetEcadResponseStatusFlag() Then
                obj3DExperiencePanel.SetEcadResponseStatusFlag(False)
                obj3DExperiencePanel.SetECADResponseAndTaskStatus()
            End If
        Else
            ' If no child window is open for the file's folder, nothing further happens and the
            ' file is left in place.
            Dim xchildForm As frmCWChild = GetChildWindowFromFolderName(EDMDFile.fileName, True)
            If Not xchildForm Is Nothing Then
                'A file is currently open, prompt to reload it.
                obj3DExperiencePanel.SetEcadTaskStatusFlag(True)
                obj3DExperiencePanel.SetECADResponseAndTaskStatus()
                If ShowMessage(langStr(1358, EDMDFile.boardInfo.boardName), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                    OpenECADFile(EDMDFile.fileName)

                    ' After a reload both flags are cleared, in the same way as for files produced
                    ' on the MCAD side.
                    If obj3DExperiencePanel.GetEcadTaskStatusFlag() = True Then
                        obj3DExperiencePanel.SetEcadTaskStatusFlag(False)
                        obj3DExperiencePanel.SetECADResponseAndTaskStatus()
                    End If
                    If obj3DExperiencePanel.GetEcadResponseStatusFlag() = True Then
                        obj3DExperiencePanel.SetEcadResponseStatusFlag(False)
                        obj3DExperiencePanel.SetECADResponseAndTaskStatus()
                    End If

                    'XDOTWork fix
                    If clsOptions.Instance.IsSwXDotWorks And clsOptions.Instance.SW3DExperienceState = clsOptions.eSW3DExperienceState.Online Or clsOptions.Instance.Is3DEXPConnector And clsOptions.Instance.SW3DExperienceState = clsOptions.eSW3DExperienceState.Online Then
                        If EDMDFile.fileName.Contains(".idx") AndAlso EDMDFile.MessageType = "Response" Then
                            updateTaskAfterBuildModel = True
                        End If
                    End If
                Else
                    Try
                        ' Declining discards the file. Its attributes are cleared first so that a
                        ' read-only file can be deleted, then its database entry is removed, and
                        ' the platform task is marked Done if a client exists. Any exception stops
                        ' these steps where it occurred and is ignored, so the file or its entry
                        ' can remain.
                        File.SetAttributes(EDMDFile.fileName, FileAttributes.Normal)
                        File.Delete(EDMDFile.fileName)
                        belbeLor.clsDatabase.Message.DeleteFileEntry(EDMDFile.fileName)
                        If Not IsNothing(platformClient) Then platformClient.UpdateTaskMaturityState(_cw3DXWebClient.API.TaskState.Done)
                    Catch ex As Exception
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Event handler for new files in the watched folders. It passes only sender, the EDMD file, on
    ''' to EDMDReloadFile.
    ''' </summary>
    Private Sub EDMDMessageCreated(sender As Object, msg As belbeLor.clsDatabase.Message)
        Dim EDMDFile As EDMD.EDMDMain

        ' An event is raised to this subroutine when a file is added to the folder being watched
        ' Since the watched folders are on a different thread you cannot change anything on the UI directly from these threads, 
        ' if you do (even by an assignment like boul1.sw = 0)
        ' this raises an invalid cross-thread exception.  Since both EDMD watcher and Load File (to MRU of SW DLL) run on the background
        ' therefore we need to show those waiting messages in the edmd mailbox individually.

        Dim objParams(0) As Object
        ' Invoke blocks until EDMDReloadFile finishes on the UI thread, so the watcher thread
        ' waits while the user answers any prompt.
        If Me.InvokeRequired Then
            objParams(0) = sender
            Me.Invoke(New ProcessMessageDelegate(AddressOf EDMDReloadFile), objParams)
            Exit Sub
        End If

        ' This point is reached only on the UI thread, where a missing sender is ignored.
        If sender Is Nothing Then Exit Sub
        EDMDFile = DirectCast(sender, EDMD.EDMDMain)
        EDMDReloadFile(EDMDFile)
    End Sub

    ''' <summary>
    ''' Opens a baseline ECAD file handed over by the platform. It returns True only when the
    ''' XDotWorks option is online, no revisions are loaded and the call comes from another thread.
    ''' In that case the file is opened synchronously on the UI thread and updateTaskAfterBuildModel
    ''' is set. A call made on the UI thread returns False without opening anything.
    ''' </summary>
    Private Function OpenBaselineFileFromPlatform(ByVal filePath As String) As Boolean
        Dim bOpened As Boolean = False

        If Not (clsOptions.Instance.IsSwXDotWorks And clsOptions.Instance.SW3DExperienceState = clsOptions.eSW3DExperienceState.Online) Then
            Return bOpened
        ElseIf Not IsNothing(objRevisions) Then
            Return bOpened
        Else
            Dim objParams(0) As Object
            If Me.InvokeRequired Then
                objParams(0) = filePath
                Me.Invoke(New ProcessMessageDelegate(AddressOf OpenECADFile), objParams)
                updateTaskAfterBuildModel = True
                bOpened = True
            End If
            Return bOpened
        End If
    End Function


    ''' <summary>
    ''' Builds the same mailbox layout as the other overload, but from a tree whose top-level node
    ''' Tags each hold one message. Every such Tag must be a message, since it is cast without a
    ''' check. Grouping by folder, highlighting and the current-files-only filter work the same way.
    ''' </summary>
    Private Sub ShowMailItems(ByVal sender As DevComponents.AdvTree.AdvTree)
        Dim objNode As DevComponents.AdvTree.Node
        Dim objCell As Cell
        Dim objSubNode As DevComponents.AdvTree.Node
        Dim al As New ArrayList
        Dim strDescr() As String
        Dim strComp As String
        Dim htbl As Hashtable

        al = New ArrayList
        tvProgress.Nodes.Clear()

        If Not sender Is Nothing Then
            htbl = New Hashtable(sender.Nodes.Count)
            For Each nd As DevComponents.AdvTree.Node In sender.Nodes
                ' Folder grouping uses the same case-sensitive directory key, so nodes from one
                ' folder collapse into the first node built for it.
                If Not htbl.ContainsKey(IO.Path.GetDirectoryName(DirectCast(nd.Tag, belbeLor.clsDatabase.Message).Filename)) Then
                    'Message from a specific directory
                    al = New ArrayList
                    al.Add(nd.Tag)

                    objNode = New DevComponents.AdvTree.Node(CType(nd.Tag, belbeLor.clsDatabase.Message).MessageType)
                    objCell = New Cell
                    Select Case CType(nd.Tag, belbeLor.clsDatabase.Message).MessageType
                        Case "Response"
                            objNode.ImageIndex = eListViewImages.imgEDMDMailItemSent    ' 26
                        Case "Change"
                            objNode.ImageIndex = eListViewImages.imgEDMDMailItemAmend   '27
                        Case Else
                            objNode.ImageIndex = eListViewImages.imgEDMDMailItemIDF     '32
                    End Select

                    strComp = IO.Path.GetDirectoryName(CType(nd.Tag, belbeLor.clsDatabase.Message).Filename).Replace(clsOptions.Instance.EDMDSharedFolder, "")
                    objCell = New Cell(strComp)
                    objNode.Cells.Add(objCell)

                    If CType(nd.Tag, belbeLor.clsDatabase.Message).Description <> "" Then
                        'Multiple instances of different boards have to be a level deeper in order to reflect the proper amount of comments.
                        strDescr = CType(nd.Tag, belbeLor.clsDatabase.Message).Description.Split(";"c)
                        If strDescr.Length > 1 Then
                            For i As Integer = 0 To strDescr.Length - 1
                                objSubNode = New DevComponents.AdvTree.Node("[" & (i + 1).ToString & "]")
                                objCell = New Cell(IO.Path.GetDirectoryName(CType(nd.Tag, belbeLor.clsDatabase.Message).Filename).Replace(clsOptions.Instance.EDMDSharedFolder, ""))
                                objSubNode.Cells.Add(objCell)
                                objCell = New Cell(strDescr(i))
                                objSubNode.Cells.Add(objCell)
                                objNode.Nodes.Add(objSubNode)
                            Next i
                        End If
                    End If
                    objCell = New Cell(CType(nd.Tag, belbeLor.clsDatabase.Message).Description)
                    objNode.Cells.Add(objCell)

                    objCell = New Cell(CType(nd.Tag, belbeLor.clsDatabase.Message).Filename.Replace(clsOptions.Instance.EDMDSharedFolder, "[EDMD]:\"))
                    objNode.Cells.Add(objCell)

                    Dim t As New DateTime
                    t = t.AddTicks(CType(nd.Tag, belbeLor.clsDatabase.Message).Timestamp)
                    objCell = New Cell(t.ToString)
                    objNode.Cells.Add(objCell)

                    objNode.Tag = al
                    If CType(nd.Tag, belbeLor.clsDatabase.Message).IsRead = 1 Then
                        'Set text color of already read items
                        objNode.Style = New ElementStyle
                        objNode.Style.TextColor = System.Drawing.Color.Gray
                        If Not objRevisions Is Nothing AndAlso strComp = objRevisions.BoardName And Not clsOptions.Instance.EDMDShowCurrentFilesOnly Then
                            objNode.Style.BackColor = System.Drawing.Color.LightPink
                        End If
                    Else
                        'Set text color of unread items
                        If Not objRevisions Is Nothing AndAlso strComp = objRevisions.BoardName And Not clsOptions.Instance.EDMDShowCurrentFilesOnly Then
                            objNode.Style = New ElementStyle
                            objNode.Style.BackColor = System.Drawing.Color.Red
                        End If
                    End If

                    'Display records depending on the show current files only checkbox
                    If clsOptions.Instance.EDMDShowCurrentFilesOnly Then
                        If Not objRevisions Is Nothing AndAlso strComp = objRevisions.BoardName Then
                            tvProgress.Nodes.Add(objNode)
                        End If
                    Else
                        tvProgress.Nodes.Add(objNode)
                    End If
                    htbl.Add(IO.Path.GetDirectoryName(CType(nd.Tag, belbeLor.clsDatabase.Message).Filename), objNode)
                Else
                    objNode = DirectCast(htbl.Item(IO.Path.GetDirectoryName(CType(nd.Tag, belbeLor.clsDatabase.Message).Filename)), DevComponents.AdvTree.Node)
                    al = DirectCast(objNode.Tag, ArrayList)
                    al.Add(nd.Tag)
                End If
            Next
        End If
        System.Windows.Forms.Application.DoEvents()
        tvProgress.Columns(4).Sort(True)
        objNode = Nothing
        objCell = Nothing
        objSubNode = Nothing
        al = Nothing
        strDescr = Nothing
    End Sub

    ''' <summary>
    ''' Scans tvProgress for an error line tagged "7". On the first one found it shows the process
    ''' errors dialog once, modally, and then optionally restores the plain progress layout without
    ''' a progress bar and without clearing the log.
    ''' </summary>
    Private Sub WarnImportErrors(ByVal ShowWindow As Boolean)
        Dim objFeedback As frmProcessErrors
        For Each objNode As DevComponents.AdvTree.Node In tvProgress.Nodes
            If objNode.Tag = "7" Then  'Errors
                objFeedback = New frmProcessErrors
                objFeedback.ShowDialog()
                objFeedback.Dispose()
                If ShowWindow Then
                    ShowFeedbackWindow(0, True, False, False)
                End If
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Flattens the message lists held in the Tags of the selected mailbox nodes into one array.
    ''' Child description nodes carry no Tag and are skipped. With nothing selected the result is
    ''' Nothing rather than an empty array, and DeleteSelectedItem passes that on unchanged.
    ''' </summary>
    Private Function GetSelectedMsgsFromMailbox() As belbeLor.clsDatabase.Message()
        Dim messages() As belbeLor.clsDatabase.Message = Nothing
        Dim iCurrentIndex As Integer

        If Not tvProgress.SelectedNodes Is Nothing Then
            For Each selNode As DevComponents.AdvTree.Node In tvProgress.SelectedNodes
                If Not selNode.Tag Is Nothing Then
                    For Each fileMsg As belbeLor.clsDatabase.Message In DirectCast(selNode.Tag, IEnumerable)
                        ' The array grows by one element per message while keeping the earlier
                        ' entries.
                        ReDim Preserve messages(iCurrentIndex)
                        messages(iCurrentIndex) = fileMsg
                        iCurrentIndex += 1
                    Next
                End If
            Next
        End If
        Return messages
    End Function

    ''' <summary>
    ''' Works out which column header was clicked from the mouse X position and sorts that column.
    ''' Each column counts as its width plus 3 pixels, so for widths 100 and 150 the first two bands
    ''' end at 103 and 256, and a click at 120 sorts column 1. A click to the right of the fifth
    ''' band sorts nothing.
    ''' </summary>
    Private Sub tvProgress_ColumnHeaderMouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles tvProgress.ColumnHeaderMouseUp
        'handles different datatypes in the EDMD mailbox.
        Dim hPos As Integer = e.X
        Dim buffer As Integer = 3 'extra width of each cell
        Dim colWidth0 As Integer = tvProgress.Columns(0).Bounds.Width + buffer
        Dim colWidth1 As Integer = tvProgress.Columns(1).Bounds.Width + buffer
        Dim colWidth2 As Integer = tvProgress.Columns(2).Bounds.Width + buffer
        Dim colWidth3 As Integer = tvProgress.Columns(3).Bounds.Width + buffer
        Dim colWidth4 As Integer = tvProgress.Columns(4).Bounds.Width + buffer

        If hPos < colWidth0 Then
            tvProgress.Columns(0).Sort()
        ElseIf hPos < (colWidth0 + colWidth1) Then
            tvProgress.Columns(1).Sort()
        ElseIf hPos < (colWidth0 + colWidth1 + colWidth2) Then
            tvProgress.Columns(2).Sort()
        ElseIf hPos < (colWidth0 + colWidth1 + colWidth2 + colWidth3) Then
            tvProgress.Columns(3).Sort()
        ElseIf hPos < (colWidth0 + colWidth1 + colWidth2 + colWidth3 + colWidth4) Then
            tvProgress.Columns(4).Sort()
        End If
    End Sub

    Private Sub tvProgress_DoubleClick(ByVal sender As Object, e As System.EventArgs) Handles tvProgress.DoubleClick
        ' Only layout 1 opens the selected item on double-click; the Tag holds the value last
        ' passed to ShowFeedbackWindow.
        If sender.Tag = 1 Then OpenSelectedItem()
    End Sub

    ''' <summary>
    ''' Opens the file behind the selected mailbox row. It turns the display path in cell 3 back
    ''' into a real path by swapping [EDMD]:\ for the shared folder and opens it. It then reloads
    ''' the mailbox with the same query DeleteSelectedItem uses for mailbox 1 and refreshes the mail
    ''' icons. With no selection nothing happens.
    ''' </summary>
    Private Sub OpenSelectedItem()
        If Not tvProgress.SelectedNode Is Nothing Then
            OpenECADFile(tvProgress.SelectedNode.Cells.Item(3).Text.Replace("[EDMD]:\", cwOPTDEF.clsOptions.Instance.EDMDSharedFolder))

            ShowMailItems(cwEDMDUDT.Messaging.GetMessages(cwOPTDEF.clsOptions.Instance.EDMDSharedFolder, True, False, 0))
            SetEDMDMailIcons()
        End If
    End Sub

    Private Sub tvProgress_KeyUp(ByVal sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles tvProgress.KeyUp
        If e.KeyCode = Keys.Delete Then
            ' The tree's Tag tells DeleteSelectedItem which mailbox list to rebuild after
            ' deleting.
            DeleteSelectedItem(sender.Tag)
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected messages, then rebuilds the list for mailbox 1 or 2 using that
    ''' mailbox's own query. Any other value deletes the messages without refreshing the tree.
    ''' </summary>
    Private Sub DeleteSelectedItem(mailbox As Byte)
        cwEDMDUDT.Messaging.DeleteMessages(GetSelectedMsgsFromMailbox)

        If mailbox = 1 Then
            ShowMailItems(cwEDMDUDT.Messaging.GetMessages(cwOPTDEF.clsOptions.Instance.EDMDSharedFolder, True, False, 0))
        ElseIf mailbox = 2 Then
            ShowMailItems(cwEDMDUDT.Messaging.GetMessages(cwOPTDEF.clsOptions.Instance.EDMDSharedFolder, True, True, 1))
        End If
    End Sub

#Region "Progress Bar"

    ''' <summary>
    ''' Hiding zeroes the bar, counter and status so they start clean next time, while showing
    ''' repaints the form and pumps events at once.
    ''' </summary>
    Private Sub ShowProgressBar(ByVal Show As Boolean)
        If Not Show Then
            ProgressBarValue(0, 0)
            lblCount.Text = "0/0"
            lblStatus.Text = ""
        End If
        ProgressBar.Visible = Show
        lblCount.Visible = Show
        lblStatus.Visible = Show
        If Show Then
            Me.Refresh()
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing during API calls. The maximum is set before the value, and the value is capped
    ''' to it, so NoIn 12 with OutOf 10 shows 10 and " 10/10".
    ''' </summary>
    Private Sub ProgressBarValue(ByVal NoIn As Integer, ByVal OutOf As Integer)
        ' This subroutine will update the progress bar and percentage complete textbox to show
        ' iNo out of iOutOf objects complete

        If Not IsAPICall Then
            ProgressBar.Maximum() = OutOf   'Set maximum

            If NoIn > OutOf Then NoIn = OutOf    'Check that current loop iteration is not past the expected total   
            ProgressBar.Value() = NoIn 'Set current value of Progress Bar
            lblCount.Text = " " & NoIn & "/" & OutOf
        End If
    End Sub

    Private Sub ProgressBarMessage(ByVal TextIn As String)
        lblStatus.Text = TextIn
    End Sub

    ''' <summary>
    ''' Resets the bar to an empty 0 of 0 and clears the status text.
    ''' </summary>
    Private Sub ClearProgress()
        ' This subroutine will initialize progress indicators to 0
        ProgressBarValue(0, 0)
        lblStatus.Text = ""
    End Sub

#End Region

    ''' <summary>
    ''' Repaints the active child form when the progress bar's auto-hide state changes, so its
    ''' contents are redrawn.
    ''' </summary>
    Private Sub barProgress_AutoHideChanged(sender As Object, e As System.EventArgs) Handles barProgress.AutoHideChanged
        If Not objChildForm Is Nothing Then objChildForm.Refresh()
    End Sub

    Private Sub barProgress_AutoHideDisplay(sender As Object, e As DevComponents.DotNetBar.AutoHideDisplayEventArgs) Handles barProgress.AutoHideDisplay
        ' Repaints the active child form again when the auto-hidden bar slides into view.
        If Not objChildForm Is Nothing Then objChildForm.Refresh()
    End Sub

    Private Sub barProgress_Click(sender As System.Object, e As System.EventArgs) Handles barProgress.Click
        'Ask user if they want to cancel the build board.
        'If yes blast delete all the rows in the tblRegister, tblRevisions and tblComponentInstances in the database for tblBoards.intBoardID
        If Not objRevisions Is Nothing AndAlso Not objRevisions.objECAD.Boards(0) Is Nothing AndAlso objRevisions.BuildStage > 0 Then
            ' A cancel is offered only while a board is loaded and BuildStage is above zero, with
            ' No as the default button. Answering Yes only sets BuildStage to CancelBuild and
            ' leaves any further action to the code that checks the stage.
            If ShowMessage(langStr(240), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                objRevisions.BuildStage = clsECADRevisions.eBuildStage.CancelBuild
            End If
        End If
    End Sub


End Class
