' Drives the main form's comparison-results list, the progress tree's context menu, keyboard and
' popup handling, construction, and the API entry points for opening and building a board. A
' selection in lvResults decodes the item's Tag to enable the update and result-view menus, and
' the result-view menus redraw objCompare through DisplayCompareResults. The progress menu changes
' shape depending on tvProgress.Tag, and it reloads messages from the shared EDMD folder whenever
' the show-all or show-current choice changes. OpenECADFileFromAPI fills objRevisions, and
' BuildFromAPI then reads it, so the open call has to succeed first. The constructor sets up
' shared fields, and it builds controls and handlers only when not running for the API.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.IO
Imports System.Runtime
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Xml.Serialization
Imports cwUDTDEF
Imports belbeLor
Imports cwEDMDUDT
Imports cwPADSUDT
Imports cwDPIHelper
Imports cwUDTTree
Imports DevComponents.Editors
Imports DevComponents.DotNetBar
Imports DevComponents.Editors.DateTimeAdv
Imports swCADFunc.clsSWFunc
Imports cwOPTDEF.clsOptions
Imports cwLanguage.clsLanguage
Imports System.Threading.Thread
Imports System.Net.Mime.MediaTypeNames
Imports System.Windows.Forms.Application
Imports swCADFunc.WinHooks

Partial Public Class frmCWMain
    Inherits Office2007RibbonForm

#Region "COMPARE TREES"

    ''' <summary>
    ''' Remembers the last clicked column, so a repeated click on the same header can flip the sort
    ''' direction.
    ''' </summary>
    Private SortingColumn As ColumnHeader
    Private Sub ShowCompareMenuForItem()




        If lvResults.SelectedItems.Count > 0 Then
            'get the selected item in revisions list that matches the selected 
            'node in the treeview
            Dim sData() As String = Split(lvResults.SelectedItems(0).Tag, ",")
            Dim sType As String = sData(0)
            Dim nIndex As Integer = sData(1)
            Dim nChildIndex As Integer = sData(2)

            Select Case sType
                ' Board-level and hole types enable both the update and the result-view menus,
                ' without highlighting.
                Case "BD", "NH", "PH"

                    mnuUpdate1.Enabled = True
                    mnuUpdate2.Enabled = True

                    mnuRes1.Enabled = True
                    mnuRes2.Enabled = True
                Case "CO"

                    ' Highlights the reference designator of one placed instance on board 0; for
                    ' example, a Tag of "CO,3,0" picks instance 0 of component 3.
                    HighlightInPreviews(objCompare.objResults.objECAD.Boards(0).Components(nIndex).Instances(nChildIndex).RefDes)

                    mnuUpdate1.Enabled = True
                    mnuUpdate2.Enabled = True

                    mnuRes1.Enabled = True
                    mnuRes2.Enabled = True
                Case "RI", "CI", "RK", "CK", "VK", "TK", "PK", "SK", "HK", "OO", "CG", "UG"
                    mnuUpdate1.Enabled = True
                    mnuUpdate2.Enabled = True

                    mnuRes1.Enabled = True
                    mnuRes2.Enabled = True
                ' Layer rows can switch result views but cannot be updated.
                Case "LY"
                    mnuUpdate1.Enabled = False
                    mnuUpdate2.Enabled = False

                    mnuRes1.Enabled = True
                    mnuRes2.Enabled = True
                Case Else
                    mnuUpdate1.Enabled = False
                    mnuUpdate2.Enabled = False

                    mnuRes1.Enabled = False
                    mnuRes2.Enabled = False

            End Select

        Else
            ' With nothing selected, the result-view menus keep their previous state; only the
            ' update menus change, and mnuUpdate2 stays available unless mnuUpdate1 is tagged
            ' "CW".
            If mnuUpdate1.Tag = "CW" Then
                mnuUpdate1.Enabled = False
                mnuUpdate2.Enabled = False
            Else
                mnuUpdate1.Enabled = False
                mnuUpdate2.Enabled = True
            End If

        End If

    End Sub
    Private Sub SortColumns(ByVal ColumnToSort As Integer)

        Dim ch As ColumnHeader = lvResults.Columns(ColumnToSort)

        ' Traced clicks: the first click on column 1 sorts ascending and stores False, a second
        ' click on it sorts descending and stores True, and a third sorts ascending again;
        ' clicking a different column always restarts at ascending.
        Dim sortOrdering As SortOrder
        If (SortingColumn Is Nothing) Then

            sortOrdering = SortOrder.Ascending
            SortAscending = False
        ElseIf (ch.Equals(SortingColumn)) Then

            If SortAscending Then

                sortOrdering = SortOrder.Ascending
                SortAscending = False
            Else
                sortOrdering = SortOrder.Descending
                SortAscending = True
            End If
        Else

            sortOrdering = SortOrder.Ascending
            SortAscending = False
        End If
        SortingColumn = ch

        ' A new comparer is installed on every click, so Sort reorders the rows using the column
        ' and direction just chosen.
        lvResults.ListViewItemSorter = New ListViewCompare(ColumnToSort, sortOrdering)

        lvResults.Sort()
    End Sub
#Region "Results Treeview Events"
    Private Sub mnuRes1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRes1.Click
        ' Keeps the two result-view menus as opposite checks, then redraws the same comparison
        ' from object 1's side.
        mnuRes2.Checked = Not mnuRes1.Checked
        Obj1View = True
        DisplayCompareResults(objCompare)
    End Sub

    Private Sub mnuRes2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRes2.Click
        ' Mirrors mnuRes1_Click, redrawing the comparison from object 2's side.
        mnuRes1.Checked = Not mnuRes2.Checked
        Obj1View = False
        DisplayCompareResults(objCompare)
    End Sub
    Private Sub lvResults_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvResults.ColumnClick
        SortColumns(e.Column)
    End Sub

    Private Sub lvResults_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvResults.Resize
        ' Column 2 takes whatever width is left after columns 0 and 1 plus a 10-pixel margin; for
        ' example, a width of 500 with columns of 100 and 150 gives 240. It keeps its old width
        ' when the result is not positive.
        Dim nWidth As Integer = lvResults.Width - (lvResults.Columns(0).Width + lvResults.Columns(1).Width + 10)
        If nWidth > 0 Then
            lvResults.Columns(2).Width = nWidth
        End If
    End Sub

    Private Sub lvResults_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvResults.SelectedIndexChanged
        ShowCompareMenuForItem()
    End Sub
#End Region
#End Region

#Region "Progress ContextMenu"


    Private Sub mnuProgress_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuProgress.Opening
        ' A Tag of 0 (the "out" mode) offers only saving the tree text, while any other value
        ' shows the item, remove and filter commands instead.
        If tvProgress.Tag = 0 Then  'out
            mnuSaveText.Visible = True
            mnuOpenItem.Visible = False
            mnuRemoveFromList.Visible = False
            mnuShowAll.Visible = False
            mnuShowCurrent.Visible = False
            mnuSep2.Visible = False

        Else    ' in
            mnuSaveText.Visible = False
            mnuOpenItem.Visible = True
            mnuRemoveFromList.Visible = True

            mnuShowAll.Visible = True
            mnuShowCurrent.Visible = True

            mnuSep2.Visible = True


            ' The check marks come from the stored option each time the menu opens, so they always
            ' match the filter currently applied.
            If cwOPTDEF.clsOptions.Instance.EDMDShowCurrentFilesOnly Then
                mnuShowAll.Checked = False
                mnuShowCurrent.Checked = True
            Else
                mnuShowAll.Checked = True
                mnuShowCurrent.Checked = False
            End If

            If tvProgress.SelectedNodes.Count = 0 Then
                mnuRemoveFromList.Enabled = False
                mnuOpenItem.Enabled = False
            Else
                mnuRemoveFromList.Enabled = True
                ' Opening an item is allowed only when Tag is 1; the other "in" modes can remove
                ' selected items but cannot open them.
                If tvProgress.Tag = 1 Then
                    mnuOpenItem.Enabled = True
                Else
                    mnuOpenItem.Enabled = False
                End If
            End If
        End If

    End Sub

    Private Sub mnuSaveText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveText.Click
        SaveProgressToDisk()
    End Sub

    Private Sub mnuOpenItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpenItem.Click
        OpenSelectedItem()
    End Sub

    Private Sub mnuRemoveFromList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemoveFromList.Click
        DeleteSelectedItem(tvProgress.Tag)
    End Sub

    Private Sub mnuShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowAll.Click

        ' Acts only when the choice actually changes, so clicking an already-checked entry does
        ' not reload the list.
        If Not mnuShowAll.Checked Then
            mnuShowAll.Checked = True
            mnuShowCurrent.Checked = False

            ' The option is stored before the messages are fetched, so the reload and later menu
            ' openings both see the new filter.
            cwOPTDEF.clsOptions.Instance.EDMDShowCurrentFilesOnly = False
            Dim objMessage() As clsDatabase.Message
            ' The arguments passed to GetMessages differ by tree mode: (True, False, 0) when Tag
            ' is 1, otherwise (True, True, 1).
            If tvProgress.Tag = 1 Then
                objMessage = Messaging.GetMessages(cwOPTDEF.clsOptions.Instance.EDMDSharedFolder, True, False, 0)
            Else
                objMessage = Messaging.GetMessages(cwOPTDEF.clsOptions.Instance.EDMDSharedFolder, True, True, 1)
            End If

            ShowMailItems(objMessage)
        End If

    End Sub

    Private Sub mnuShowCurrent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowCurrent.Click
        If Not mnuShowCurrent.Checked Then
            mnuShowAll.Checked = False
            mnuShowCurrent.Checked = True

            ' Same flow as mnuShowAll_Click with the filter turned on; the same GetMessages
            ' arguments are chosen by Tag.
            cwOPTDEF.clsOptions.Instance.EDMDShowCurrentFilesOnly = True
            Dim objMessage() As clsDatabase.Message
            If tvProgress.Tag = 1 Then
                objMessage = Messaging.GetMessages(cwOPTDEF.clsOptions.Instance.EDMDSharedFolder, True, False, 0)
            Else
                objMessage = Messaging.GetMessages(cwOPTDEF.clsOptions.Instance.EDMDSharedFolder, True, True, 1)
            End If

            ShowMailItems(objMessage)
        End If

    End Sub
    ''' <summary>
    ''' Returns True when the file is written and also when the dialog is cancelled, and False only
    ''' when an exception is caught.
    ''' </summary>
    Private Function SaveProgressToDisk() As Boolean


        Dim dlg As New SaveFileDialog
        Dim strFilePath As String = ""
        dlg.Title = langStr(346)
        dlg.Filter = langStr(1102) + " (*.txt)|*.txt"

        dlg.InitialDirectory = cwOPTDEF.clsOptions.Instance.LastCustomFolder

        Try

            ' The suggested file name is the current board's name, so objRevisions must be set, or
            ' the Catch block reports a failure.
            dlg.FileName = objRevisions.BoardName

            If dlg.ShowDialog() <> DialogResult.Cancel Then

                Cursor = Cursors.WaitCursor
                strFilePath = dlg.FileName
                ' The chosen folder is remembered before writing, so it is kept even if the write
                ' then fails.
                cwOPTDEF.clsOptions.Instance.LastCustomFolder = Path.GetDirectoryName(strFilePath)
                Dim filO As FileInfo = New FileInfo(strFilePath)
                Dim sw As StreamWriter
                sw = filO.CreateText
                ' Only top-level nodes are written, one text line each; child nodes of the
                ' progress tree are not saved.
                For i As Integer = 0 To tvProgress.Nodes.Count - 1
                    sw.WriteLine(tvProgress.Nodes(i).Text)
                Next

                sw.Close()
                Cursor = Cursors.Default
                ShowMessage(langStr(1103, strFilePath), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            End If

            Return True

        Catch ex As Exception
            'handle exceptions here
            ShowMessage(langStr(1104, strFilePath), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Return False
        Finally
            ' Restores the cursor on every path, including errors raised after the wait cursor was
            ' set.
            Cursor = Cursors.Default
        End Try

    End Function
#End Region


    ''' <summary>
    ''' Gives the library window's handle when that form exists and is not disposed; otherwise it
    ''' returns Nothing, which for an IntPtr is IntPtr.Zero.
    ''' </summary>
    Public ReadOnly Property LibraryHandle() As IntPtr
        Get
            Try
                If Not (objLibrary Is Nothing) AndAlso Not (objLibrary.IsDisposed) Then
                    Return objLibrary.Handle
                End If
            Catch ex As Exception

            End Try
            Return Nothing

        End Get
    End Property
    ''' <summary>
    ''' Pumps pending keyboard messages (WM_KEYFIRST through WM_KEYLAST, removed with PM_REMOVE) for
    ''' this form, the library window and the CAD window in turn, so keystrokes are not lost while
    ''' the hook holds input. Every stage swallows its own exceptions, so a failure in one does not
    ''' stop the others.
    ''' </summary>
    Private Sub objCADInterface_SWKeypress(ByVal e As swCADFunc.WinHooks.HookEventArgs)


        Dim msg As System.Windows.Forms.Message
        Dim hWndCWMain As Integer
        Dim hWndCWLib As Integer
        Dim hWndSW As Integer

        hWndCWMain = Me.Handle
        ' The IntPtr handles are narrowed into Integer variables, and a zero result later counts
        ' as "no window".
        hWndCWLib = LibraryHandle
        hWndSW = objCADInterface.GetWindowHandle

        'send any keyboard messages to SW
        Try
            While PeekMessage(msg, New System.IntPtr(hWndCWMain), &H100, &H109, 1)
                TranslateMessage(msg)
                DispatchMessage(msg)
            End While
        Catch ex As System.Exception

        End Try


        ' When the export wizard has an editor window, Enter is forwarded to it as a WM_KEYDOWN
        ' (256) message.
        If swCADFunc.ctlExportWizard.editorHwnd <> Nothing Then
            Try

                If e.wParam = Keys.Enter Then
                    SendMessage(swCADFunc.ctlExportWizard.editorHwnd, 256, Keys.Enter, IntPtr.Zero)
                End If
            Catch ex As Exception
            End Try
        End If

        ' An Integer used as a condition is True for any nonzero value, so this stage runs only
        ' when the library window exists.
        If hWndCWLib Then
            Try
                While PeekMessage(msg, New System.IntPtr(hWndCWLib), &H100, &H109, 1)
                    TranslateMessage(msg)
                    DispatchMessage(msg)
                End While
            Catch ex As System.Exception

            End Try
        End If

        ' The Boolean is combined with the Integer handle as a bitwise And, so the test passes
        ' only when the form is not minimized and hWndSW is nonzero.
        If (Not (Me.WindowState = FormWindowState.Minimized)) And hWndSW Then
            Try
                If Not (IsNothing(objRevisions)) Then
                    ' While a build stage is active, CAD key messages are drained; a message whose
                    ' LParam equals &H10001 prompts the user, and a Yes answer sets the stage to
                    ' Modelling.
                    If CInt(objRevisions.BuildStage) > 0 Then

                        While PeekMessage(msg, New System.IntPtr(hWndSW), &H100, &H109, 1)
                            If msg.LParam = New IntPtr(&H10001) Then
                                If MessageBox.Show(langStr(240), Appname, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                    objRevisions.BuildStage = clsECADRevisions.eBuildStage.Modelling
                                End If
                            End If
                        End While

                    End If
                End If
            Catch ex As System.Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' A click in the child form closes any open ribbon popups, like the clicks handled below.
    ''' </summary>
    Private Sub objChildForm_uMouseClick() Handles objChildForm.uMouseClick
        ClearPopUps()
    End Sub

#Region "Clear popups"
    Private Sub RibbonPanel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonPanel1.Click
        ClearPopUps()
    End Sub

    Private Sub RibbonPanel2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonPanel2.Click
        ClearPopUps()
    End Sub
    ''' <summary>
    ''' Any left-button press in this form's client area closes popups first, then the message goes
    ''' on to normal processing.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)

        If m.Msg = WM_LBUTTONDOWN Then
            ClearPopUps()
        End If
        MyBase.WndProc(m)
    End Sub
    Private Sub RibbonMain_ItemClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonMain.ItemClick
        If Not (QuickAccessPopUp Is Nothing) Then
            QuickAccessPopUp.Enabled = False
        End If

    End Sub
#End Region

#Region "Shortcut keys added by customer"

    Private Sub frmCWMain_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            ' Escape closes a visible Find window, asks whether to reset a nonzero build stage to
            ' Modelling, and then clears popups.
            Case Keys.Escape
                If Not (frmFind Is Nothing) Then
                    If frmFind.Visible Then
                        If Not (frmFind Is Nothing) Or Not (frmFind.IsDisposed) Then
                            frmFind.Close()
                        End If
                    End If
                End If

                If Not (objRevisions Is Nothing) AndAlso CInt(objRevisions.BuildStage) <> 0 Then

                    If MessageBox.Show(langStr(240), Appname, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        objRevisions.BuildStage = clsECADRevisions.eBuildStage.Modelling
                    End If

                End If

                ClearPopUps()

            ' These shortcuts replay the ribbon buttons' own click handlers and return at once.
            Case Keys.Control Or Keys.S
                btnSave.RaiseClick()
                Return
            Case Keys.Control Or Keys.P
                btnPrint.RaiseClick()
                Return
            Case Keys.F12
                btnSaveAs.RaiseClick()
                Return
            Case Keys.Control Or Keys.F
                ' The Find window searches whichever of the two trees has focus, but an existing,
                ' undisposed Find window is reused with the tree it was created for.
                If objChildForm.ctlUDTTree2.ContainsFocus Then
                    If (frmFind Is Nothing) OrElse frmFind.IsDisposed Then frmFind = New frmFind("CircuitWorks", objChildForm.ctlUDTTree2.GetECADTreeView())
                Else
                    If (frmFind Is Nothing) OrElse frmFind.IsDisposed Then frmFind = New frmFind("CircuitWorks", objChildForm.ctlUDTTree.GetECADTreeView())
                End If
                frmFind.Show()
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Collapses each expanded ribbon dropdown, disables the quick access popup, and clears the
    ''' status message.
    ''' </summary>
    Private Sub ClearPopUps()
        If Not (QuickAccessPopUp Is Nothing) Then QuickAccessPopUp.Enabled = False
        If btnStart.Expanded = True Then btnStart.Expanded = False
        If QatCustomizeItem1.Expanded = True Then QatCustomizeItem1.Expanded = False
        If btnShowLayers.Expanded = True Then btnShowLayers.Expanded = False

        StatusMessage("", 0)
    End Sub

#Region "Public Libraryfunctions"
    ''' <summary>
    ''' In API mode (isAPI True), no designer controls, handlers, messaging or form setup are
    ''' created, so only the non-UI state below is ready.
    ''' </summary>
    Public Sub New(ByVal ShowViewOnly As Boolean, ByVal isAPI As Boolean)

        UseNewPreview = True
        objCompare = New clsCWCompare
        ' The CAD interface must be assigned before the language lookup further down, which
        ' queries it.
        objCADInterface = swCADFunc.clsSWFunc.Instance()
        objDatabase = clsLibrary.Instance
        objDPIHelper = clsCWDPIHelper.Instance()

        ScaleFactor = 1.0F

        objMRU = New clsMRU

        rm = New System.Resources.ResourceManager("CircuitWorks.ResImages",
            System.Reflection.Assembly.GetExecutingAssembly)

        objMainFormHoleslist = New clsHolesList
        objOverwriteForm = New frmOverwriteBoard("")
        isMainWindowOpen = False
        tempPath = Path.GetTempPath()
        ' The timer file name is built inside the user's temp folder.
        timerFileName = tempPath & "CW_timer.txt"
        cadPathList = New List(Of String)
        nWindows = 0
        HelpID = 50
        Me.isAPI = isAPI
        isPreviewTabClickedFirstTime = True
        isEDMDTabClickedFirstTime = True
        isConnectedIDXWorkflow = False
        changeAccepted = False
        updateTaskAfterBuildModel = False
        m_bIsUsingLogoToDrag = False
        isRevertMCADChangesBtnClicked = False
        isUpdateAssemblyRequired = True
        engReleaseAssemId = ""
        globalPlmID = ""

        If Not isAPI Then
            ' Controls must exist before AddHandlers and SetUpForm run, which is why all three
            ' share the same isAPI guard.
            Call InitializeComponent()
        End If

        cwOPTDEF.clsOptions.Instance.AppType = cwOPTDEF.clsOptions.eAppType.CircuitWorks

        cwOPTDEF.clsOptions.Instance.CurrentLanguage = objCADInterface.CurrentCADLang()
        cwLanguage.clsLanguage.CurrentLanguage = cwOPTDEF.clsOptions.Instance.CurrentLanguage

        If Not isAPI Then
            AddHandlers()
            If cwOPTDEF.clsOptions.Instance.UseEDMD Then
                Messaging.Start(cwOPTDEF.clsOptions.Instance.EDMDSharedFolder)
            End If
            SetUpForm()
        End If

        ' Options saved below version 3 have their features reset once; the version is then raised
        ' to 3 and saved, so later starts skip this step.
        If cwOPTDEF.clsOptions.Instance.Version < 3 Then
            cwOPTDEF.clsOptions.Instance.ResetAllFeatures()
            cwOPTDEF.clsOptions.Instance.Version = 3
            cwOPTDEF.clsOptions.Instance.Save()
        End If
    End Sub


#End Region


#Region "ExportTable"

#End Region


#Region "Public API Calls"
    ''' <summary>
    ''' Chooses an import format by extension, ignoring case: "Board.IDF" maps to ".idf" and is read
    ''' as IDF, and ".idx", ".xml" and ".idz" are all read as CPX.
    ''' </summary>
    Public Function OpenECADFileFromAPI(ByVal PathIn As String) As Boolean
        Dim objImportError() As clsImportError = Nothing
        Dim strPath As String = ""
        Dim strLib As String = ""
        Dim bUpGrade As Boolean = False
        Dim Ext As String
        Dim bRet As Boolean = False
        Dim strMessage As String = ""

        strPath = PathIn

        ' An empty path leaves objRevisions untouched and returns False.
        If strPath <> "" Then


            Ext = Path.GetExtension(strPath).ToLower

            Select Case Ext
                Case ".asc"
                    objRevisions = GetECADObject(strPath, "", clsECADRevisions.eSourceFormat.NexusAscii, bUpGrade, objImportError, strMessage, False)
                Case ".idf"
                    objRevisions = GetECADObject(strPath, "", clsECADRevisions.eSourceFormat.IDF, bUpGrade, objImportError, strMessage, False)
                Case ".cwx"
                    objRevisions = GetECADObject(strPath, "", clsECADRevisions.eSourceFormat.CWX, bUpGrade, objImportError, strMessage, False)
                Case ".idx", ".xml", ".idz"
                    objRevisions = GetECADObject(strPath, "", clsECADRevisions.eSourceFormat.CPX, bUpGrade, objImportError, strMessage, False)
                Case Else
                    ' Any other extension is treated as PADS, and that needs a matching library
                    ' file; if none is found, the function returns False before importing.
                    If Not (FindLibraryFile(strPath, strLib, True)) Then
                        Return False
                    Else
                        objRevisions = GetECADObject(strPath, strLib, clsECADRevisions.eSourceFormat.PADS, bUpGrade, objImportError, strMessage, False)
                    End If
            End Select
            ' Success is reported once an import call has run; the import errors and message it
            ' returns are not checked here.
            bRet = True
        End If

        If bRet Then
            ' The source path is recorded for every format except NexusAscii, and for CPX only
            ' when no path is set yet; for example, a CPX board with a stored path keeps it.
            If (Not (objRevisions.SourceFormat = clsECADRevisions.eSourceFormat.CPX) _
                Or (objRevisions.ECADFilePath = "")) And Not (objRevisions.SourceFormat = clsECADRevisions.eSourceFormat.NexusAscii) Then
                objRevisions.ECADFilePath = strPath
            End If
            MarkLibraryComponents(objRevisions, False, False)
        End If

        OpenECADFileFromAPI = bRet
    End Function

    ''' <summary>
    ''' Expects objRevisions from OpenECADFileFromAPI, and returns False when the CAD interface
    ''' reports a document open or when any exception occurs.
    ''' </summary>
    Public Function BuildFromAPI(ByVal SuppressWarnings As Boolean, ByVal AssemblyPath As String) As Boolean

        Try


            'OLE servers don't seem to support modal forms very well, so the user warning is taken out.


            If objCADInterface.CurrentlyOpenDocument2() > 0 Then
                Return False
            Else

                ' The summary form is created but never shown; only its default settings are read
                ' to configure the build.
                Dim frm As New frmSummary
                If objRevisions.objECAD.Boards(0).nTraces > 0 Then 'turn off decals
                    frm.UseTraceDecals = False
                    frm.StoreDecalInModel = False
                End If
                If frm.NoBoard Then
                    objRevisions.objECAD.Boards(0).Buildstatus = clsBaseComponent.enmBuildStatus.NoChange
                End If
                MarkLibraryComponents(objRevisions, True, True)
                ' Decal flags are cleared before modelling; the check after ModelCADAssyFromAPI
                ' reads them again in case modelling set them.
                objCADInterface.useTracesDecal = False
                objCADInterface.storeDecalsInModel = False

                ModelCADAssyFromAPI()


                If objCADInterface.useTracesDecal And objCADInterface.storeDecalsInModel Then
                    Try
                        Dim tempFolder As String = System.IO.Path.GetTempPath()
                        Dim searchstring As Char = Path.DirectorySeparatorChar
                        Dim i As Integer
                        Dim filepath As String
                        ' Moves each trace bitmap into the temp folder under the same file name;
                        ' for example, "C:\work\top.bmp" becomes the temp path plus "top.bmp". If
                        ' there is no separator, LastIndexOf gives -1 and the whole string is
                        ' kept.
                        i = objCADInterface.topTracesBMP.LastIndexOf(searchstring)
                        filepath = objCADInterface.topTracesBMP.Substring(i + 1)
                        filepath = tempFolder & filepath
                        If System.IO.File.Exists(objCADInterface.topTracesBMP) = True Then
                            ' Attributes are reset to Normal so that the copy overwrite and the
                            ' delete also work on read-only files.
                            File.SetAttributes(objCADInterface.topTracesBMP, FileAttributes.Normal)
                            File.Copy(objCADInterface.topTracesBMP, filepath, True)
                            File.Delete(objCADInterface.topTracesBMP)
                        End If

                        i = objCADInterface.bottomTracesBMP.LastIndexOf(searchstring)
                        filepath = objCADInterface.bottomTracesBMP.Substring(i + 1)
                        filepath = tempFolder & filepath
                        If System.IO.File.Exists(objCADInterface.bottomTracesBMP) = True Then
                            File.SetAttributes(objCADInterface.bottomTracesBMP, FileAttributes.Normal)
                            File.Copy(objCADInterface.bottomTracesBMP, filepath, True)
                            File.Delete(objCADInterface.bottomTracesBMP)
                        End If
                    Catch ex As Exception

                    End Try

                End If

                ' With an assembly path given, the active document is saved there and then closed;
                ' with an empty path, it stays open and unsaved.
                If AssemblyPath <> "" Then
                    objCADInterface.SaveActivePartDoc(AssemblyPath, True, "", False)
                    objCADInterface.CloseActiveDoc(True)
                End If

                Return True
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

#End Region

End Class
