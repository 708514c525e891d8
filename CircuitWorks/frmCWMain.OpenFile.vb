' Loads a board file into an MDI child window and finds already open children by board name, file
' path or folder. OpenECADFile gets a path from its argument or a file dialog and picks a source
' format from the extension. It loads the file through GetECADObject into the shared objRevisions
' field and shows any load errors. It then stamps the path onto a revision, updates the
' recent-files list, creates or reuses a child window, sets decal bitmap paths, displays the data
' and calls ApplyFiltersOnOpenedFile. That last call relies on objRevisions and objChildForm
' having just been set, and the EDMD branch uses the folder lookup to reuse an existing window.
Imports swMath
Imports System.IO
Imports cwHTTP
Imports cwAWSS3
Imports swCamBamMod
Imports swConstants

Imports cwUDTDEF
Imports cwIDF4UDT
Imports cwUDTIDF
Imports cwPADSUDT
Imports cwEDMDUDT
Imports swCADFunc
Imports swCADFunc.modCAD
Imports swCADFunc.modCADShared
Imports cwTrace
Imports cwMessages
Imports cwLanguage
Imports cwLanguage.clsLanguage
Imports cwOptions
Imports cwOPTDEF
Imports cwPropertiesCtl
Imports cwPreviewCtl
Imports cwUDTTreeCtl
Imports DevComponents.DotNetBar
Imports swDocumentMgr
Imports cwLibrary
Imports cwSTEPTranslator
Imports swPDMData
Imports cwPads
Imports cwFilterCtl
Imports cwDPIHelper
Imports cw3DXWebClient
Imports System.Xml

Partial Public Class frmCWMain
    Inherits Office2007RibbonForm

    ''' <summary>
    ''' True for the idx, edmdXML and inputFiles source formats and the EDMD versions the IDX readers give.
    ''' </summary>
    Private Function IsSourceProstep(ByVal srcFormat As clsECADRevisions.eSourceFormat) As Boolean
        ' The range test accepts every enum member whose value lies between EDMD_1_2 and EDMD_3_0,
        ' so it depends on the enum's declared order. Or evaluates every comparison, which has no
        ' side effect here.
        Return (srcFormat = clsECADRevisions.eSourceFormat.idx Or srcFormat = clsECADRevisions.eSourceFormat.edmdXML Or srcFormat = clsECADRevisions.eSourceFormat.inputFiles Or
                (srcFormat >= clsECADRevisions.eSourceFormat.EDMD_1_2 And srcFormat <= clsECADRevisions.eSourceFormat.EDMD_3_0))
    End Function

    ''' <summary>
    ''' Returns lProceed, which is True only when a board was loaded and shown. An empty PathIn
    ''' opens a file dialog. Along the way it replaces the form-level objRevisions and objChildForm,
    ''' and can change nWindows, isConnectedIDXWorkflow, LastFolder and UseEDMD.
    ''' </summary>
    Public Function OpenECADFile(ByVal PathIn As String) As Boolean
        Dim fDialog As New OpenFileDialog
        Dim Msg As frmWait
        Dim aryErrors() As clsImportError = Nothing
        Dim lHadErrors As Boolean = False
        Dim strFileNameIn As String = ""
        Dim strLibPathIn As String = ""
        Dim msgRes As DialogResult
        Dim TmpRes As DialogResult = DialogResult.OK
        Dim lHasErrors As Boolean = False
        Dim extension As String
        Dim lProceed As Boolean = True
        Dim tmpFrm As frmCWChild = Nothing
        Dim isBoardImport As Boolean = False
        Dim isFirstEDMDLoad As Boolean = False
        Dim EDMDFileFromAPI As String = ""

        ' Both calls run before any dialog or loading, so later option checks in this method see
        ' values taken at the start of this open.
        clsSWFunc.Instance().GetSW3DExperienceState()
        clsSWFunc.Instance().GetComponentTableName()

        If PathIn = "" Then
            Dim lFilterFromFile As Boolean = False
            ' lFilterFromFile is checked after the call. The stored source path only sets the
            ' dialog's start folder when that flag is True and the path has a directory part.
            Dim lastECADFile As String = objCADInterface.GetCustomProperty("", "CW_SourceFile", lFilterFromFile)
            If lFilterFromFile AndAlso Not String.IsNullOrEmpty(lastECADFile) AndAlso Not String.IsNullOrEmpty(IO.Path.GetDirectoryName(lastECADFile)) Then
                clsOptions.Instance.LastFolder = IO.Path.GetDirectoryName(lastECADFile)
            End If

            If clsOptions.Instance.LastFolder = "" Then clsOptions.Instance.LastFolder = App_Path() & "Examples\"
            fDialog.Title = langStr(480)
            ' The first filter entry combines every supported extension, so the dialog opens
            ' showing all loadable files.
            fDialog.Filter = "IDF, PADS, ProStep and " & ShortAppname & " files" & " " & "(*.emn;*.brd;*.bdf;*.idb;*.asc;*.idf;*.idx;*.xml;*.idz;*.cwx)|*.emn;*.brd;*.bdf;*.idb;*.asc;*.idf;*.idx;*.xml;*.idz;*.cwx|" & "PADS 2005/2007 File" & " " & "(*.asc)|*.asc|" & "IDF 2/3 File" & " " & "(*.emn)|*.emn|" & "IDF 2/3 File" & " " & "(*.brd)|*.brd|" & "IDF 2/3 File" & " " & "(*.bdf)|*.bdf|" & "IDF 2/3 File" & " " & "(*.idb)|*.idb|" & "ProStep EDMD File" & " " & "(*.idx)|*.idx|" & "ProStep EDMD File" & " " & "(*.xml)|*.xml|" & "ProStep EDMD Archive" & " " & "(*.idz)|*.idz|" & "IDF 4 File" & " " & "(*.idf)|*.idf|" & ShortAppname & " Data File" & " " & "(*.cwx)|*.cwx"
            fDialog.InitialDirectory = clsOptions.Instance.LastFolder
            fDialog.FileName = ""
            TmpRes = fDialog.ShowDialog
            ' Cancel returns before any form state is touched.
            If TmpRes = DialogResult.Cancel Then
                Return False
            End If
            strFileNameIn = fDialog.FileName
        Else
            strFileNameIn = PathIn
        End If
        ' Building a FileInfo for a missing path does not throw. Length is read only in the branch
        ' where File.Exists has passed, because Length throws for a missing file.
        Dim fileIn As FileInfo = My.Computer.FileSystem.GetFileInfo(strFileNameIn)

        ' A missing file stops the load without a message, and the method only reactivates an
        ' existing child window.
        If TmpRes = DialogResult.Cancel Or Not File.Exists(strFileNameIn) Then
            'Issue in Opening the software through circuit studio
            lProceed = False
        Else
            ' An empty file shows a message and returns at once, so no child window is activated.
            If fileIn.Length = 0 Then
                MessageBox.Show(langStr(2214), Appname, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            If strFileNameIn <> "" Then
                Msg = New frmWait()

                ' The extension is lowercased so that ".IDX" and ".idx" pick the same branch. Each
                ' branch shows frmWait and calls DoEvents so the wait form can paint before the
                ' blocking load.
                Select Case Path.GetExtension(strFileNameIn).ToLower()
                    Case ".asc"
                        Msg.Show()
                        Application.DoEvents()
                        objRevisions = GetECADObject(strFileNameIn, "", clsECADRevisions.eSourceFormat.NexusAscii, lHasErrors, aryErrors, EDMDFileFromAPI, False)
                        Msg.Close()
                    Case ".idf"
                        Msg.Show()
                        Application.DoEvents()
                        objRevisions = GetECADObject(strFileNameIn, "", clsECADRevisions.eSourceFormat.IDF, lHasErrors, aryErrors, EDMDFileFromAPI, False)
                        Msg.Close()
                    Case ".cwx"
                        Msg.Show()
                        Application.DoEvents()
                        objRevisions = GetECADObject(strFileNameIn, "", clsECADRevisions.eSourceFormat.Cwx, lHasErrors, aryErrors, EDMDFileFromAPI, False)
                        Msg.Close()
                    ' These extensions load with the inputFiles format. Unlike the other branches,
                    ' they pass lHadErrors so the loader can report earlier errors for this board.
                    Case ".idx", ".xml", ".idz"
                        isBoardImport = True
                        ' isFirstEDMDLoad is set only when the objRevisions field is still Nothing
                        ' before this load. It then keeps the last revision's path from being
                        ' overwritten and allows the EDMD copy at the end.
                        If IsNothing(objRevisions) Then
                            isFirstEDMDLoad = True
                        End If
                        Msg.Show()
                        Application.DoEvents()
                        objRevisions = GetECADObject(strFileNameIn, "", clsECADRevisions.eSourceFormat.inputFiles, lHasErrors, aryErrors, EDMDFileFromAPI, lHadErrors)
                        ' Marks a connected load when both option flags hold and exactly two
                        ' revisions exist, the second with more layers. For example, revision 0
                        ' with 2 layers and revision 1 with 4 gives True. The AndAlso chain checks
                        ' for Nothing and for the count before Revisions(1) is indexed.
                        If clsOptions.Instance.IsSwXDotWorks And clsOptions.Instance.SW3DExperienceState = 1 AndAlso objRevisions IsNot Nothing AndAlso objRevisions.nRevisions = 2 AndAlso objRevisions.Revisions(1).objECAD.nLayers > objRevisions.Revisions(0).objECAD.nLayers Then
                            isConnectedIDXWorkflow = True
                        End If
                        If Not objRevisions Is Nothing Then
                            ' When earlier errors were reported, the child window already showing
                            ' a board from revision 0's folder is reused. The new data then
                            ' replaces that window's content instead of opening another.
                            If lHadErrors Then
                                tmpFrm = GetChildWindowFromFolderName(objRevisions.Revisions(0).ECADFilePath, False)
                            End If

                            ' Message updates for each revision are wrapped so that a failure
                            ' there cannot stop the file from opening.
                            Try
                                'Clear previous errors after successful run.
                                For Each rev In objRevisions.Revisions
                                    cwEDMDUDT.Messaging.UpdateMessage(rev.ECADFilePath, 1, -1)
                                Next
                            Catch ex As Exception
                            End Try

                            clsOptions.Instance.UseEDMD = True
                        Else
                            lProceed = False
                        End If
                        Msg.Close()
                        ' Sync is disabled after every EDMD attempt, whether or not it succeeded.
                        btnSync.Enabled = False
                    ' Any other extension is treated as an IDF3 board, which may need a library.
                    ' If FindLibraryFile finds none, the user can pick one (Yes), go on without
                    ' one after a second question (No, then Yes), or stop (Cancel). Choosing no
                    ' file in the library dialog also stops.
                    Case Else
                        If FindLibraryFile(strFileNameIn, strLibPathIn, True) = False Then
                            msgRes = ShowMessage(langStr(15), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                            If msgRes = DialogResult.Yes Then
                                fDialog.FileName = ""
                                ' The board dialog object is reused here, so its FileName becomes
                                ' the library path. The LastFolder update after loading then saves
                                ' the library's folder.
                                fDialog.Filter = "IDF Library Files" & " " & "(*.emp;*.lib;*.pro;*.ldf;*.idl)|*.emp;*.lib;*.pro;*.ldf;*.idl"
                                fDialog.ShowDialog()
                                strLibPathIn = fDialog.FileName
                                If strLibPathIn = "" Then
                                    lProceed = False
                                Else
                                    Msg.Show()
                                    Application.DoEvents()
                                    objRevisions = GetECADObject(strFileNameIn, strLibPathIn, clsECADRevisions.eSourceFormat.IDF3, lHasErrors, aryErrors, EDMDFileFromAPI, False)
                                    Msg.Close()
                                End If
                            ElseIf msgRes = DialogResult.Cancel Then
                                lProceed = False
                            Else

                                msgRes = ShowMessage(langStr(16, ShortAppname), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                                If msgRes = DialogResult.Yes Then
                                    Msg.Show()
                                    Application.DoEvents()
                                    objRevisions = GetECADObject(strFileNameIn, strLibPathIn, clsECADRevisions.eSourceFormat.IDF3, lHasErrors, aryErrors, EDMDFileFromAPI, False)
                                    Msg.Close()
                                Else
                                    lProceed = False
                                End If

                            End If

                        Else
                            Msg.Show()
                            Application.DoEvents()
                            objRevisions = GetECADObject(strFileNameIn, strLibPathIn, clsECADRevisions.eSourceFormat.IDF3, lHasErrors, aryErrors, EDMDFileFromAPI, False)
                            Msg.Close()
                        End If
                End Select

                ' Errors are shown only for interactive calls. For API calls the load goes ahead
                ' despite them.
                If lHasErrors And Not IsAPICall Then
                    Dim Form As New frmLoadErrors
                    Form.BoardFileName = strFileNameIn
                    Form.LibraryFileName = strLibPathIn
                    Form.SetMessage(aryErrors)
                    Form.ShowDialog()
                    ' A critical error sets the shared objRevisions to Nothing, so the field no
                    ' longer holds the data of any board loaded before. It also clears the
                    ' connected flag.
                    If Form.CriticalError Then
                        objRevisions = Nothing
                        lProceed = False
                        isConnectedIDXWorkflow = False
                    End If
                    Form.Dispose()

                End If
            Else
                lProceed = False
            End If

        End If

        ' The wait cursor is set on both outcomes and is reset to Default further down.
        Cursor.Current = Cursors.WaitCursor
        If lProceed Then
            ' The chosen path is stamped onto a revision unless an inputFiles load already set
            ' ECADFilePath, or the format is NexusAscii. With one revision it goes to revision 0; with
            ' several it goes to the last one.
            If ((objRevisions.SourceFormat <> clsECADRevisions.eSourceFormat.inputFiles) Or objRevisions.ECADFilePath = "") AndAlso objRevisions.SourceFormat <> clsECADRevisions.eSourceFormat.NexusAscii Then
                If 1 = objRevisions.nRevisions Then
                    objRevisions.Revisions(0).ECADFilePath = strFileNameIn
                ElseIf Not isFirstEDMDLoad Then
                    objRevisions.Revisions(objRevisions.nRevisions - 1).ECADFilePath = strFileNameIn
                End If
            End If

            MarkLibraryComponents(objRevisions, False, False)

            ' LastFolder is saved only when a dialog returned a file name. A path passed in
            ' through PathIn leaves the stored folder unchanged.
            If Not String.IsNullOrEmpty(fDialog.FileName) AndAlso Not String.IsNullOrEmpty(IO.Path.GetDirectoryName(fDialog.FileName)) Then
                clsOptions.Instance.LastFolder = IO.Path.GetDirectoryName(fDialog.FileName)
                clsOptions.Instance.Save()
            End If

            objMRU.AddItem(strFileNameIn)
            RefreshMRU()

            ' With no reused window, a new child is created and nWindows counts it. EDMD imports
            ' take the caption from Title, or from BoardName when Title is empty; other files use
            ' the file name.
            If tmpFrm Is Nothing Then
                objChildForm = New frmCWChild
                objChildForm.Set3dxPanelObject(obj3DExperiencePanel)
                objChildForm.IsAPICall = Me.IsAPICall
                nWindows += 1
                objChildForm.UseNewPreview = UseNewPreview
                If isBoardImport Then
                    If String.IsNullOrEmpty(objRevisions.Title) Then
                        objChildForm.FormCaption = objRevisions.BoardName
                    Else
                        objChildForm.FormCaption = objRevisions.Title
                    End If
                Else
                    objChildForm.FormCaption = System.IO.Path.GetFileName(strFileNameIn)
                End If
                objChildForm.MdiParent = Me
                objChildForm.SetobjRevisions(objRevisions)
            Else
                ' A reused window keeps its place in nWindows. Toolbars are refreshed for the new
                ' revisions because no new window activation will trigger it.
                objChildForm = tmpFrm
                objChildForm.SetobjRevisions(objRevisions)
                SetToolbars(objRevisions)
                Me.Refresh()
            End If

            ' Only the first window is maximized. When the second one opens, nWindows becomes 2
            ' and the windows are tiled vertically further down; a third window does not re-tile.
            If nWindows = 1 Then
                objChildForm.WindowState = System.Windows.Forms.FormWindowState.Maximized
            End If

            objChildForm.Visible = True
            Me.Visible = True
            If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal

            ' Decal bitmap paths are set only when board 0 has traces.
            If objRevisions.objECAD.Boards(0).nTraces > 0 Then
                Try
                    Dim lTopBMP As String
                    Dim lBottomBMP As String
                    Dim boardName = objRevisions.objECAD.Boards(0).Name
                    ' The name is trimmed to the part between the last "/" and the last ".". For
                    ' example, "pcb/main.emn" becomes "main", which gives DecalsPath &
                    ' "main_top.bmp". A name with no dot keeps any slashes.
                    Dim ind As Integer = boardName.LastIndexOf(".", StringComparison.InvariantCultureIgnoreCase)
                    If (ind <> -1) Then
                        boardName = boardName.Substring(0, ind)
                        If (boardName.Contains("/")) Then
                            boardName = boardName.Substring(boardName.LastIndexOf("/") + 1)
                        End If
                    End If

                    Dim s = clsLocalOptions.Instance.ComponentPath
                    Dim indc As Integer = s.LastIndexOf("Components", StringComparison.InvariantCultureIgnoreCase)
                    If (indc <> -1) Then
                        s = s.Substring(0, indc)
                    End If

                    ' DecalsPath is joined directly to the file name, so it must already end with
                    ' a separator.
                    lTopBMP = clsLocalOptions.Instance.DecalsPath & boardName & "_top.bmp"
                    lBottomBMP = clsLocalOptions.Instance.DecalsPath & boardName & "_bottom.bmp"

                    objChildForm.ctlPreview.topTracesBMP = lTopBMP
                    objChildForm.ctlPreview.bottomTracesBMP = lBottomBMP

                    objCADInterface.SetDecalImages(lTopBMP, lBottomBMP)

                    ' The folder is created after the paths are assigned. If any step in this
                    ' block throws, both paths are cleared and decal use and storage in the model
                    ' are turned off.
                    If (Not System.IO.Directory.Exists(clsLocalOptions.Instance.DecalsPath)) Then System.IO.Directory.CreateDirectory(clsLocalOptions.Instance.DecalsPath)
                Catch ex As Exception
                    objChildForm.ctlPreview.topTracesBMP = String.Empty
                    objChildForm.ctlPreview.bottomTracesBMP = String.Empty
                    objCADInterface.SetDecalImages(String.Empty, String.Empty)
                    objCADInterface.useTracesDecal = False
                    objCADInterface.storeDecalsInModel = False
                End Try
            End If

            ' Data is shown once before filters run. ApplyFiltersOnOpenedFile shows it again only
            ' if it loads a rule set.
            objChildForm.DisplayData(False)

            ApplyFiltersOnOpenedFile()

            ' Multi-revision loads open the split tree, except in the connected workflow. There
            ' the flag is reset instead, so the next open starts without it.
            If objRevisions.nRevisions > 1 Then
                If Not isConnectedIDXWorkflow Then
                    objChildForm.ShowSplitTree()
                Else
                    isConnectedIDXWorkflow = False
                End If
            End If

            If nWindows = 2 Then
                LayoutMdi(MdiLayout.TileVertical)
            End If
            ShowConnectedStatusMessage()
        Else
            ' On failure, an existing child window is brought forward if there is one.
            If nWindows > 0 Then ActivateChildForm()
        End If

        Msg = Nothing
        Cursor.Current = Cursors.Default

        ' This copy runs whatever lProceed is, as long as objRevisions was empty before the EDMD
        ' load and the loader returned an EDMD file path. The copy overwrites a file of the same
        ' name in EDMDSharedFolder, and any exception is swallowed without changing the return
        ' value.
        If isFirstEDMDLoad And Not String.IsNullOrEmpty(EDMDFileFromAPI) Then
            Try
                Dim lFileName = Path.GetFileName(EDMDFileFromAPI)
                Dim lSharedPath = Path.Combine(clsOptions.Instance.EDMDSharedFolder, lFileName)

                ' Ensure the file exists in the shared location
                File.SetAttributes(EDMDFileFromAPI, FileAttributes.Normal)
                File.Copy(EDMDFileFromAPI, lSharedPath, overwrite:=True)
            Catch ex As Exception
            End Try
        End If
        Return lProceed

    End Function

    ''' <summary>
    ''' Needs objRevisions and objChildForm to be set already. Does nothing unless filtering is
    ''' enabled and a filter file is configured. It tries the current rule format first, then the
    ''' earlier format, and exits silently if neither parses. Rules are applied to board 0 only.
    ''' </summary>
    Public Sub ApplyFiltersOnOpenedFile()
        Dim FilterDataPath As String = ""
        Dim Rules As clsRules = Nothing
        Dim RuleSerializer As New clsRulesSerializer
        Dim blnValidFormat As Boolean = False

        If clsLocalOptions.Instance.ApplyFilters Then
            FilterDataPath = clsLocalOptions.Instance.FiltersFile.Trim()
            If FilterDataPath <> "" Then
                ' The cursor is not reset here. On the early exit it stays a wait cursor until the
                ' caller resets it.
                Cursor.Current = Cursors.WaitCursor
                Rules = RuleSerializer.LoadRules(FilterDataPath, blnValidFormat)
                If Not blnValidFormat Then
                    Rules = RuleSerializer.LoadRulesFromEarlierFile(FilterDataPath, blnValidFormat)
                    If Not blnValidFormat Then Exit Sub
                End If
                objRevisions.objECAD.Boards(0).ApplyRules(Rules)
                objChildForm.SetobjRules(Rules)
                LoadFilterData(objRevisions.objECAD, Rules)
                objChildForm.DisplayData(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the first child whose board name matches, ignoring case, after invalid characters
    ''' are removed from both names. An empty name on either side never matches, and Nothing means
    ''' no match. Every MDI child is cast to frmCWChild.
    ''' </summary>
    Public Function GetChildWindowFromBoardName(ByVal BoardName As String) As frmCWChild
        Dim i As Integer
        If Me.MdiChildren Is Nothing = False Then
            For i = 0 To Me.MdiChildren.Length - 1
                With CType(Me.MdiChildren(i), frmCWChild)
                    If .GetobjRevisions() Is Nothing = False Then
                        If .GetobjRevisions.BoardName <> "" And BoardName <> "" Then
                            If RemoveInvalidChars(.GetobjRevisions.BoardName.ToUpper) = RemoveInvalidChars(BoardName.ToUpper) Then
                                Return CType(Me.MdiChildren(i), frmCWChild)
                            End If
                        End If
                    End If
                End With
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Compares the full path of every revision in each child, ignoring case, and returns the first
    ''' window with a match. An empty FileName returns Nothing at once.
    ''' </summary>
    Public Function GetChildWindowFromFileName(ByVal FileName As String) As frmCWChild
        Dim i As Integer
        If FileName = "" Then Return Nothing
        If Me.MdiChildren Is Nothing = False Then
            For i = 0 To Me.MdiChildren.Length - 1
                With CType(Me.MdiChildren(i), frmCWChild)
                    If .GetobjRevisions() Is Nothing = False Then
                        With .GetobjRevisions()
                            For Each rev As clsRevision In .Revisions
                                If rev.ECADFilePath <> "" Then
                                    If rev.ECADFilePath.ToUpper = FileName.ToUpper Then
                                        Return CType(Me.MdiChildren(i), frmCWChild)
                                    End If
                                End If
                            Next
                        End With
                    End If
                End With
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Matches on the directory of any revision's path, ignoring case. With checkFileName True,
    ''' finding the exact same file returns Nothing, so a window is returned only for a different
    ''' file in that folder.
    ''' </summary>
    Public Function GetChildWindowFromFolderName(ByVal FileName As String, ByVal checkFileName As Boolean) As frmCWChild
        Dim i As Integer
        If FileName = "" Then Return Nothing
        If Me.MdiChildren Is Nothing = False Then
            For i = 0 To Me.MdiChildren.Length - 1
                With CType(Me.MdiChildren(i), frmCWChild)
                    If .GetobjRevisions() Is Nothing = False Then
                        With .GetobjRevisions()
                            For Each rev As clsRevision In .Revisions
                                If rev.ECADFilePath <> "" Then
                                    If Path.GetDirectoryName(rev.ECADFilePath).ToUpper = Path.GetDirectoryName(FileName).ToUpper Then
                                        If checkFileName = True Then
                                            If rev.ECADFilePath.ToUpper = FileName.ToUpper Then Return Nothing
                                        End If
                                        Return CType(Me.MdiChildren(i), frmCWChild)
                                    End If
                                End If
                            Next
                        End With
                    End If
                End With
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>Returns eCAD object based on board name</summary>

    Public Function GetECADObjectFromChildWindow(ByVal BoardName As String) As clsECADRevisions
        ' Works like the board-name window search but compares the names with ToUpper alone,
        ' without removing invalid characters. It returns the revisions object rather than the
        ' window.
        Dim i As Integer
        If Me.MdiChildren Is Nothing = False Then
            For i = 0 To Me.MdiChildren.Length - 1
                With CType(Me.MdiChildren(i), frmCWChild)
                    If .GetobjRevisions() Is Nothing = False Then
                        If .GetobjRevisions.BoardName <> "" And BoardName <> "" Then
                            If .GetobjRevisions.BoardName.ToUpper = BoardName.ToUpper Then
                                Return .GetobjRevisions
                            End If
                        End If
                    End If
                End With
            Next
        End If
        Return Nothing
    End Function

    ''' <summary> Returns eCAD object based on folder name only. Modified for EDMD</summary>

    Public Function GetECADObjectFromChildWindowByFolder(ByVal fileName As String) As clsECADRevisions
        ' Only the first child whose folder matches is considered. Its revisions are returned only
        ' when their source format counts as ProStep; otherwise the result is Nothing even though
        ' a window matched.
        Dim targetChildform = GetChildWindowFromFolderName(fileName, False)

        If targetChildform IsNot Nothing Then
            Dim board = targetChildform.GetobjRevisions()

            If (board IsNot Nothing AndAlso Not IsSourceProstep(board.SourceFormat)) Then
                board = Nothing
            End If

            Return board
        Else
            Return Nothing
        End If
    End Function

End Class
