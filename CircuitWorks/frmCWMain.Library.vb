' Handles the docking bars, the library window, component library status, board/library file
' pairing, filter rule files and CAD file naming for the main form. State is shared through
' objRevisions (board data, build stage and selection), objCADInterface, objLibrary and the
' clsOptions/clsLocalOptions singletons. ShowLibrary opens a frmMain instance, and that instance's
' LibraryInfoChanged event runs MarkLibraryComponents before the child forms and properties are
' refreshed. OpenFilterRulesFile loads rules, lets the user confirm them in frmImportFilters, then
' applies them to board 0. GenerateCADName builds target file paths from component names, cleaned
' by RemoveInvalidChars under the naming options.
Imports belbeLor
Imports cwLibrary
Imports cwUDTDEF
Imports cwOPTDEF
Imports System.IO
Imports cwEDMDUDT.clsConstants
Imports swCADFunc
Imports cwLanguage.clsLanguage


Partial Public Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

#Region "Docking Methods"

    ''' <summary>
    ''' If board 0 is missing there is nothing to compare, so the bar closes and the build stage is
    ''' never read; otherwise the close is refused only while a comparison runs.
    ''' </summary>
    Private Sub barProgress_Closing(sender As Object, e As DevComponents.DotNetBar.BarClosingEventArgs) Handles barProgress.Closing
        If objRevisions.objECAD.Boards(0) Is Nothing Then
            ClearProgress()
            ShowProgressBar(False)
            Exit Sub
        End If
        ' Cancelling the close keeps the bar on screen and skips ClearProgress, so progress shown
        ' during a comparison is not wiped partway through.
        If objRevisions.BuildStage = clsECADRevisions.eBuildStage.BUILDSTAGE_COMPARING Then
            e.Cancel = True
            Exit Sub
        End If
        ClearProgress()
        ShowProgressBar(False)
    End Sub

    ''' <summary>
    ''' Progress is always cleared and hidden first. Types 1 and 2 show the same text; any other
    ''' Type blanks the label but still leaves it visible.
    ''' </summary>
    Private Sub StatusMessage(ByVal MessageText As String, ByVal Type As Byte)
        ClearProgress()
        ShowProgressBar(False)
        Select Case Type
            Case 1  'Warning Text
                lblFeedback.Text = MessageText
                lblFeedback.Visible = True
            Case 2  'Error Text
                lblFeedback.Text = MessageText
                lblFeedback.Visible = True
            Case Else
                lblFeedback.Text = ""
                lblFeedback.Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' The results list is emptied whether showing or hiding. When showing, the feedback window is
    ''' set up first, then the bar, panel and dock container are made visible; hiding reverses that
    ''' order.
    ''' </summary>
    Private Sub ShowCompareWindow(ByVal Show As Boolean)
        lvResults.Items.Clear()
        If Show = True Then
            ShowFeedbackWindow(0, False, False, True)
            barCompare.Visible = True
            panelCompare.Visible = True
            DockContainerCompare.Visible = True
        Else
            DockContainerCompare.Visible = False
            panelCompare.Visible = False
            barCompare.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Any build stage other than the enum's zero value is treated as active work, so the user is
    ''' asked (language string 1091) before the stage is reset to INITIALISED; answering No leaves
    ''' the stage unchanged.
    ''' </summary>
    Private Sub barCompare_Click(sender As System.Object, e As System.EventArgs) Handles barCompare.Click
        If CInt(objRevisions.BuildStage) <> 0 Then
            If ShowMessage(langStr(1091), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                objRevisions.BuildStage = clsECADRevisions.eBuildStage.BUILDSTAGE_INITIALISED
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike barProgress_Closing, this does not check for a missing board; it only blocks closing
    ''' during a comparison.
    ''' </summary>
    Private Sub barCompare_Closing(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.BarClosingEventArgs) Handles barCompare.Closing
        If objRevisions.BuildStage = clsECADRevisions.eBuildStage.BUILDSTAGE_COMPARING Then
            e.Cancel = True
            Exit Sub
        End If

        ClearProgress()
        ShowProgressBar(False)
    End Sub

#End Region

#Region "Main Form - Public Methods"
    ''' <summary>
    ''' Returns True only when the assembly alignment step succeeds and AddAssyAnnotations returns
    ''' 0. AnnotateTop only changes the last flag passed to AddAssyAnnotations, which is True for
    ''' the top side and False for the bottom.
    ''' </summary>
    Public Function AddAnnotations(ByVal PrimaryAnno As String, ByVal SecondaryAnno As String, ByVal Delimiter As Integer, ByVal AnnotateTop As Boolean) As Boolean
        Dim nRetVal As Integer
        Dim bSuccess As Boolean = True
        Dim msg As String = ""
        Dim byAlignment As Byte
        Try
            byAlignment = objCADInterface.GetCurrentAssyAlignment()
            ' An assembly not aligned to TOP, with an alignment value above NA, is exported first;
            ' ExportAssembly sets bSuccess ByRef, and False skips annotation entirely. An
            ' alignment of NA or below goes straight to annotating.
            If byAlignment <> AlignmentType.TOP Then
                If byAlignment > AlignmentType.NA Then
                    objCADInterface.ExportAssembly(bSuccess)
                End If
            End If
            If bSuccess = True Then
                If AnnotateTop = True Then
                    ' PrimaryAnno and SecondaryAnno must hold numbers. A failed conversion or call
                    ' is caught, and False is returned.
                    nRetVal = objCADInterface.AddAssyAnnotations(CInt(PrimaryAnno), CInt(SecondaryAnno), Delimiter, False, True, msg)
                    ' AddAssyAnnotations returns 0 on success, 1 for a wrong alignment and 2 on failure.
                    bSuccess = (nRetVal = 0)
                Else
                    ' Bottom-side call, identical except for the final flag, with the same
                    ' 0-means-success rule.
                    nRetVal = objCADInterface.AddAssyAnnotations(CInt(PrimaryAnno), CInt(SecondaryAnno), Delimiter, False, False, msg)
                    bSuccess = (nRetVal = 0)
                End If
            End If
        Catch ex As Exception
            'annotation did not complete
            bSuccess = False
        End Try
        Return bSuccess
    End Function

    ''' <summary>
    ''' Passes the CAD interface's result straight through, with no exception handling here.
    ''' </summary>
    Public Function DeleteAnnotations() As Boolean
        Return objCADInterface.DeleteAnnotations()
    End Function

    ''' <summary>
    ''' Only raises the CancelledScan flag on the CAD interface; nothing waits or cleans up here.
    ''' </summary>
    Public Sub CancelAnnotations()
        objCADInterface.CancelledScan = True
    End Sub

    ''' <summary>
    ''' Reuses the library window while it is still alive, restoring it to Normal so a minimised
    ''' window reappears, and opens a new modeless frmMain when the field is Nothing or the old
    ''' window has been disposed.
    ''' </summary>
    Public Sub ShowLibrary(ByVal FromToolbar As Boolean)
        If Not IsNothing(objLibrary) Then
            If Not objLibrary.IsDisposed Then
                objLibrary.WindowState = FormWindowState.Normal
                objLibrary.BringToFront()
            Else
                objLibrary = New frmMain
                Call objLibrary.Show()
            End If
        Else
            objLibrary = New frmMain
            Call objLibrary.Show()
        End If
    End Sub

    ''' <summary>
    ''' Despite its name, this runs on LibraryInfoChanged. It does nothing while the main form is
    ''' hidden or no revisions are loaded. Otherwise it rechecks every component
    ''' (OnlyLibraryComponents False), then refreshes the child forms and updates the properties
    ''' panel only if it is already open.
    ''' </summary>
    Private Sub objLibrary_LibraryClosed() Handles objLibrary.LibraryInfoChanged
        If (Me.Visible) Then
            If Not objRevisions Is Nothing Then
                Cursor.Current = Cursors.WaitCursor
                Call MarkLibraryComponents(objRevisions, False, False)
                Call RefreshChildForms(True, True, "CO", False, True)
                Call ShowProperties(False)
                Cursor.Current = Cursors.Default
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks the database about each component on board 0 of every loaded revision, then of the
    ''' latest revision. Outside the two connector modes, a component the library reports but whose
    ''' CADPath file is missing on disk gets its build status reset to NOTHING. Returns False on any
    ''' exception, and any components already changed stay changed.
    ''' </summary>
    Private Function MarkLibraryComponents(ByRef objECADRevisionsIn As clsECADRevisions, ByVal Overwrite2DCpts As Boolean, ByVal OnlyLibraryComponents As Boolean) As Boolean
        Dim i As Integer
        Dim bInLib As Boolean
        Dim sFilename As Boolean = False
        Try

            For i = 0 To objECADRevisionsIn.nRevisions - 1
                ' Revisions without ECAD data are skipped; only board 0 of each revision is
                ' examined.
                If Not IsNothing(objECADRevisionsIn.Revisions(i).objECAD) Then
                    For j = 0 To objECADRevisionsIn.Revisions(i).objECAD.Boards(0).nComponents - 1
                        ' With the filter on, only components already marked as library components
                        ' are rechecked, so a component with any other status keeps it untouched.
                        If OnlyLibraryComponents Then       'Only look at components recognised by library
                            If objECADRevisionsIn.Revisions(i).objECAD.Boards(0).Components(j).Buildstatus <> clsBaseComponent.enmBuildStatus.CW_STATUS_LIBRARYCOMPONENT Then
                                Continue For
                            End If
                        End If
                        bInLib = objDatabase.IsComponentInLibrary(objECADRevisionsIn.Revisions(i).objECAD.Boards(0).Components(j), False, True, Overwrite2DCpts, sFilename, False)
                        ' In either connector mode the file-existence check is skipped, so the
                        ' database answer is not used to reset status here.
                        If Not clsOptions.Instance.IsSwXDotWorks And Not clsOptions.Instance().Is3DEXPConnector Then
                            If bInLib = True Then
                                If My.Computer.FileSystem.FileExists(objECADRevisionsIn.Revisions(i).objECAD.Boards(0).Components(j).CADPath) = False Then
                                    objECADRevisionsIn.Revisions(i).objECAD.Boards(0).Components(j).Buildstatus = clsBaseComponent.enmBuildStatus.CW_STATUS_NOTHING
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            ' The latest revision is held apart from the Revisions array and gets the same
            ' treatment, guarded only by its own Nothing check.
            If Not objECADRevisionsIn.latest Is Nothing Then
                For i = 0 To objECADRevisionsIn.latest.objECAD.Boards(0).nComponents - 1
                    If OnlyLibraryComponents Then       'Only look at components recognised by library
                        If objECADRevisionsIn.latest.objECAD.Boards(0).Components(i).Buildstatus <> clsBaseComponent.enmBuildStatus.CW_STATUS_LIBRARYCOMPONENT Then
                            Continue For
                        End If
                    End If
                    bInLib = objDatabase.IsComponentInLibrary(objECADRevisionsIn.latest.objECAD.Boards(0).Components(i), False, True, Overwrite2DCpts, sFilename, False)
                    If Not clsOptions.Instance.IsSwXDotWorks And Not clsOptions.Instance.Is3DEXPConnector Then
                        If bInLib = True Then
                            If My.Computer.FileSystem.FileExists(objECADRevisionsIn.latest.objECAD.Boards(0).Components(i).CADPath) = False Then
                                objECADRevisionsIn.latest.objECAD.Boards(0).Components(i).Buildstatus = clsBaseComponent.enmBuildStatus.CW_STATUS_NOTHING
                            End If
                        End If
                    End If
                Next
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Pairs a board file with its library file, or the reverse, by extension. For a board
    ''' extension, LibraryFile gets the paired name. With Find True, the file must exist, or the
    ''' .pro variant is tried, or LibraryFile is emptied and False returned; with Find False, True
    ''' is returned without touching the disk. An unrecognised extension returns False with
    ''' LibraryFile empty.
    ''' </summary>
    Private Function FindLibraryFile(ByRef FileNameIn As String, ByRef LibraryFile As String, ByVal Find As Boolean) As Boolean
        LibraryFile = ""
        Dim LenOfName As Integer = Len(FileNameIn)
        ' Takes the last four characters as the extension, so "board.emn" (length 9) gives Mid
        ' from position 6, ".emn".
        Dim FileType As String = Mid(FileNameIn, LenOfName - 3).ToLower
        Select Case FileType
            Case ".emn"
                ' Replace is case-insensitive and replaces every occurrence, so "C:\x\Board.EMN"
                ' becomes "C:\x\Board.emp".
                LibraryFile = Replace(FileNameIn, ".emn", ".emp", , , CompareMethod.Text)
                If Find = True Then
                    If Not My.Computer.FileSystem.FileExists(LibraryFile) Then
                        ' Fallback for when the primary library file is absent: "Board.emn" is
                        ' tried as "Board.pro" before giving up.
                        LibraryFile = Replace(FileNameIn, ".emn", ".pro", , , CompareMethod.Text)
                        If Not My.Computer.FileSystem.FileExists(LibraryFile) Then
                            LibraryFile = ""
                            Return False
                        Else
                            Return True
                        End If
                    Else
                        Return True
                    End If
                Else
                    Return True
                End If
            Case ".brd"    'PADS Textual Board File
                LibraryFile = Replace(FileNameIn, ".brd", ".lib", , , CompareMethod.Text)
                If Find = True Then
                    If Not My.Computer.FileSystem.FileExists(LibraryFile) Then
                        LibraryFile = Replace(FileNameIn, ".brd", ".pro", , , CompareMethod.Text)
                        If Not My.Computer.FileSystem.FileExists(LibraryFile) Then
                            LibraryFile = ""
                            Return False
                        Else
                            Return True
                        End If
                    Else
                        Return True
                    End If
                Else
                    Return True
                End If
            Case ".bdf"    'PADS Binary Board File
                LibraryFile = Replace(FileNameIn, ".bdf", ".ldf", , , CompareMethod.Text)
                If Find = True Then
                    If Not My.Computer.FileSystem.FileExists(LibraryFile) Then
                        LibraryFile = Replace(FileNameIn, ".bdf", ".pro", , , CompareMethod.Text)
                        If Not My.Computer.FileSystem.FileExists(LibraryFile) Then
                            LibraryFile = ""
                            Return False
                        Else
                            Return True
                        End If
                    Else
                        Return True
                    End If
                Else
                    Return True
                End If
            Case ".idb" 'EDDM file
                LibraryFile = Replace(FileNameIn, ".idb", ".idl", , , CompareMethod.Text)
                If Find = True Then
                    If Not My.Computer.FileSystem.FileExists(LibraryFile) Then
                        LibraryFile = Replace(FileNameIn, ".idb", ".pro", , , CompareMethod.Text)
                        If Not My.Computer.FileSystem.FileExists(LibraryFile) Then
                            LibraryFile = ""
                            Return False
                        Else
                            Return True
                        End If
                    Else
                        Return True
                    End If
                Else
                    Return True
                End If
            Case ".emp"
                ' For a library extension the input itself is the library file. With Find True,
                ' FileNameIn is rewritten ByRef to the board name and must exist. If it does not,
                ' LibraryFile is emptied but FileNameIn keeps the rewritten name.
                LibraryFile = FileNameIn
                If Find = True Then
                    FileNameIn = Replace(FileNameIn, ".emp", ".emn", , , CompareMethod.Text)
                    If My.Computer.FileSystem.FileExists(FileNameIn) Then
                        Return True
                    Else
                        LibraryFile = ""
                        Return False
                    End If
                Else
                    Return True
                End If
            Case ".lib" 'PADS Textual Library File
                LibraryFile = FileNameIn
                If Find = True Then
                    FileNameIn = Replace(FileNameIn, ".lib", ".brd", , , CompareMethod.Text)
                    If My.Computer.FileSystem.FileExists(FileNameIn) Then
                        Return True
                    Else
                        LibraryFile = ""
                        Return False
                    End If
                Else
                    Return True
                End If
            Case ".pro" 'PADS XDX File
                ' A .pro input is always paired with .brd, even though .pro is also the fallback
                ' for the other board types.
                LibraryFile = FileNameIn
                If Find = True Then
                    FileNameIn = Replace(FileNameIn, ".pro", ".brd", , , CompareMethod.Text)
                    If My.Computer.FileSystem.FileExists(FileNameIn) Then
                        Return True
                    Else
                        LibraryFile = ""
                        Return False
                    End If
                Else
                    Return True
                End If
            Case ".ldf" 'PADS Binary Library File
                LibraryFile = FileNameIn
                If Find = True Then
                    FileNameIn = Replace(FileNameIn, ".ldf", ".bdf", , , CompareMethod.Text)
                    If My.Computer.FileSystem.FileExists(FileNameIn) Then
                        Return True
                    Else
                        LibraryFile = ""
                        Return False
                    End If
                Else
                    Return True
                End If
            Case ".idl" 'EDDM LibraryFile
                LibraryFile = FileNameIn
                If Find = True Then
                    FileNameIn = Replace(FileNameIn, ".idl", ".idb", , , CompareMethod.Text)
                    If My.Computer.FileSystem.FileExists(FileNameIn) Then
                        Return True
                    Else
                        LibraryFile = ""
                        Return False
                    End If
                Else
                    Return True
                End If
        End Select
        Return False
    End Function

    ''' <summary>
    ''' An empty FullPath opens a file dialog, and the chosen name is written back to FullPath.
    ''' Cancel sets UserCancelled and Success False and returns Nothing. A successful load shows the
    ''' import form, and the rules are applied to board 0 only if the user accepts. The loaded rules
    ''' are returned even when the import is cancelled, so callers must check UserCancelled.
    ''' </summary>
    Public Function OpenFilterRulesFile(ByRef FullPath As String, ByRef Success As Boolean, ByRef UserCancelled As Boolean) As clsRules
        Dim objRules As clsRules = Nothing
        Dim objRulesSerializer As New clsRulesSerializer
        Dim ofOpenFile As New System.Windows.Forms.OpenFileDialog
        Dim FileName As String = ""
        Dim dResult As System.Windows.Forms.DialogResult = Windows.Forms.DialogResult.OK
        If FullPath = "" Then
            'show dialog
            If clsOptions.Instance.LastFolder = "" Then
                ' The default folder is persisted in the options; App_Path already ends in a
                ' separator, so the subfolder name is appended directly.
                clsOptions.Instance.LastFolder = App_Path() & "Examples\"
            End If
            ofOpenFile.Title = langStr(24, ShortAppname)
            ofOpenFile.Filter = ShortAppname & " filter file (*.cwf)|*.cwf"
            ofOpenFile.InitialDirectory = clsOptions.Instance.LastFolder
            dResult = ofOpenFile.ShowDialog
            FileName = ofOpenFile.FileName
            FullPath = FileName
        Else
            FileName = FullPath
        End If

        ' dResult starts as OK, so a path passed in by the caller skips the dialog and goes
        ' straight to loading.
        If dResult = Windows.Forms.DialogResult.Cancel Then
            UserCancelled = True
            Success = False
        Else
            UserCancelled = False
            If Not FileName = "" Then
                'Open file name; return clsrule object
                Cursor.Current = Cursors.WaitCursor
                objRules = objRulesSerializer.LoadRules(FileName, Success)
                Cursor.Current = Cursors.Default
                ' If the current format fails to load, the same file is retried with the
                ' earlier-format loader, which sets Success again.
                If Not Success Then
                    objRules = objRulesSerializer.LoadRulesFromEarlierFile(FileName, Success)
                End If

                If Success = True Then
                    Dim frmImportFilters As New frmImportFilters
                    frmImportFilters.SetRules(objRules)
                    frmImportFilters.ShowDialog()
                    If frmImportFilters.UserCancelled Then
                        UserCancelled = True
                    Else
                        ' Rules are applied to board 0 of the current ECAD data only.
                        objRevisions.objECAD.Boards(0).ApplyRules(objRules)
                    End If
                    frmImportFilters.Dispose()
                End If
            End If
        End If
        Return objRules
    End Function

    ''' <summary>
    ''' True as soon as any non-plated or plated hole has a non-empty user-defined name; empty lists
    ''' give False.
    ''' </summary>
    Public Function IsFileContainsCustomNames() As Boolean

        For Each Hole In objMainFormHoleslist.listNonPlatedHoles
            If Not Hole.userDefinedName Is Nothing Then
                If Not String.IsNullOrEmpty(Hole.userDefinedName) Then
                    Return True
                End If
            End If
        Next

        ' Among plated holes, Nothing and empty names are skipped, and any non-empty name
        ' returns True.
        For Each Hole In objMainFormHoleslist.listPlatedHoles
            If Not Hole.userDefinedName Is Nothing Then
                If String.IsNullOrEmpty(Hole.userDefinedName) Then
                    Continue For
                End If
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Suggests the board name as the file name and the application folder as the starting folder.
    ''' Returns the serializer's result after a language-string message (25 for success, 26 for
    ''' failure). Cancel returns False silently, and an exception shows its full text and returns
    ''' False.
    ''' </summary>
    Public Function SaveFilterRulesFile(ByRef objRules As clsRules) As Boolean
        Dim vbSave As New System.Windows.Forms.SaveFileDialog
        Dim selectedFileName As String = ""
        Dim objRulesSerializer As New clsRulesSerializer

        Try
            If clsOptions.Instance.LastFolder = "" Then
                clsOptions.Instance.LastFolder = App_Path()
            End If
            vbSave.Filter = ShortAppname & " Filter File (*.cwf)|*.cwf"
            vbSave.InitialDirectory = clsOptions.Instance.LastFolder
            selectedFileName = objRevisions.BoardName
            vbSave.FileName = selectedFileName

            If vbSave.ShowDialog = Windows.Forms.DialogResult.OK Then
                selectedFileName = vbSave.FileName
                Dim Success As Boolean
                Cursor.Current = Cursors.WaitCursor
                Success = objRulesSerializer.SaveRules(selectedFileName, objRules)
                Cursor.Current = Cursors.Default
                If Success Then
                    ShowMessage(langStr(25, selectedFileName), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Else
                    ShowMessage(langStr(26, selectedFileName), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                End If
                Return Success
            Else
                Return False
            End If
        Catch ex As Exception
            ShowMessage(ex.ToString, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        End Try
        Return False
    End Function

#End Region

#Region "Main Form - Private Methods"
    ''' <summary>
    ''' True only when a CAD interface exists and reports a non-empty executable path.
    ''' </summary>
    Private Function IsCADInstalled() As Boolean
        If objCADInterface Is Nothing Then
            Return False
        End If
        If objCADInterface.GetCADExePath = "" Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Removes every character found in the combined library and user invalid-character option
    ''' strings. For example, with "/:" configured, "R1/2:A" becomes "R12A". Empty option strings
    ''' leave the input unchanged, and a repeated character just finds nothing left to remove.
    ''' </summary>
    Private Function RemoveInvalidChars(ByVal StringIn As String) As String
        Dim InvalidChars As String
        Dim ThisChar As String
        Dim StringLen As Integer
        Dim i As Integer

        InvalidChars = clsOptions.Instance.LibraryInvalidChars & clsOptions.Instance.UserInvalidChars
        StringLen = Len(InvalidChars)
        For i = 1 To StringLen
            ThisChar = Mid(InvalidChars, i, 1)
            StringIn = Replace(StringIn, ThisChar, "")
        Next
        Return StringIn
    End Function

    Private Function App_Path() As String

        Dim str As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        ' Always ends in a separator, so callers can append folder names directly.
        str = System.IO.Path.GetDirectoryName(str) & System.IO.Path.DirectorySeparatorChar
        Return str

    End Function
    ''' <summary>
    ''' Builds the full CAD file path for a component by its type: blocks go under the board path,
    ''' parts and components under the component path, and any other type under the outline path. If
    ''' an exception occurs, the raw component name is returned instead of a path.
    ''' </summary>
    Private Function GenerateCADName(ByRef ComponentIn As clsBaseComponent, ByVal BoardName As String, Optional ByVal isTitleAvailable As Boolean = False) As String
        Dim Name1 As String = ""
        Dim FullCADName As String = ""

        Try
            Select Case ComponentIn.Type
                Case clsBaseComponent.ComponentType.CWBLOCK 'Block does not contain any partnumbers
                    ' A block whose Name has an existing directory part is treated as a full path
                    ' and used without cleaning. A bare name has an empty directory part,
                    ' Directory.Exists returns False for it, and it goes to BoardPath with invalid
                    ' characters removed. isTitleAvailable swaps in BoardName for the component
                    ' name.
                    If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(ComponentIn.Name)) Then
                        If isTitleAvailable = False Then
                            FullCADName = ComponentIn.Name & clsOptions.Instance.CADPartExt
                        ElseIf isTitleAvailable = True Then
                            FullCADName = BoardName & clsOptions.Instance.CADPartExt
                        End If

                    Else
                        If isTitleAvailable = False Then
                            FullCADName = clsLocalOptions.Instance.BoardPath & RemoveInvalidChars(ComponentIn.Name) & clsOptions.Instance.CADPartExt
                        ElseIf isTitleAvailable = True Then
                            FullCADName = clsLocalOptions.Instance.BoardPath & RemoveInvalidChars(BoardName) & clsOptions.Instance.CADPartExt
                        End If
                    End If
                Case clsBaseComponent.ComponentType.CWPART, clsBaseComponent.ComponentType.CWCOMPONENT
                    ' PrimaryName 0 takes the component name; any other value takes the supplier
                    ' part number.
                    Select Case clsOptions.Instance.PrimaryName
                        Case 0  'Generic or Functional Name
                            Name1 = RemoveInvalidChars(ComponentIn.Name)
                        Case Else  'Supplier part number
                            Name1 = RemoveInvalidChars(ComponentIn.PartNumber)
                    End Select

                    ' A NameDelimiter outside 0 to 2 adds no separator, so the secondary part is
                    ' joined directly.
                    If clsOptions.Instance.SecondaryName > 0 Then
                        Select Case clsOptions.Instance.NameDelimiter
                            Case 0 'underscore
                                Name1 = Name1 & "_"
                            Case 1  'dash
                                Name1 = Name1 & "-"
                            Case 2  'space
                                Name1 = Name1 & " "
                        End Select
                        Select Case clsOptions.Instance.SecondaryName
                            Case 1  'Sequential Number
                                Dim i As Integer
                                ' Appends the first number from 1 to 1000 whose file does not yet
                                ' exist. For example, with Name1 "RES_", where RES_1 exists and
                                ' RES_2 does not, the result is "RES_2". If all 1000 exist, no
                                ' number is appended.
                                For i = 1 To 1000
                                    If My.Computer.FileSystem.FileExists(clsLocalOptions.Instance.ComponentPath & Name1 & i & clsLocalOptions.Instance.CADPartExt) = False Then
                                        Name1 = Name1 & i
                                        Exit For
                                    End If
                                Next i
                            Case 2  'Generic Name
                                Name1 = Name1 & RemoveInvalidChars(ComponentIn.Name)
                            Case 3  'Supplier part number
                                Name1 = Name1 & RemoveInvalidChars(ComponentIn.PartNumber)
                        End Select
                        FullCADName = clsLocalOptions.Instance.ComponentPath & Name1 & clsOptions.Instance.CADPartExt
                    Else
                        FullCADName = clsLocalOptions.Instance.ComponentPath & Name1 & clsOptions.Instance.CADPartExt
                    End If

                Case Else
                    ' Outline-type items are named board, underscore, item. For example, BoardName
                    ' "Main/B" and Name "EDGE", with "/" invalid, give OutlinePath & "MainB_EDGE"
                    ' & the part extension.
                    FullCADName = clsLocalOptions.Instance.OutlinePath & RemoveInvalidChars(BoardName) & "_" & RemoveInvalidChars(ComponentIn.Name) & clsOptions.Instance.CADPartExt
            End Select
            Return FullCADName
        Catch ex As Exception
            Return ComponentIn.Name
        End Try
    End Function
    ''' <summary>
    ''' Always syncs the two view buttons; the child preview changes only when UpdatePreview is
    ''' True.
    ''' </summary>
    Private Sub ShowBottomView(ByVal UpdatePreview As Boolean)
        btnTopView.Checked = False
        btnBottomView.Checked = True
        If UpdatePreview = True Then
            objChildForm.ShowBottomView()
        End If
    End Sub

    Private Sub ShowTopView(ByVal UpdatePreview As Boolean)
        btnTopView.Checked = True
        btnBottomView.Checked = False
        If UpdatePreview = True Then
            objChildForm.ShowTopView()
        End If
    End Sub

    ''' <summary>
    ''' With ShowForm False, this only refreshes a panel that is already visible. Opening the panel
    ''' hides the filters bar, and with nothing selected it stops there. MultiAssy is True for
    ''' several selected items, or for one item with cptID 0 whose node type is neither RV nor ID; a
    ''' single item with a non-zero cptID stays False.
    ''' </summary>
    Private Sub ShowProperties(ByVal ShowForm As Boolean)

        If ShowForm = False And barProperties.Visible = False Then
            Exit Sub
        End If

        If barFilters.Visible = True And ShowForm = True Then
            barFilters.Visible = False
        End If

        If objRevisions.nSelectedItems = 0 Then Exit Sub

        Dim MultiAssy As Boolean

        If objRevisions.nSelectedItems > 1 Then
            'Array element 0 is always the highest in the tree
            MultiAssy = True
        ElseIf objRevisions.selectedItems(0).cptID = 0 Then
            If objRevisions.selectedItems(0).nodeType = "RV" Or objRevisions.selectedItems(0).nodeType = "ID" Then 'Revision has been selected, ie parent board
                MultiAssy = False
            Else
                MultiAssy = True
            End If
        End If

        ' The library-specific controls are hidden each time the panel is first opened, before it
        ' becomes visible.
        If barProperties.Visible = False And ShowForm = True Then
            ctlComponent.HideCWLibrarySpecificControls()
            barProperties.Visible = True
            PropertiesDockContainer.Visible = True
            DockContainerItemProperties.Visible = True
        End If

        If MultiAssy Then
            HelpID = 457
            If SplitContainerProperties.SplitterDistance < 2 Then
                SplitContainerProperties.Panel2.Hide()
            End If
            ' The group control gets the top third of the panel; for example, a height of 601
            ' gives 200.33, which CInt rounds to 200.
            SplitContainerProperties.SplitterDistance = CInt(SplitContainerProperties.Height / 3)
            ctlGroup.Visible = True
            ctlGroup.LoadObjECAD(objRevisions, True, True)
            SplitContainerProperties.Panel2.Show()
            Exit Sub
        End If

        ' For a single item the splitter is collapsed to 0, the group control is hidden, and the
        ' properties of the last selected item are shown.
        If SplitContainerProperties.SplitterDistance > 2 Then
            SplitContainerProperties.Panel2.Hide()
        End If
        SplitContainerProperties.SplitterDistance = 0
        ctlGroup.Visible = False
        ShowItemProperties(objRevisions.selectedItems(objRevisions.nSelectedItems - 1))
        SplitContainerProperties.Panel2.Show()
    End Sub

    ''' <summary>
    ''' Even when an explicit item is passed, nothing is saved unless at least one item is selected;
    ''' Nothing means the last selected item.
    ''' </summary>
    Private Sub SaveProperties(ByRef objSelectedItem As clsSelectedItem)
        If objRevisions.nSelectedItems = 0 Then Exit Sub
        If IsNothing(objSelectedItem) Then
            SaveItemProperties(objRevisions.selectedItems(objRevisions.nSelectedItems - 1))
        Else
            SaveItemProperties(objSelectedItem)
        End If

    End Sub

    ''' <summary>
    ''' Delegates directly to the shared clsSWFunc instance.
    ''' </summary>
    Public Sub ShowPropertiesInSW()
        clsSWFunc.Instance.ShowProperties()
    End Sub

#End Region

End Class
