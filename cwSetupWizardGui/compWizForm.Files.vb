' Runs the wizard form's language setup, file picking and tab navigation. Loading fills the
' property grid, sets the tab, translates captions and sizes the sidebar. Folder browsing and the
' crumb bar feed the source list of part and zip files. The add buttons move entries into the add
' list, with case-insensitive duplicate checks keyed on path plus entry name for zip contents.
' Next and Previous move through a fixed tab order, which skips index 3, and bold the matching
' sidebar heading using the fonts captured in boldFont and unboldFont. HasCWX is a standalone
' byte-pattern scan of a file.
Imports DevComponents.DotNetBar
Imports EDMD = cwEDMDUDT.clsEdmdUDT
Imports cwStatusBar
Imports cwLanguage.clsLanguage
Imports cwCustomControls
Imports cwOPTDEF
Imports cwUI.clsUISetting
Imports System.IO

Partial Public Class compWizForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Paint handler that redraws the sender's text one character at a time on a white background
    ''' in black, using late-bound Text and Font from the sender.
    ''' </summary>
    Private Sub paintLabelWithSpacing(sender As Object, e As System.Windows.Forms.PaintEventArgs)

        Dim str As String = sender.Text
        Dim g As Graphics = e.Graphics
        Dim f As Font = CType(sender.Font, Font)
        Dim b As Brush = New SolidBrush(Color.Black)

        Dim fontsize As SizeF = g.MeasureString("A", f)
        Dim xPos As Single = 0.0F

        g.Clear(Color.White)

        For i As Integer = 0 To str.Length - 1

            Dim c As Char = str(i)
            g.DrawString(c, f, b, xPos, 0.0F)
            Dim sizeString As SizeF = g.MeasureString(c, f)
            ' Each character gets a fixed horizontal step equal to the font's em size, whatever
            ' its glyph width; with an 8.25 font, characters start at x = 0, 8.25, 16.5 and so on.
            xPos += f.Size

        Next
        ' The brush is created on every paint, so it is disposed here at the end of each call.
        b.Dispose()


    End Sub

    ''' <summary>
    ''' Loads every caption string for the current language into the form's string fields, then
    ''' copies them onto the tabs, sidebar items, labels, options and buttons. Some strings, such as
    ''' sFinish, sNoMappings and sNoOptionsSet, are only kept in fields for later comparison or
    ''' messages.
    ''' </summary>
    Public Sub TranslateForm()

        ' The language has to be set from the CAD session before any langStr lookup, so every
        ' string below comes from the same language.
        cwLanguage.clsLanguage.CurrentLanguage = swCADFunc.clsSWFunc.Instance.CurrentCADLang

        sHelp = langStr(805)
        sBack = langStr(1259)
        sNext = langStr(1258)
        sCancel = langStr(719)
        sFinish = langStr(1763)
        sDetails = langStr(1005)

        sNoMappings = langStr(1825)
        sNoOptionsSet = langStr(1826)

        sHeading0 = langStr(1792)

        'Select Components
        sHeading1 = langStr(1793)

        'Define orientation
        sHeading2 = langStr(1794)

        'Define Component Properties
        sHeading3 = langStr(1795)

        'Define File Options 
        sHeading4 = langStr(1796)

        'Summary 
        sHeading5 = langStr(1797)

        'Welcome 
        sWelcome = langStr(1798)
        sWelcomeDesc1 = langStr(1799)
        sWelcomeDesc2 = langStr(1800)
        sWelcomeDesc3 = langStr(1801)
        sWelcomeDesc4 = langStr(1802)
        sWelcomeDesc5 = langStr(1803)


        'Select Components
        sHeader = langStr(1804)
        sBrowseToFile = langStr(1255) & ":"
        sSWFiles = langStr(1256)
        sFilesToAdd = langStr(1257)
        sSubFolders = langStr(1294)


        'Define orientation
        sCaption = langStr(1263, cwOPTDEF.clsOptions.Instance.UCSName)
        sCaption2 = langStr(1805) & ":"
        sOrientation = langStr(792)
        sColumn1 = langStr(414)
        sColumn2 = langStr(815)

        sFrontZpos = langStr(725)
        sTopZPos = langStr(726)
        sRightZpos = langStr(727)
        sFrontZneg = langStr(728)
        sTopZneg = langStr(729)
        sRightZneg = langStr(730)

        'Define Component Properties
        sImportCaption = langStr(1806)
        sFileParse = langStr(1807)
        sPropsFromFilename = langStr(1808)
        sExample = langStr(1809)
        sFilenameResult = langStr(1810)
        sUseMappings = langStr(1811)
        'File Options 
        sCopyFiles = langStr(1812)
        sMoveFiles = langStr(1260)
        sRdCopyFiles = langStr(1261)
        sRdLeave = langStr(1262)
        sNoPackageNames = langStr(1813)
        sPkgNameOptions = langStr(1814)
        sRdPrompt = langStr(1815)
        sIgnore = langStr(1816)

        'Summary
        sProgress1 = langStr(1817)
        sProgress2 = langStr(1818)
        sCopyingFiles1 = langStr(1819)
        sCopyingFiles2 = langStr(1820)
        sProgressFinished = langStr(1821)

        sAddFiles = langStr(2304)

        sDuplicates = langStr(1822)
        sAdded = langStr(1823)
        sFailed = langStr(1824)

        ' Sidebar headings sit at the odd item indices 1 to 11, each paired with one tab; the Next
        ' and Previous handlers rely on this odd-index layout when they bold and unbold items.
        lvSubHeadings.Items.Item(1).Text = sHeading0
        tabWelcome.Text = sHeading0
        lvSubHeadings.Items.Item(3).Text = sHeading1
        tabSelectComponents.Text = sHeading1
        lvSubHeadings.Items.Item(5).Text = sHeading2
        tabOrientation.Text = sHeading2
        lvSubHeadings.Items.Item(7).Text = sHeading3
        tabDefine2.Text = sHeading3
        lvSubHeadings.Items.Item(9).Text = sHeading4
        tabFileoptions.Text = sHeading4
        lvSubHeadings.Items.Item(11).Text = sHeading5
        tabSummary.Text = sHeading5

        lblWelcome.Text = sWelcome
        lblDescription1.Text = sWelcomeDesc1
        lblDescription2.Text = sWelcomeDesc2
        lblDescription3.Text = sWelcomeDesc3
        lblDescription4.Text = sWelcomeDesc4
        lblDescription5.Text = sWelcomeDesc5
        lblHeading1.Text = sHeading1
        lblHeading2.Text = sHeading2
        lblHeading3.Text = sHeading3
        lblHeading4.Text = sHeading4
        lblHeading5.Text = sHeading5

        lblBrowse.Text = sBrowseToFile

        lvSWFiles.Columns.Item(0).Text = sSWFiles
        ' The first column is widened to the measured width of its translated header in the form
        ' font, so longer translations are not cut off.
        Dim textsize As Size = TextRenderer.MeasureText(sSWFiles, Me.Font)

        lvSWFiles.Columns.Item(0).Width = textsize.Width

        lvToAdd.Columns.Item(0).Text = sFilesToAdd


        chkSubfolders.Text = sSubFolders
        lblCaption.Text = sCaption
        lblCaption2.Text = sCaption2
        gpOrientation.Text = sOrientation

        rbFrontZpos.Text = sFrontZpos
        rbTopZpos.Text = sTopZPos
        rbRightZpos.Text = sRightZpos
        rbFrontZneg.Text = sFrontZneg
        rbTopZneg.Text = sTopZneg
        rbRightZneg.Text = sRightZneg

        lblImportCaption.Text = sImportCaption
        chkFileParse.Text = sFileParse
        lblPropsFromFilename.Text = sPropsFromFilename
        lblExample.Text = sExample
        lblFilenameResult.Text = sFilenameResult
        chkUseMappings.Text = sUseMappings
        gbCopyFiles.Text = sCopyFiles
        rdCopyLibrary.Text = sRdCopyFiles
        rdLeave.Text = sRdLeave
        lblPkgNameOptions.Text = sPkgNameOptions
        rdoPrompt.Text = sRdPrompt
        rdoIgnore.Text = sIgnore

        'Summary
        lblCopyingFiles.Text = sCopyingFiles1
        lblDuplicates.Text = sDuplicates
        lblAdded.Text = sAdded
        lblFailed.Text = sFailed

        btnClickToStart.Text = sAddFiles
        btnNext.Text = sNext
        btnCancel.Text = sCancel
        btnHelp.Text = sHelp
        btnPrevious.Text = sBack
        btnDetails.Text = sDetails

    End Sub


    ''' <summary>
    ''' Shared, so it needs no form instance. It returns True only when the byte pattern, extended
    ''' by the UCS name, appears in the file as one contiguous run.
    ''' </summary>
    Public Shared Function HasCWX(ByVal fileName As String) As Boolean
        Dim b As Byte
        Dim CWXStrings() As Byte = {&H6D, &H6F, &H43, &H6F, &H6F, &H72, &H64, _
                        &H53, &H79, &H73, &H5F, &H63, &H0, &H80, &HFF, &HFE, &HFF, &H3}

        Dim i As Integer, seq As Integer = 0, currentPosition As Integer
        Dim UCSName As String = clsOptions.Instance.UCSName

        ' A missing file gives False without opening anything.
        If Not IO.File.Exists(fileName) Then Return False

        ' The UCS name is appended as two bytes per character: the character's low byte, then
        ' its high byte, which is a zero wildcard for characters up to U+00FF. For example, a
        ' two-character name grows the pattern from 18 to 22 bytes.
        If UCSName <> "" Then
            currentPosition = CWXStrings.Length
            Array.Resize(CWXStrings, currentPosition + (UCSName.Length * 2))
            For Each c As Char In UCSName.ToCharArray()
                CWXStrings(currentPosition) = CByte(AscW(c) And &HFF)
                currentPosition = currentPosition + 1
                CWXStrings(currentPosition) = CByte(AscW(c) >> 8)
                currentPosition = currentPosition + 1
            Next
        End If

        Using fs As System.IO.FileStream = IO.File.OpenRead(fileName)

            i = fs.ReadByte()
            ' This streams the file one byte at a time. seq counts how many pattern bytes have
            ' matched in a row; a mismatch resets it, and the current byte is tested again as
            ' a possible pattern start. The loop stops at end of
            ' file or once the whole pattern has matched.
            While (i <> -1) And (seq < CWXStrings.Length)
                b = Convert.ToByte(i)
                ' A zero pattern byte anywhere in the table, not only in the appended name,
                ' matches any file byte.
                If (b = CWXStrings(seq)) Or (CWXStrings(seq) = 0) Then
                    seq = seq + 1
                Else
                    seq = 0
                    If b = CWXStrings(0) Then seq = 1
                End If
                i = fs.ReadByte()
            End While

        End Using

        ' After the loop, seq equals the pattern length only if the full match completed before
        ' end of file.
        Return (seq = CWXStrings.Length)
    End Function

    ''' <summary>
    '''  Add property names to grid view, CWProp column is not editable
    ''' </summary>
    Private Sub SetCWPropsBox()


        Dim sDelimitedColumns As String
        Dim sPackageName As String = "", sPartNumber As String = "", sHeight As String = ""

        ' Property names come from the wizard settings when they exist, and otherwise from the
        ' global options.
        If Not (mCompWizardSettings Is Nothing) Then
            sPackageName = mCompWizardSettings.PackageNameProp
            sPartNumber = mCompWizardSettings.PartNumberProp
            sHeight = mCompWizardSettings.HeightProp
        Else
            sPackageName = clsOptions.Instance.PropPackageName
            sPartNumber = clsOptions.Instance.PropPartNumber
            sHeight = clsOptions.Instance.PropCompHeight
        End If

        ' Builds three rows of two columns; with options Pkg, PN and Ht the string is "Package
        ' Name,Pkg|Part Number,PN|Height,Ht", with commas between columns and pipes between rows.
        sDelimitedColumns = "Package Name," & sPackageName & "|" &
                               "Part Number," & sPartNumber & "|" &
                               "Height," & sHeight

        CtlCustomProperties1.ClearColumns()
        ' The columns must be defined before the rows are filled, and the first column is locked
        ' so that only the custom property names can be edited.
        CtlCustomProperties1.PopulateTableColumnsByDelimitedString("CircuitWorks Property:0,Custom Property Name", ",")
        CtlCustomProperties1.SetColumnEditable(0, False)
        CtlCustomProperties1.PopulateTableByDelimitedString(sDelimitedColumns, ",", "|")
        CtlCustomProperties1.SizeColumns("0.5,0.5", ",") 'setting for width of the properties

    End Sub

    ''' <summary>
    ''' Activated fires each time the form gains focus, so mHasActivated limits this auto-start to
    ''' the first activation that has wizard settings.
    ''' </summary>
    Private Sub compWizForm_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated

        If Not mCompWizardSettings Is Nothing And Not mHasActivated Then

            mHasActivated = True

            If mCompWizardSettings.AutoStart Then

                tabDefineComponents2.SelectedTab = tabSummary
                SetupTab()

                ' In auto-start the Next handler never runs from tab 0, so the bold and plain
                ' fonts are captured here, taken from items 1 and 3.
                boldFont = Me.lvSubHeadings.Items(1).Font
                unboldFont = Me.lvSubHeadings.Items(3).Font

                Me.lvSubHeadings.Items(1).Font = unboldFont
                Me.lvSubHeadings.Items(11).Font = boldFont

                ' Lets the form finish painting the summary tab before the add operation starts.
                Application.DoEvents()

                btnClickToStart_Click(sender, e)
            End If


        End If
    End Sub

    ''' <summary>
    ''' Without wizard settings both lists start empty. The property grid and the tab are set up
    ''' before the captions are translated and the sidebar is sized.
    ''' </summary>
    Private Sub wizForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        If mCompWizardSettings Is Nothing Then
            lvSWFiles.Items.Clear()
            lvToAdd.Items.Clear()
        End If
        SetCWPropsBox()
        SetupTab()
        TranslateForm()
        ResizeSidebar()


    End Sub

    ''' <summary>
    ''' Returns Cancel to the caller of ShowDialog.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the folder dialog at the crumb bar's current folder. On OK, it rebuilds the crumb path
    ''' and reloads the source list. Exceptions are swallowed.
    ''' </summary>
    Private Sub btnBrowse_Click(sender As Object, e As System.EventArgs) Handles btnBrowse.Click

        Try

            objFolderBrowse.SelectedPath = cbFolder.SelectedFolder

            If objFolderBrowse.ShowDialog() = DialogResult.OK Then
                cbFolder.BuildCrumbPath(objFolderBrowse.SelectedPath)
                UpdateFileList()
            End If

        Catch ex As Exception
        Finally
            ' ShowFiles is set whether or not the dialog was confirmed or threw, so later list
            ' refreshes will list files.
            ShowFiles = True
        End Try


    End Sub

    Private Sub ShowPathInCrumbBar(ByVal PathIn As String)

    End Sub


    ''' <summary>
    ''' Rebuilds the source list from the crumb bar's folder. Parts are listed first, then zip
    ''' files, and subfolders are included when the box is checked.
    ''' </summary>
    Private Sub UpdateFileList()

        Try

            Dim dirinfo As DirectoryInfo = Nothing

            lvSWFiles.Items.Clear()

            If Directory.Exists(cbFolder.SelectedFolder) Then

                dirinfo = New System.IO.DirectoryInfo(cbFolder.SelectedFolder)

                ' When ShowFiles is False the list stays empty, but LastPath is still updated
                ' below.
                If Not dirinfo Is Nothing And ShowFiles Then
                    Dim files() As System.IO.FileInfo

                    If chkSubfolders.Checked Then
                        files = dirinfo.GetFiles("*.sldprt", SearchOption.AllDirectories)
                    Else
                        files = dirinfo.GetFiles("*.sldprt", SearchOption.TopDirectoryOnly)
                    End If

                    For Each tFile As System.IO.FileInfo In files
                        ' Names starting with "~$" are skipped. Each item keeps its full path in
                        ' Tag, which the add handlers and IsDuplicate read.
                        If Not tFile.Name.StartsWith("~$") Then
                            Dim lvItem As New ListViewItem
                            lvItem.Text = tFile.Name
                            lvItem.Tag = tFile.FullName
                            lvItem.ImageIndex = 0
                            lvSWFiles.Items.Add(lvItem)
                        End If

                    Next

                    If chkSubfolders.Checked Then
                        files = dirinfo.GetFiles("*.zip", SearchOption.AllDirectories)
                    Else
                        files = dirinfo.GetFiles("*.zip", SearchOption.TopDirectoryOnly)
                    End If

                    For Each tFile As System.IO.FileInfo In files
                        If Not tFile.Name.StartsWith("~$") Then
                            Dim lvItem As New ListViewItem
                            lvItem.Text = tFile.Name
                            lvItem.Tag = tFile.FullName
                            lvItem.ImageIndex = 0
                            lvSWFiles.Items.Add(lvItem)
                        End If

                    Next

                End If

                ' LastPath is set only when the folder exists.
                LastPath = dirinfo.FullName

            End If


        Catch ex As UnauthorizedAccessException
            ' Access-denied errors, for example from a protected subfolder during a recursive
            ' search, are shown to the user. Items already listed remain, and any other exception
            ' is ignored.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Fills a crumb item's children the first time it is selected. Items that already have
    ''' subitems are left alone, so each folder is read only once.
    ''' </summary>
    Private Sub CrumbBar2_SelectedItemChanging(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.CrumbBarSelectionEventArgs)

        Try

            Dim itemIn As DevComponents.DotNetBar.CrumbBarItem

            itemIn = e.NewSelectedItem

            If itemIn Is Nothing OrElse itemIn.SubItems.Count > 0 Then Return

            Dim directory As DirectoryInfo = Nothing

            ' The tag may be a drive, which uses its root, or a folder. For any other tag,
            ' directory stays Nothing and the next call throws into the empty Catch.
            If TypeOf itemIn.Tag Is DriveInfo Then
                directory = CType(itemIn.Tag, DriveInfo).RootDirectory
            ElseIf TypeOf itemIn.Tag Is DirectoryInfo Then
                directory = CType(itemIn.Tag, DirectoryInfo)
            End If

            ' Each child item stores its DirectoryInfo as Tag, so selecting it later lists its own
            ' subfolders the same way.
            For Each di As DirectoryInfo In directory.GetDirectories
                Dim subItem As New CrumbBarItem()

                subItem.Tag = di : subItem.Text = di.Name
                itemIn.SubItems.Add(subItem)
            Next


        Catch ex As Exception
        End Try


    End Sub

    Private Function IsDuplicate(ByVal PathIn As String, Optional ByVal fileName As String = "") As Boolean

        'Checks to see if the file is already present in the list to add
        'Return True if duplicate
        'Return False if NOT duplicate

        For Each lvItem As ListViewItem In Me.lvToAdd.Items

            ' Paths compare case-insensitively. With a file name given, the item's text must also
            ' match, so different parts inside one zip are not treated as duplicates.
            If lvItem.Tag.ToString.ToLower = PathIn.ToLower Then
                If fileName <> "" Then
                    If lvItem.Text.ToUpper = fileName.ToUpper Then
                        Return True
                    End If
                Else
                    Return True
                End If

            End If

        Next


        Return False
    End Function
    ''' <summary>
    ''' Lists the .sldprt entries of a zip as items whose text is the entry name and whose Tag is
    ''' the zip path. It returns Nothing when the zip has no parts or when every part is filtered
    ''' out.
    ''' </summary>
    Private Function GetSWItemsFromZip(ByVal zipFileName As String, ByVal checkDuplicates As Boolean) As ListViewItem()

        'Returns a an array of listview items for all parts found.
        Dim ptArray() As String
        Dim lvItemList() As ListViewItem = Nothing

        ptArray = EDMD.Zip.GetFilesInZip(zipFileName, "*.sldprt")


        Dim counter As Integer = 0
        If Not ptArray Is Nothing Then
            For Each mFileName As String In ptArray

                ' With checkDuplicates False every entry is kept; otherwise entries already in the
                ' add list are dropped.
                If Not checkDuplicates OrElse Not IsDuplicate(zipFileName, mFileName) Then
                    Dim lvItem As New ListViewItem
                    lvItem.Text = mFileName
                    lvItem.Tag = zipFileName
                    'resize the array
                    Array.Resize(lvItemList, counter + 1)
                    lvItemList(counter) = lvItem
                    counter = counter + 1
                End If

            Next

        End If

        ' The array grows by one for each kept entry, so its length equals counter.
        Return lvItemList


    End Function

    ''' <summary>
    ''' Moves the selected source items into the add list. A zip expands into its part entries and
    ''' stays in the source list, while other files are copied across and then removed from the
    ''' source.
    ''' </summary>
    Private Sub btnAddSingle_Click(sender As Object, e As System.EventArgs) Handles btnAddSingle.Click

        Dim lvItemList() As ListViewItem

        For Each lvItem As ListViewItem In Me.lvSWFiles.SelectedItems()

            ' The Tag ends in .ZIP both for a zip file and for an entry inside a zip, so the item
            ' text is checked next to tell the two apart.
            If lvItem.Tag.ToString.ToUpper.EndsWith(".ZIP") Then

                'If they pick a zip file to add. Get all the path within the zip file.  Throw out dupes unless overwrite is checked.
                If lvItem.Text.ToUpper.EndsWith(".ZIP") Then

                    lvItemList = GetSWItemsFromZip(lvItem.Tag.ToString, True)

                    If Not lvItemList Is Nothing Then
                        lvToAdd.Items.AddRange(lvItemList)
                    End If

                Else
                    ' An entry inside a zip is a duplicate only if both the zip path and the entry
                    ' name match.
                    If Not IsDuplicate(lvItem.Tag.ToString, lvItem.Text) Then
                        Dim mItem As New ListViewItem
                        mItem.Text = lvItem.Text
                        mItem.Tag = lvItem.Tag
                        mItem.ImageIndex = lvItem.ImageIndex
                        lvToAdd.Items.Add(mItem)
                        lvItem.Remove()
                    End If
                End If
            Else
                If Not IsDuplicate(lvItem.Tag.ToString, "") Then
                    Dim mItem As New ListViewItem
                    mItem.Text = lvItem.Text
                    mItem.Tag = lvItem.Tag
                    mItem.ImageIndex = lvItem.ImageIndex
                    lvToAdd.Items.Add(mItem)
                    lvItem.Remove()
                End If
            End If

        Next

        ' Next is enabled only while the add list holds at least one item.
        If lvToAdd.Items.Count = 0 Then
            btnNext.Enabled = False
        Else
            btnNext.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Adds a path to the add list, expanding zip files into their part entries. It also resets the
    ''' Next button to match whether the list is empty.
    ''' </summary>
    Public Sub AddFile(ByVal PathName As String)
        'Add a file to the file list based on path name

        Dim lvItemList() As ListViewItem

        If PathName.ToUpper.EndsWith(".ZIP") Then

            lvItemList = GetSWItemsFromZip(PathName, True)

            If Not lvItemList Is Nothing Then
                lvToAdd.Items.AddRange(lvItemList)
            End If

        Else

            ' Plain files are checked by path alone, and the item text is the bare file name.
            If Not IsDuplicate(PathName) Then
                Dim myItem As New ListViewItem
                myItem.Text = IO.Path.GetFileName(PathName)
                myItem.Tag = PathName
                lvToAdd.Items.Add(myItem)
            End If

        End If

        If lvToAdd.Items.Count = 0 Then
            btnNext.Enabled = False
        Else
            btnNext.Enabled = True
        End If


    End Sub
    Private Sub btnAddAll_Click(sender As Object, e As System.EventArgs) Handles btnAddAll.Click

        ' Iterates over a copied list so that removing items from lvSWFiles does not disturb the
        ' loop.
        For Each lvItem As ListViewItem In Me.lvSWFiles.Items.Cast(Of ListViewItem).ToList()

            AddFile(lvItem.Tag.ToString)

            'Don't remove zips in case you need to add them again later
            If Not lvItem.Text.ToString.ToUpper.EndsWith(".ZIP") Then
                lvItem.Remove()
            End If

        Next

    End Sub
    ''' <summary>
    ''' Maps the current tab index to the tab Previous should show. Index 3 is skipped, so 4 goes
    ''' back to 2. Index 0 maps to itself, which the caller treats as no move, and any unlisted
    ''' index returns the default 0.
    ''' </summary>
    Private Function GetPreviousTabIndex() As Integer
        Select Case tabDefineComponents2.SelectedTabIndex
            Case 0
                Return 0
            Case 1
                Return 0
            Case 2
                Return 1
            Case 3
                Return 2
            Case 4
                Return 2
            Case 5
                Return 4
            Case 6
                Return 5
            Case 7
                Return 6
        End Select


    End Function
    ''' <summary>
    ''' Maps the current tab index to the tab Next should show. From 2 it jumps to 4, skipping 3.
    ''' Index 6 maps to itself, so Next does nothing there, and any unlisted index returns the
    ''' default 0.
    ''' </summary>
    Private Function GetNextTabIndex() As Integer

        Select Case tabDefineComponents2.SelectedTabIndex
            Case 0
                Return 1
            Case 1
                Return 2
            Case 2
                Return 4
            Case 3
                Return 4
            Case 4
                Return 5
            Case 5
                Return 6
            Case 6
                Return 6
        End Select


    End Function
    ''' <summary>
    ''' Advances the wizard, or closes it with OK when the button shows the finish caption. The
    ''' tabDefine2 tab must pass its option checks before the move.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As System.EventArgs) Handles btnNext.Click
        Dim iCounter As Integer = 0, iLastPos As Integer = tabDefineComponents2.SelectedTabIndex

        ' Finishing first runs CleanDirectories, then returns OK to the caller.
        If btnNext.Text = sFinish Then
            CleanDirectories()
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
            Exit Sub
        End If

        If tabDefineComponents2.SelectedTab Is tabDefine2 Then
            If chkUseMappings.Checked = True Then

                Dim packageNameField As String = ""
                Dim PartNumberField As String = ""
                Dim HeightField As String = ""

                ' A result of 0 from the mapping lookup stops the move with a warning.
                If GetPartNumberAndPackageNameFields(packageNameField, PartNumberField, HeightField) = 0 Then
                    MsgBox(sNoMappings, MsgBoxStyle.Exclamation, tabDefine2.Text)
                    Exit Sub
                End If

            End If

            ' At least one of the two property sources must be chosen.
            If Not chkUseMappings.Checked And Not chkFileParse.Checked Then
                MsgBox(sNoOptionsSet, MsgBoxStyle.Exclamation, tabDefine2.Text)
                Exit Sub
            End If

        End If

        ' Fonts are captured while on the first tab, where item 1 is taken as the bold heading and
        ' item 3 as a plain one.
        If tabDefineComponents2.SelectedTabIndex = 0 Then
            boldFont = Me.lvSubHeadings.Items(1).Font
            unboldFont = Me.lvSubHeadings.Items(3).Font

        End If


        ' Picks the sidebar item for the current tab. On tab 2, Next selects tab 4, unbolds item 5
        ' and bolds item 7; tabs 3 and 4 share item 7.
        Select Case tabDefineComponents2.SelectedTabIndex
            Case 0
                iCounter = 1
            Case 1
                iCounter = 3
            Case 2
                iCounter = 5
            Case 3
                iCounter = 7
            Case 4
                iCounter = 7
            Case 5
                iCounter = 9
            Case 6
                iCounter = 9
        End Select

        ' No move when the next index equals the current one, which leaves the sidebar fonts
        ' unchanged on the last tab.
        If GetNextTabIndex <> iLastPos Then
            tabDefineComponents2.SelectedTab = tabDefineComponents2.Tabs.Item(GetNextTabIndex)
            lvSubHeadings.Items(iCounter).Font = unboldFont
            lvSubHeadings.Items(iCounter + 2).Font = boldFont
        End If

        SetupTab()


    End Sub

    ''' <summary>
    ''' Steps back one tab, mirroring Next. It unbolds the current sidebar item and bolds the one
    ''' two places above.
    ''' </summary>
    Private Sub btnPrevious_Click(sender As Object, e As System.EventArgs) Handles btnPrevious.Click
        Dim iCounter As Integer, iLastPos As Integer = tabDefineComponents2.SelectedTabIndex

        ' On tab 6 this is item 11; Previous goes to tab 5, unbolds item 11 and bolds item 9.
        Select Case tabDefineComponents2.SelectedTabIndex
            Case 0
                iCounter = 1
            Case 1
                iCounter = 3
            Case 2
                iCounter = 5
            Case 3
                iCounter = 7
            Case 4
                iCounter = 7
            Case 5
                iCounter = 9
            Case 6
                iCounter = 11
        End Select

        ' On tab 0 the previous index equals the current one, so neither the tab nor the fonts
        ' change.
        If GetPreviousTabIndex <> iLastPos Then
            If tabDefineComponents2.SelectedTabIndex > 0 Then
                tabDefineComponents2.SelectedTab = tabDefineComponents2.Tabs.Item(GetPreviousTabIndex)
                lvSubHeadings.Items(iCounter).Font = unboldFont
                lvSubHeadings.Items(iCounter - 2).Font = boldFont
            End If
        End If

        SetupTab()
    End Sub

    ''' <summary>
    ''' Rebuilds treeFiles from a delimited string, one node per non-empty row, with each column
    ''' value in one cell.
    ''' </summary>
    Public Sub PopulateTableByDelimitedString(ByVal tableContents As String,
                                   ByVal colDelimiter As String,
                                   ByVal rowDelimiter As String)

        'populates a lv object with delimited values
        'format:"row.1col.1[colDelimiter]row.1col.2[colDelimiter].[rowDelimiter]row.2col.1..."

        Dim rows() As String = Nothing
        Dim cols() As String = Nothing
        Dim nRow As DevComponents.AdvTree.Node = Nothing

        Call treeFiles.Nodes.Clear()

        ' An empty input is replaced by a fixed six-row sample table using comma and pipe
        ' delimiters.
        If tableContents = "" Then
            'for testing
            tableContents = "Dielectric Material Density,ECAD-Dielectric Material Density,SW-Dielectric Material Density,1200,kg/m^3|"
            tableContents &= "Dielectric Material Specific Heat,ECAD-Dielectric Material Specific Heat,SW-Dielectric Material Specific Heat,880,J/(kg*k)|"
            tableContents &= "Dielectric Material Conductivity,ECAD-Dielectric Material Conductivity,SW-Dielectric Material Conductivity,0.3,W/(m*K)|"
            tableContents &= "Conductor Material Density,ECAD-Conductor Material Density,SW-Conductor Material Density,8960,kg/m^3|"
            tableContents &= "Conductor Material Specific Heat,ECAD-Conductor Material Specific Heat,SW-Conductor Material Specific Heat,385,J/(kg*k)|"
            tableContents &= "Conductor Material Conductivity,ECAD-Conductor Material Conductivity,SW-Conductor Material Conductivity,401,W/(m*K)"

            colDelimiter = ","
            rowDelimiter = "|"
        End If

        ' Every character of the delimiter string acts as a separator. Empty rows, such as the one
        ' after a trailing delimiter, are skipped below.
        rows = tableContents.Split(rowDelimiter.ToCharArray)

        If Not (rows Is Nothing) Then
            For Each e As String In rows
                If e <> "" Then
                    cols = e.Split(colDelimiter.ToCharArray)
                    nRow = New DevComponents.AdvTree.Node(cols(0))

                    Me.treeFiles.Nodes.Add(nRow)

                    'add missing columns to row
                    Do Until cols.Length >= Me.treeFiles.Columns.Count
                        Array.Resize(cols, cols.Length + 1)
                        cols(cols.Length - 1) = ""
                    Loop

                    ' Short rows are first padded with empty strings up to the tree's column
                    ' count; for "A,B" with four columns, cols becomes A, B, "", "". Cells that
                    ' already exist are overwritten, the rest are appended, and every cell is made
                    ' editable.
                    For j As Integer = 0 To cols.Length - 1
                        If nRow.Cells.Count - 1 < j Then
                            nRow.Cells.Add(New DevComponents.AdvTree.Cell(cols(j)))
                        Else
                            nRow.Cells(j).Text = cols(j)
                        End If
                        nRow.Cells(j).Editable = True
                    Next

                End If
            Next
        End If

    End Sub

End Class
