' Runs a four-page wizard that imports assembly and part files into the component library. Page 1
' lists *.sldasm and *.sldprt files from the folder chosen in CrumbBar2 or the folder dialog, and
' the user queues them in lvToAdd. Pages 2 and 3 choose whether to copy files into the component
' path and which orientation to store. Page 4 lists the queue in lvSummary, and the final Next
' adds or updates each row through clsLibrary. Page, ShowFiles, LastPath and lDefaultOrientation
' are shared by the handlers, and lvSummary must be filled by ShowSummary before AddFilesToLibrary
' reads it.
Imports belbeLor
Imports cwUDTDEF
Imports cwOPTDEF
Imports cwLanguage
Imports System.IO

Public Class frmImportPart
    ''' <summary>
    ''' Singleton library object that AddFilesToLibrary uses for lookup, add and update, and for its
    ''' path and name helpers.
    ''' </summary>
    Dim objDatabase As clsLibrary = clsLibrary.Instance
    ''' <summary>
    ''' Current wizard step. Pages 1 to 4 have panels, and page 5 is reached only when Next on page
    ''' 4 runs the import.
    ''' </summary>
    Dim Page As Byte = 1
    ''' <summary>
    ''' Shown in the title as the page count. Because it is 5, the import step appears as the last
    ''' page.
    ''' </summary>
    Dim TotalPages As Byte = 5
    ''' <summary>
    ''' Starts from the options and is overwritten by the radio handlers. The value 0 leaves Next
    ''' disabled on page 3, and the number is stored as text on each imported component.
    ''' </summary>
    Dim lDefaultOrientation As Byte = clsOptions.Instance.Orientation
    ''' <summary>
    ''' Set to False while ShowPathInCrumbBar passes through intermediate folders, so only the final
    ''' folder gets its files listed.
    ''' </summary>
    Dim ShowFiles As Boolean = True
    ''' <summary>
    ''' Folder of the last crumb selection. Moving to page 2 saves it to settings, and Load restores
    ''' it the next time the form opens.
    ''' </summary>
    Dim LastPath As String
    ''' <summary>
    ''' Kept as a field so SelectedPath survives between Browse clicks and can start at the restored
    ''' folder.
    ''' </summary>
    Dim objFolderBrowse As New FolderBrowserDialog
    ''' <summary>
    ''' Root crumb whose subitems are the drives. Browse reselects it so a path walk always starts
    ''' from the drives.
    ''' </summary>
    Dim myComputer As DevComponents.DotNetBar.CrumbBarItem

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Width = 520
        Me.Height = 400
        ' All panels share the origin, and ShowPage makes exactly one of them visible.
        pnPage1.Top = 0
        pnPage1.Left = 0
        pnPage2.Top = 0
        pnPage2.Left = 0
        pnPage3.Top = 0
        pnPage3.Left = 0
        pnPage4.Top = 0
        pnPage4.Left = 0
        'Translate text on form
        TranslateForm()
    End Sub

    Private Sub frmImportPart_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Resets the step and both lists so a reopened form starts on an empty page 1.
        Page = 1
        lvSWFiles.Items.Clear()
        lvToAdd.Items.Clear()
        ShowPage(Page)
        'Set radiobutton for default orientation
        Select Case lDefaultOrientation
            Case 1 'Front Plane +
                rbFrontZpos.Checked = True
            Case 2 'Top Plane +
                rbTopZpos.Checked = True
            Case 3 'Right Plane +
                rbRightZpos.Checked = True
            Case 4 'Front Plane -
                rbFrontZneg.Checked = True
            Case 5 'Top Plane -
                rbTopZneg.Checked = True
            Case 6 'Right Plane -
                rbRightZneg.Checked = True
        End Select
        'Set crumbbar
        myComputer = Nothing
        ' The root has no Tag, so selecting it yields no folder and lists no files.
        myComputer = New DevComponents.DotNetBar.CrumbBarItem
        myComputer.Text = langStr(1270)
        myComputer.Image = My.Resources.resImages.computer
        CrumbBar2.Items.Add(myComputer)

        Dim theDrives() As System.IO.DriveInfo = System.IO.DriveInfo.GetDrives
        For Each objDrive As System.IO.DriveInfo In theDrives
            Dim CItem As New DevComponents.DotNetBar.CrumbBarItem
            CItem.Tag = objDrive
            ' The drive name loses its backslash, e.g. "C:\" becomes "C:". ShowPathInCrumbBar
            ' removes the same langStr(1271) prefix to match the first part of a path.
            CItem.Text = langStr(1271) & " " & objDrive.Name.Replace("\", "")
            CItem.Image = My.Resources.resImages.hdd
            myComputer.SubItems.Add(CItem)
        Next
        ' The root already has drive subitems, so the Changing handler returns early for it.
        CrumbBar2.SelectedItem = myComputer

        'If the user has used this form before use last path as default
        If My.Settings.MultipleCptsPath <> "" Then
            objFolderBrowse.SelectedPath = My.Settings.MultipleCptsPath
            ShowPathInCrumbBar(My.Settings.MultipleCptsPath)
            ShowFiles = True
            ' Called again after the walk so the file list reflects the final folder, with
            ' ShowFiles set to True.
            CrumbarSelectedItemChanged()
        End If
    End Sub

    Private Sub TranslateForm()
        'Form title
        Me.Text = langStr(1254, Page.ToString, TotalPages.ToString)
        'Page 1 of 4 - Browse to folders to search and populate lvToAdd
        lblBrowse.Text = langStr(1255) & ":"
        lvSWFiles.Columns.Item(0).Text = langStr(1256)
        lvToAdd.Columns.Item(0).Text = langStr(1257)
        chkSubfolders.Text = langStr(1294)
        'Page 2 of 4 - Leave files or copy to Library
        Dim CptPath As String = clsOptions.Instance.ComponentPath
        ' The path is shown lower-cased with that one word upper-cased. Without the word, the path
        ' is shown as stored.
        CptPath = CptPath.ToLower
        If CptPath.Contains("solidworks") Then
            CptPath = CptPath.Replace("solidworks", "SOLIDWORKS")
            lblMoveFiles.Text = langStr(1260, CptPath)
        Else
            lblMoveFiles.Text = langStr(1260, clsOptions.Instance.ComponentPath)
        End If
        rdCopyLibrary.Text = langStr(1261)
        rdLeave.Text = langStr(1262)
        'Page 3 of 4 - Set the component orientation
        lblCaption.Text = langStr(1263, clsOptions.Instance.UCSName)
        lblCaption2.Text = langStr(1264, clsOptions.Instance.UCSName)
        gpOrientation.Text = langStr(792) & " "
        rbFrontZpos.Text = langStr(725)
        rbTopZpos.Text = langStr(726)
        rbRightZpos.Text = langStr(727)
        rbFrontZneg.Text = langStr(728)
        rbTopZneg.Text = langStr(729)
        rbRightZneg.Text = langStr(730)
        'Page 4 of 4 - Show summary of items to add to the Library
        lblSummaryCaption.Text = langStr(1265)
        lblSummary2.Text = langStr(1266)
        lvSummary.Columns.Item(0).Text = langStr(1257)
        lvSummary.Columns.Item(1).Text = langStr(1267)
        lvSummary.Columns.Item(2).Text = langStr(815)

        btnNext.Text = langStr(1258) & " >"
        btnBack.Text = "< " & langStr(1259)
        btnOK.Text = langStr(724)
        btnCancel.Text = langStr(719)

        ToolTip1.SetToolTip(btnBrowse, langStr(1255))
    End Sub
    'STEP ONE - FIRST BROWSE TO COMPONENTS TO ADD
    Private Sub CrumbBar2_SelectedItemChanged(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.CrumbBarSelectionEventArgs) Handles CrumbBar2.SelectedItemChanged
        ' Delegates to a shared routine so Load, ShowPathInCrumbBar's selections and chkSubfolders
        ' all relist the same way.
        CrumbarSelectedItemChanged()
    End Sub
    Private Sub CrumbarSelectedItemChanged()
        'Setting crumbbar selection on main form or changing the directories
        'in the save component dialog changes the selection at this point
        Try
            Dim oDirInfo As DirectoryInfo = Nothing
            ' The file list is cleared on every selection, even when ShowFiles is False, so it
            ' ends up empty for intermediate folders.
            If Not (Me.CrumbBar2.SelectedItem Is Nothing) Then
                Me.lvSWFiles.Items.Clear()
                'Get dir of crumbbar selection
                If TypeOf (Me.CrumbBar2.SelectedItem.Tag) Is DriveInfo Then
                    oDirInfo = DirectCast(Me.CrumbBar2.SelectedItem.Tag, DriveInfo).RootDirectory
                ElseIf TypeOf (Me.CrumbBar2.SelectedItem.Tag) Is DirectoryInfo Then
                    oDirInfo = DirectCast(Me.CrumbBar2.SelectedItem.Tag, DirectoryInfo)
                End If
                If Not oDirInfo Is Nothing And ShowFiles Then
                    'But do not list directories without SWDocTypes in the file list view
                    Dim fiSubDirs As IO.FileInfo()
                    If chkSubfolders.Checked = True Then
                        ' With subfolders on, a single unreadable folder makes GetFiles throw. The
                        ' catch then shows the error and leaves the list holding whatever was
                        ' added before.
                        fiSubDirs = oDirInfo.GetFiles("*.sldasm", SearchOption.AllDirectories)
                    Else
                        fiSubDirs = oDirInfo.GetFiles("*.sldasm", SearchOption.TopDirectoryOnly)
                    End If
                    ' Assemblies are listed first with image 1. The full path in Tag is later used
                    ' for duplicate checks and the import.
                    For Each fiSubDir As FileInfo In fiSubDirs
                        ' Names beginning with "~$" are skipped for both file types.
                        If (fiSubDir.Name.StartsWith("~$") = False) Then
                            Dim lvItem As New ListViewItem
                            lvItem.Text = fiSubDir.Name
                            lvItem.Tag = fiSubDir.FullName
                            lvItem.ImageIndex = 1
                            Me.lvSWFiles.Items.Add(lvItem)
                        End If
                    Next

                    If chkSubfolders.Checked = True Then
                        fiSubDirs = oDirInfo.GetFiles("*.sldprt", SearchOption.AllDirectories)
                    Else
                        fiSubDirs = oDirInfo.GetFiles("*.sldprt", SearchOption.TopDirectoryOnly)
                    End If

                    ' Parts follow the assemblies and use image 0.
                    For Each fiSubDir As FileInfo In fiSubDirs
                        If (fiSubDir.Name.StartsWith("~$") = False) Then
                            Dim lvItem As New ListViewItem
                            lvItem.Text = fiSubDir.Name
                            lvItem.Tag = fiSubDir.FullName
                            lvItem.ImageIndex = 0
                            Me.lvSWFiles.Items.Add(lvItem)
                        End If
                    Next
                End If
                'Save path for use in other forms
                LastPath = oDirInfo.FullName
            End If
        Catch ex As Exception When TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is IOException
            MessageBox.Show(ex.Message)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds a folder item's children only when it is about to be selected, instead of scanning
    ''' the whole drive up front.
    ''' </summary>
    Private Sub CrumbBar2_SelectedItemChanging(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.CrumbBarSelectionEventArgs) Handles CrumbBar2.SelectedItemChanging
        'Export new crumb items for subdirectories
        Try
            Dim ChosenItem As DevComponents.DotNetBar.CrumbBarItem = e.NewSelectedItem
            If ChosenItem Is Nothing Then Exit Sub
            ' Each item is expanded once, so folders created later do not appear under an item
            ' that was already opened.
            If ChosenItem.SubItems.Count > 0 Then Exit Sub

            Dim selectedDirectory As DirectoryInfo = Nothing
            If TypeOf (ChosenItem.Tag) Is DriveInfo Then
                selectedDirectory = DirectCast(ChosenItem.Tag, DriveInfo).RootDirectory
            ElseIf TypeOf (ChosenItem.Tag) Is DirectoryInfo Then
                selectedDirectory = DirectCast(ChosenItem.Tag, DirectoryInfo)
            End If

            ' Lists only the immediate subfolders. If this throws, the empty catch leaves the item
            ' with no children.
            Dim DirList As DirectoryInfo() = selectedDirectory.GetDirectories()

            For Each Dir As DirectoryInfo In DirList
                Dim CItem As New DevComponents.DotNetBar.CrumbBarItem
                CItem.Tag = Dir
                CItem.Text = Dir.Name
                CItem.Image = My.Resources.resImages.folder
                ChosenItem.SubItems.Add(CItem)
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnBrowse_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowse.Click
        Try
            ' Reselecting the root first makes ShowPathInCrumbBar search from the drive list down.
            If objFolderBrowse.ShowDialog = Windows.Forms.DialogResult.OK Then
                CrumbBar2.SelectedItem = myComputer
                ShowPathInCrumbBar(objFolderBrowse.SelectedPath)
            End If
        Catch ex As Exception
        Finally
            ' Restores listing even if the walk stopped partway with ShowFiles left False.
            ShowFiles = True
        End Try

    End Sub

    Private Sub ShowPathInCrumbBar(ByVal PathIn As String)
        'Take the last previously saved path and create the correct items in the crumbbar
        Try
            ' Example: "C:\Parts\Motors\" is trimmed, then split into "C:", "Parts" and "Motors",
            ' and each part is matched one crumb level deeper.
            Dim PathArray() As String = Split(PathIn.TrimEnd(System.IO.Path.DirectorySeparatorChar), System.IO.Path.DirectorySeparatorChar)
            Dim RootCounter As Integer = 0
            For Each PathPart As String In PathArray
                ' Enumerates the children of the item selected when this pass began. Selecting a
                ' match fires the Changing handler, which fills that item's children for the next
                ' pass.
                For Each CrumbBarItem As DevComponents.DotNetBar.CrumbBarItem In CrumbBar2.SelectedItem.SubItems
                    Dim sText As String
                    If RootCounter = 0 Then
                        sText = CrumbBarItem.Text
                        'get rid of language designation first
                        sText = sText.Replace(langStr(1271) & " ", "")
                        sText = sText.ToLower
                    Else
                        sText = CrumbBarItem.Text.ToLower
                    End If
                    ' ShowFiles is True only on the last part, so only selecting the final folder
                    ' lists its files.
                    If RootCounter = PathArray.Length - 1 Then
                        ShowFiles = True
                    Else
                        ShowFiles = False
                    End If
                    ' Matching ignores case. If a part has no match, the selection stays put, and
                    ' the walk ends at the deepest folder that did match.
                    If sText = PathArray(RootCounter).ToLower Then
                        CrumbBar2.SelectedItem = CrumbBarItem
                    End If
                Next
                RootCounter = RootCounter + 1
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnAddSingle_Click(sender As System.Object, e As System.EventArgs) Handles btnAddSingle.Click
        For Each lvItem As ListViewItem In lvSWFiles.SelectedItems
            ' IsDuplicate stops the same file from being queued twice. The copy keeps Text, Tag
            ' and ImageIndex.
            If IsDuplicate(lvItem.Tag.ToString) = False Then
                Dim lvNewItem As New ListViewItem
                lvNewItem.Text = lvItem.Text
                lvNewItem.Tag = lvItem.Tag
                lvNewItem.ImageIndex = lvItem.ImageIndex
                lvToAdd.Items.Add(lvNewItem)
            End If
        Next

        ' Next requires at least one queued file. AddAll and Delete repeat this check after
        ' changing the queue.
        Select Case lvToAdd.Items.Count
            Case Is = 0
                btnDelete.Enabled = False
                btnNext.Enabled = False
            Case Else
                btnDelete.Enabled = True
                btnNext.Enabled = True
        End Select
    End Sub
    Private Sub btnAddAll_Click(sender As System.Object, e As System.EventArgs) Handles btnAddAll.Click
        ' Queues every listed file, selected or not.
        For Each lvItem As ListViewItem In lvSWFiles.Items
            If IsDuplicate(lvItem.Tag.ToString) = False Then
                Dim lvNewItem As New ListViewItem
                lvNewItem.Text = lvItem.Text
                lvNewItem.Tag = lvItem.Tag
                lvNewItem.ImageIndex = lvItem.ImageIndex
                lvToAdd.Items.Add(lvNewItem)
            End If
        Next
        Select Case lvToAdd.Items.Count
            Case Is = 0
                btnDelete.Enabled = False
                btnNext.Enabled = False
            Case Else
                btnDelete.Enabled = True
                btnNext.Enabled = True
        End Select
    End Sub
    Private Sub btnDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnDelete.Click
        For Each lvItem As ListViewItem In lvToAdd.SelectedItems
            lvItem.Remove()
        Next
        ' After the removal, Delete stays enabled only while the queue still has items.
        Select Case lvToAdd.Items.Count
            Case Is = 0
                btnDelete.Enabled = False
                btnNext.Enabled = False
            Case Else
                btnDelete.Enabled = True
                btnNext.Enabled = True
        End Select
    End Sub
    Private Sub lvToAdd_LostFocus(sender As System.Object, e As System.EventArgs) Handles lvToAdd.LostFocus
        ' Leaving the list with nothing selected disables Delete.
        If lvToAdd.SelectedItems.Count = 0 Then btnDelete.Enabled = False
        'Require that the user add at least one component - so disable Next button
        If lvToAdd.Items.Count = 0 Then
            btnNext.Enabled = False
        Else
            btnNext.Enabled = True
        End If
    End Sub
    Private Sub lvToAdd_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lvToAdd.SelectedIndexChanged
        ' Delete follows the selection, since only selected rows can be removed.
        If lvToAdd.SelectedItems.Count > 0 Then btnDelete.Enabled = True Else btnDelete.Enabled = False
    End Sub

    ''' <summary>
    ''' Compares full paths without regard to case, e.g. "C:\A\x.SLDPRT" matches "c:\a\x.sldprt". It
    ''' scans every queued item on each call.
    ''' </summary>
    Private Function IsDuplicate(ByVal PathIn As String) As Boolean
        For Each lvItem As ListViewItem In lvToAdd.Items
            If lvItem.Tag.ToString.ToLower = PathIn.ToLower Then Return True
        Next
        Return False
    End Function
    'PAGE 3 - SET THE COMPONENT ORIENTATION
    Private Sub rbFrontZpos_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbFrontZpos.CheckedChanged
        ' The handlers do not test Checked, and a radio fires when it is unchecked too. The value
        ' kept is the one from whichever handler runs last. Next is enabled only on page 3, so
        ' handlers run from Load leave page 1 alone.
        lDefaultOrientation = 1
        If Page = 3 Then btnNext.Enabled = True
    End Sub
    Private Sub rbTopZpos_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbTopZpos.CheckedChanged
        lDefaultOrientation = 2
        If Page = 3 Then btnNext.Enabled = True
    End Sub
    Private Sub rbRightZpos_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbRightZpos.CheckedChanged
        lDefaultOrientation = 3
        If Page = 3 Then btnNext.Enabled = True
    End Sub
    Private Sub rbFrontZneg_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbFrontZneg.CheckedChanged
        lDefaultOrientation = 4
        If Page = 3 Then btnNext.Enabled = True
    End Sub
    Private Sub rbTopZneg_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbTopZneg.CheckedChanged
        lDefaultOrientation = 5
        If Page = 3 Then btnNext.Enabled = True
    End Sub
    Private Sub rbRightZneg_CheckedChanged_1(sender As System.Object, e As System.EventArgs) Handles rbRightZneg.CheckedChanged
        lDefaultOrientation = 6
        If Page = 3 Then btnNext.Enabled = True
    End Sub
    'PAGE 4 OF 4 - SHOW SUMMARY
    Private Sub ShowSummary()
        'list items to add to the Library in lvSummary
        'Each component has the following properties:
        '- Text = filename
        '- Tag = filepath
        '- ImageIndex = 0 or 1 depending on icon
        lvSummary.Items.Clear()
        ' Resets the caption, since AddFilesToLibrary overwrites it with the result.
        lblSummary2.Text = langStr(1266)
        For Each lvItem As ListViewItem In lvToAdd.Items
            Dim lvSumItem As New ListViewItem
            lvSumItem.Text = lvItem.Text
            ' The copy or leave text comes from rdCopyLibrary, which is read again when the import
            ' runs.
            If rdCopyLibrary.Checked Then
                lvSumItem.SubItems.Add(langStr(1272))
            Else
                lvSumItem.SubItems.Add(langStr(1273))
            End If
            ' Every row shows the same orientation, because one value applies to the whole import.
            Select Case lDefaultOrientation
                Case 1 'Front Plane +
                    lvSumItem.SubItems.Add(langStr(725))
                Case 2 'Top Plane +
                    lvSumItem.SubItems.Add(langStr(726))
                Case 3 'Right Plane +
                    lvSumItem.SubItems.Add(langStr(727))
                Case 4 'Front Plane -
                    lvSumItem.SubItems.Add(langStr(728))
                Case 5 'Top Plane -
                    lvSumItem.SubItems.Add(langStr(729))
                Case 6 'Right Plane -
                    lvSumItem.SubItems.Add(langStr(730))
                ' Any value outside 1 to 6 gets the fallback text.
                Case Else
                    lvSumItem.SubItems.Add(langStr(421))
            End Select
            ' AddFilesToLibrary reads the path from Tag and marks each row's result by replacing
            ' ImageIndex.
            lvSumItem.Tag = lvItem.Tag
            lvSumItem.ImageIndex = lvItem.ImageIndex
            lvSummary.Items.Add(lvSumItem)
        Next
    End Sub

    Private Function AddFilesToLibrary() As Boolean
        Dim sFullPath As String
        Dim sNewPath As String
        Dim sShortName As String = ""
        Dim sType As String
        Dim sSubtype As String = ""
        Dim lComponentID As Integer
        Dim bSuccess As Boolean
        Dim sDelimiter As String
        Dim dResistance As Double
        Dim aNames() As String
        Dim iCount As Integer = 0
        Dim iAdded As Integer = 0
        ' Holds the last frmUpdate answer. Once it is 3 or more, the dialog is not shown again and
        ' that answer applies to the remaining existing components.
        Dim bDoAction As Byte = 0
        ' Maps the option to a delimiter: 0 gives an underscore, 2 a space and 3 none. Any other
        ' value, including 1, gives a hyphen.
        Select Case clsOptions.Instance.NameDelimiter
            Case Is = 0 'Underscore
                sDelimiter = "_"
            Case Is = 3 'None
                sDelimiter = ""
            Case Is = 2 'Space
                sDelimiter = " "
            Case Else
                sDelimiter = "-"
        End Select

        For Each lvItem As ListViewItem In lvSummary.Items
            'First find the short_name of the lvItem if it exists and update the component
            aNames = Split(objDatabase.ShortNameOnly(lvItem.Tag.ToString), sDelimiter)
            ' One element means no delimiter was found, or the delimiter is empty, since Split
            ' then returns the whole string. Short name and subtype are then both the full name.
            If UBound(aNames) = 0 Then
                sShortName = objDatabase.ShortNameOnly(lvItem.Tag.ToString)
                sSubtype = sShortName
            Else
                sShortName = aNames(0)
                sSubtype = ""
                For I As Integer = 1 To UBound(aNames)
                    sSubtype &= aNames(I)
                Next
            End If
            ' Spaces are removed after splitting, so a space delimiter still splits first and then
            ' leaves no spaces behind.
            sShortName = sShortName.Replace(" ", "")
            sSubtype = sSubtype.Replace(" ", "")
            ' The type is the first letter of the short name, e.g. "R10" gives "R", or "N" when
            ' that character is a digit.
            If IsNumeric(Mid(sShortName, 1, 1)) Then sType = "N" Else sType = Mid(sShortName, 1, 1)

            ' No match means a new component is added. A match goes to the update branch, which
            ' fetches the record by lComponentID.
            If Not objDatabase.FindComponent(sShortName, sSubtype, "0", "1", lComponentID, dResistance, "", "", 0) Then
                Dim bAddThisComponent As Boolean = False
                If rdCopyLibrary.Checked Then
                    sFullPath = lvItem.Tag.ToString
                    ' The target is the component path joined directly with the file name.
                    sNewPath = clsOptions.Instance.ComponentPath & objDatabase.NameOnly(sFullPath)
                    Try
                        ' The copy is skipped when source and target are the same path, ignoring
                        ' case. An existing target file is overwritten.
                        If sFullPath.ToLower <> sNewPath.ToLower Then
                            File.Copy(sFullPath, sNewPath, True)
                        End If
                        ' The row is added to the library only after the copy succeeds, or when
                        ' the file already sits in the component path.
                        bAddThisComponent = True
                    Catch ex As Exception
                        bAddThisComponent = False
                    End Try
                Else
                    sNewPath = lvItem.Tag.ToString
                    bAddThisComponent = True
                End If
                If bAddThisComponent Then
                    ' Adds the component with the chosen orientation as text and the derived type.
                    ' The other arguments are fixed values.
                    bSuccess = objDatabase.AddComponentAsText(False, sShortName, sSubtype, objDatabase.PathOnly(sNewPath), _
                                    objDatabase.NameOnly(sNewPath), "", "0", CStr(lDefaultOrientation), sType, 3, 1, 0, 0, 0, 0, 0, "", "")
                    If bSuccess Then
                        iAdded += 1
                        ' Rows get image 3 on success and image 2 otherwise, and only successes
                        ' count in iAdded.
                        lvItem.ImageIndex = 3
                    Else
                        lvItem.ImageIndex = 2
                    End If
                Else
                    lvItem.ImageIndex = 2
                End If
            Else
                ' The stored record is fetched so only its CADPath changes before UpdateComponent
                ' writes it back.
                Dim myComponent As clsComponent = objDatabase.GetComponent(lComponentID, bSuccess, "")
                Dim bCopySuccess As Boolean = False
                If rdCopyLibrary.Checked Then
                    sFullPath = lvItem.Tag.ToString
                    sNewPath = clsOptions.Instance.ComponentPath & objDatabase.NameOnly(sFullPath)
                    ' After collapsing ":\\" to ":\", this compare is case-sensitive, unlike the
                    ' copy check. When the file already sits at the target, the row is marked 2
                    ' and nothing is updated.
                    If Replace(sFullPath, ":\\", ":\") = sNewPath Then
                        lvItem.ImageIndex = 2
                    Else
                        If bDoAction < 3 Then
                            Dim oUPDATEFORM As New frmUpdate(sShortName, sSubtype)
                            oUPDATEFORM.ShowDialog()
                            bDoAction = oUPDATEFORM.retval
                            oUPDATEFORM.Dispose()
                        End If
                        ' Answers 0 and 3 go ahead with the copy and update. Any other answer
                        ' skips the row and marks it 2.
                        If bDoAction = 0 Or bDoAction = 3 Then
                            Try
                                If sFullPath.ToLower <> sNewPath.ToLower Then
                                    File.Copy(sFullPath, sNewPath, True)
                                End If
                                bCopySuccess = True
                            Catch ex As Exception
                                bCopySuccess = False
                            End Try
                            If bCopySuccess Then
                                ' The record is repointed at the copied file only if the copy
                                ' worked.
                                myComponent.CADPath = sNewPath
                                bSuccess = objDatabase.UpdateComponent(lComponentID, myComponent, "", "", False)
                                If bSuccess Then
                                    iAdded += 1
                                    lvItem.ImageIndex = 3
                                Else
                                    lvItem.ImageIndex = 2
                                End If
                            Else
                                lvItem.ImageIndex = 2
                            End If
                        Else
                            lvItem.ImageIndex = 2
                        End If
                    End If
                Else
                    sNewPath = lvItem.Tag.ToString
                    ' In leave mode, the stored path is compared with the source file. If they are
                    ' equal, the row is marked 2 and no update is made.
                    If Replace(myComponent.CADPath, ":\\", ":\") = sNewPath Then
                        lvItem.ImageIndex = 2
                    Else
                        If bDoAction < 3 Then
                            Dim oUPDATEFORM As New frmUpdate(sShortName, sSubtype)
                            oUPDATEFORM.ShowDialog()
                            bDoAction = oUPDATEFORM.retval
                            oUPDATEFORM.Dispose()
                        End If
                        If bDoAction = 0 Or bDoAction = 3 Then
                            ' The record now points at the file where it already is.
                            myComponent.CADPath = sNewPath
                            bSuccess = objDatabase.UpdateComponent(lComponentID, myComponent, "", "", False)
                            If bSuccess Then
                                iAdded += 1
                                lvItem.ImageIndex = 3
                            Else
                                lvItem.ImageIndex = 2
                            End If
                        Else
                            lvItem.ImageIndex = 2
                        End If
                    End If
                End If
            End If

            'Increase the total count
            iCount += 1
        Next
        ' Example: 5 rows with 3 added shows the second message with 3 and 2.
        If iCount = iAdded Then
            lblSummary2.Text = langStr(1268, iAdded.ToString)
        Else
            lblSummary2.Text = langStr(1269, iAdded.ToString, CStr(iCount - iAdded))
        End If

        'Turn off the Next and back button
        btnBack.Enabled = False
        btnNext.Enabled = False
        btnCancel.Visible = False
        btnOK.Visible = True
        ' This is the only return, so the result is always True.
        Return True
    End Function

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        ' Resets the step before closing. Load resets it as well.
        Page = 1
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Page = 1
        Me.Close()
    End Sub

    Private Sub btnNext_Click(sender As System.Object, e As System.EventArgs) Handles btnNext.Click
        Page += 1
        ' Leaving page 1 saves the current crumb folder for the next use of the form.
        If Page = 2 Then
            My.Settings.MultipleCptsPath = LastPath
            My.Settings.Save()
        End If
        ' Page 5 has no panel, so page 4 stays visible and its rows show the result images.
        If Page = 5 Then
            Me.Text = langStr(1254, Page.ToString, TotalPages.ToString)
            AddFilesToLibrary()
        Else
            ShowPage(Page)
        End If
    End Sub

    Private Sub btnBack_Click(sender As System.Object, e As System.EventArgs) Handles btnBack.Click
        ' Back is disabled on page 1 by ShowPage, which keeps Page from dropping below 1.
        Page -= 1
        ShowPage(Page)
    End Sub

    Private Sub ShowPage(ByVal PageNo As Byte)
        Select Case PageNo
            Case Is = 1 'Browse to folders containing components to add
                pnPage1.Visible = True
                pnPage2.Visible = False
                pnPage3.Visible = False
                pnPage4.Visible = False
                ' Next on page 1 depends only on whether any file is queued.
                btnNext.Enabled = lvToAdd.Items.Count > 0
                btnBack.Enabled = False
            Case Is = 2 'Do you want to leave files where they are?
                pnPage1.Visible = False
                pnPage2.Visible = True
                pnPage3.Visible = False
                pnPage4.Visible = False
                btnNext.Enabled = True
                btnBack.Enabled = True
            Case Is = 3 'Set component orientation
                pnPage1.Visible = False
                pnPage2.Visible = False
                pnPage3.Visible = True
                pnPage4.Visible = False
                ' An orientation of 0 means none is chosen, so Next stays off until a radio
                ' handler sets a value.
                If lDefaultOrientation = 0 Then btnNext.Enabled = False Else btnNext.Enabled = True
                btnBack.Enabled = True
            Case Is = 4 'Show summary
                pnPage1.Visible = False
                pnPage2.Visible = False
                pnPage3.Visible = False
                pnPage4.Visible = True
                btnBack.Enabled = True
                ' The summary is rebuilt each time page 4 is shown, so changes on earlier pages
                ' carry through.
                ShowSummary()
        End Select
        ' Uses Page, not PageNo. Every caller passes Page, so the title matches the panel shown.
        Me.Text = langStr(1254, Page.ToString, TotalPages.ToString)
    End Sub

    Private Sub chkSubfolders_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSubfolders.CheckedChanged
        ' Relists the current folder under the new subfolder setting without changing the crumb
        ' selection.
        CrumbarSelectedItemChanged()
    End Sub
End Class
