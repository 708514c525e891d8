Imports System.IO
Imports cwSWLib
Imports cwOPTDEF
Imports cwLanguage
Imports swDocumentMgr
Imports cwUDTDEF
Imports cwEDMDUDT
Imports swCADFunc
Imports belbeLor
Imports cwCustomControls
Imports DevComponents.AdvTree
Imports cwDPIHelper
Imports Microsoft.Win32
Imports DevComponents.DotNetBar

Partial Public Class compWizForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DPI helper
    ''' </summary>
    ''' <remarks></remarks>
    Dim objDPIHelper As clsCWDPIHelper = clsCWDPIHelper.Instance

#Region "Variables"

    ''' <summary>
    ''' Help tooltip
    ''' </summary>
    ''' <remarks></remarks>
    Dim sHelp As String = "Help"

    ''' <summary>
    ''' Back tooltip
    ''' </summary>
    ''' <remarks></remarks>
    Dim sBack As String = "Back"

    ''' <summary>
    ''' Next tooltip
    ''' </summary>
    ''' <remarks></remarks>
    Dim sNext As String = "Next"

    ''' <summary>
    ''' Finish tooltip
    ''' </summary>
    ''' <remarks></remarks>
    Dim sFinish As String = "Finish"

    ''' <summary>
    ''' Cancel tooltip
    ''' </summary>
    ''' <remarks></remarks>
    Dim sCancel As String = "Cancel"

    ''' <summary>
    ''' Details tooltip
    ''' </summary>
    ''' <remarks></remarks>
    Dim sDetails As String = "Details"

    ''' <summary>
    ''' 'No mappings' string for MsgBox
    ''' </summary>
    ''' <remarks></remarks>
    Dim sNoMappings As String = "You have checked the custom property mappings option but not set any custom property mappings. Please set them and try again."

    ''' <summary>
    ''' 'Options not set' string for MsgBox
    ''' </summary>
    ''' <remarks></remarks>
    Dim sNoOptionsSet As String = "One of the two property options must be set before the wizard can continue. Please set them and try again."

    ''' <summary>
    ''' Page 1 heading
    ''' </summary>
    ''' <remarks></remarks>
    Dim sHeading0 As String = "Welcome"

    ''' <summary>
    ''' Page 2 heading
    ''' </summary>
    ''' <remarks></remarks>
    Dim sHeading1 As String = "Select Components"

    ''' <summary>
    ''' Page 3 heading
    ''' </summary>
    ''' <remarks></remarks>
    Dim sHeading2 As String = "Define Orientations"

    ''' <summary>
    ''' Page 4 heading
    ''' </summary>
    ''' <remarks></remarks>
    Dim sHeading3 As String = "Define Components"

    ''' <summary>
    ''' Page 5 heading
    ''' </summary>
    ''' <remarks></remarks>
    Dim sHeading4 As String = "File Options"

    ''' <summary>
    ''' Page 6 heading
    ''' </summary>
    ''' <remarks></remarks>
    Dim sHeading5 As String = "Add Components"

    ''' <summary>
    ''' Welcome page text
    ''' </summary>
    ''' <remarks></remarks>
    Dim sWelcome As String = "This wizard will aid you in setting up the location for your CircuitWorks library, ECAD component matching criteria, copying an already existing CircuitWorks library to a new location, and downloading an assortment of electrical components from SolidWorks."

    ''' <summary>
    ''' Welcome page list item
    ''' </summary>
    ''' <remarks></remarks>
    Dim sWelcomeDesc1 As String = "Choose components from one or more folders to add to CircuitWorks."

    ''' <summary>
    ''' Welcome page list item
    ''' </summary>
    ''' <remarks></remarks>
    Dim sWelcomeDesc2 As String = "Define the orientation that CircuitWorks will use when inserting the selected components in an assembly."

    ''' <summary>
    ''' Welcome page list item
    ''' </summary>
    ''' <remarks></remarks>
    Dim sWelcomeDesc3 As String = "Part number and package name options for the component."

    ''' <summary>
    ''' Welcome page list item
    ''' </summary>
    ''' <remarks></remarks>
    Dim sWelcomeDesc4 As String = "Copying the files will leave the original files in the existing location and make a copy in the new location."

    ''' <summary>
    ''' Welcome page list item
    ''' </summary>
    ''' <remarks></remarks>
    Dim sWelcomeDesc5 As String = "Filename, Orientation, Package Name, Part Number, and Result are displayed."

    ''' <summary>
    ''' Header at the top of the page
    ''' </summary>
    ''' <remarks></remarks>
    Dim sHeader As String = "CircuitWorks Library Component Wizard"

    ''' <summary>
    ''' 'Select Components' caption
    ''' </summary>
    ''' <remarks></remarks>
    Dim sBrowseToFile As String = "Browse to folders containing the components you wish to add to the Library:"

    ''' <summary>
    ''' 'SolidWorks file' label 
    ''' </summary>
    ''' <remarks></remarks>
    Dim sSWFiles As String = "SolidWorks files in folder:"

    ''' <summary>
    ''' 'Files to be Added to Library' caption
    ''' </summary>
    ''' <remarks></remarks>
    Dim sFilesToAdd As String = "Files to add to library:"

    ''' <summary>
    ''' 'Show files in subfolders' checkbox
    ''' </summary>
    ''' <remarks></remarks>
    Dim sSubFolders As String = "Show files in subfolders"

    ''' <summary>
    ''' Page 3 caption 1
    ''' </summary>
    ''' <remarks></remarks>
    Dim sCaption As String = "CircuitWorks orients each component in an assembly using its 'CWX' user-defined coordinate system."

    ''' <summary>
    ''' Page 3 caption 2
    ''' </summary>
    ''' <remarks></remarks>
    Dim sCaption2 As String = "If a 'CWX' co-ordinate system is not defined, please use the appropriate radio button to define their orientations. This stage can be skipped if co-ordinate systems are defined as the orientation settings will be overridden:"

    ''' <summary>
    ''' Page 3 'Select component orientation' label 
    ''' </summary>
    ''' <remarks></remarks>
    Dim sOrientation As String = "Select component orientation: "

    ''' <summary>
    ''' Page 3 listview column 1 title
    ''' </summary>
    ''' <remarks></remarks>
    Dim sColumn1 As String = "File"

    ''' <summary>
    ''' Page 3 listview column 2 title
    ''' </summary>
    ''' <remarks></remarks>
    Dim sColumn2 As String = "Orientation"

    ''' <summary>
    ''' Page 3 'Off Front XY Plane - Positive' option
    ''' </summary>
    ''' <remarks></remarks>
    Dim sFrontZpos As String = "Off Front XY Plane - Positive"

    ''' <summary>
    ''' Page 3 'Off Top XZ Plane - Positive' option
    ''' </summary>
    ''' <remarks></remarks>
    Dim sTopZPos As String = "Off Top XZ Plane - Positive"

    ''' <summary>
    ''' Page 3 'Off Right YZ Plane - Positive' option
    ''' </summary>
    ''' <remarks></remarks>
    Dim sRightZpos As String = "Off Right YZ Plane - Positive"

    ''' <summary>
    ''' Page 3 'Off Front XY Plane - Negative' option
    ''' </summary>
    ''' <remarks></remarks>
    Dim sFrontZneg As String = "Off Front XY Plane - Negative"

    ''' <summary>
    ''' Page 3 'Off Top XZ Plane - Negative' option
    ''' </summary>
    ''' <remarks></remarks>
    Dim sTopZneg As String = "Off Top XZ Plane - Negative"

    ''' <summary>
    ''' Page 3 'Off Right YZ Plane - Negative' option
    ''' </summary>
    ''' <remarks></remarks>
    Dim sRightZneg As String = "Off Right YZ Plane - Negative"

    ''' <summary>
    ''' Page 4 Caption 
    ''' </summary>
    Dim sImportCaption As String = "Whilst importing multiple files, CircuitWorks can be set to parse the filename for the Package Name and Part Number and/or get CircuitWorks properties from custom properties in the file. Please select your preferences here:"

    ''' <summary>
    ''' Page 4 'Get properties from file name' option
    ''' </summary>
    Dim sFileParse As String = "Get properties from file name"

    ''' <summary>
    ''' Page 4 'You can set the pattern for obtaining the package name or part number from the file name below:' caption
    ''' </summary>
    Dim sPropsFromFilename As String = "You can set the pattern for obtaining the package name or part number from the file name below:"

    ''' <summary>
    ''' Page 4 example text
    ''' </summary>
    Dim sExample As String = "For example: If you specify '[Package Name]_[Part Number].sldprt' for the pattern,  CircuitWorks would generate a package name of 123  and a part number of 456 from a file name of '123_456.slprt'"

    ''' <summary>
    ''' Page 4 'File Pattern' label
    ''' </summary>
    Dim sFilenameResult As String = "File Pattern:"

    ''' <summary>
    ''' Page 4 'Use Custom Property Mappings' option
    ''' </summary>
    Dim sUseMappings As String = "Use Custom Property Mappings"

    ''' <summary>
    ''' Page 5 'Copy file options' box title
    ''' </summary>
    ''' <remarks></remarks>
    Dim sCopyFiles As String = "Copy file options"

    ''' <summary>
    ''' Page 5 'Would you like CircuitWorks to copy the files to the default library folder at ‘%1’, or reference them from their current locations?' caption
    ''' </summary>
    ''' <remarks></remarks>
    Dim sMoveFiles As String = "Would you like CircuitWorks to copy the files to the default library folder at '%1', or reference them from their current locations?"

    ''' <summary>
    ''' Page 5 'Copy the components to the default library folder' option
    ''' </summary>
    Dim sRdCopyFiles As String = "Copy the files to default Library folder"

    ''' <summary>
    ''' Page 5 'Leave the components where they are' option
    ''' </summary>
    Dim sRdLeave As String = "Leave the files where they are"

    ''' <summary>
    ''' Page 5 'Package name and part number options' box title
    ''' </summary>
    ''' <remarks></remarks>
    Dim sNoPackageNames As String = "Package name and part number options"

    ''' <summary>
    ''' 'Would you like CircuitWorks to prompt for package name and part number if they cannot be found in the file name or custom properties? 'caption
    ''' </summary>
    Dim sPkgNameOptions As String = "Would you like CircuitWorks to prompt for package name and part number if they cannot be found in the file name or custom properties?"

    ''' <summary>
    ''' 'Prompt for missing package names or part numbers' option
    ''' </summary>
    Dim sRdPrompt As String = "Prompt for missing package names or part numbers"

    ''' <summary>
    ''' 'Do not add the components to the library' option
    ''' </summary>
    Dim sIgnore As String = "Do not add the component to the library"

    ''' <summary>
    ''' 'Adding Component' progress report label
    ''' </summary>
    Dim sProgress1 As String = "Adding component '%1'"

    ''' <summary>
    ''' 'Estimated time left' progress report label
    ''' </summary>
    Dim sProgress2 As String = "Estimated time left: %1 mins"

    ''' <summary>
    ''' 'Copying files: click 'Copy Files' to begin' caption
    ''' </summary>
    Dim sCopyingFiles1 As String = "Click 'Start Adding Files' to add component files..."

    ''' <summary>
    ''' 'Copying files: in progress' caption
    ''' </summary>
    Dim sCopyingFiles2 As String = "Adding component files..."

    ''' <summary>
    ''' 'Copy files' button
    ''' </summary>
    Dim sAddFiles As String = "Start Adding Files"

    ''' <summary>
    ''' 'Finished. Click details...' caption
    ''' </summary>
    Dim sProgressFinished As String = "Finished adding files. Click 'Details' to see the results."

    ''' <summary>
    ''' 'Duplicate components(s)' heading
    ''' </summary>
    Dim sDuplicates As String = "Duplicate components:"

    ''' <summary>
    ''' 'Successfully imported components(s)' heading
    ''' </summary>
    Dim sAdded As String = "Added components:"

    ''' <summary>
    ''' 'Failed to import components(s)' heading
    ''' </summary>
    Dim sFailed As String = "Failed components:"

    ''' <summary>
    ''' Variables for this form
    ''' </summary>
    ''' <remarks></remarks>
    Dim objFolderBrowse As New FolderBrowserDialog
    Dim ShowFiles As Boolean = True

#End Region

    ''' <summary>
    ''' Size the list columns
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SizeColumns()

        Dim ct As Integer = treeFiles.Columns.Count

        For Each item As ColumnHeader In treeFiles.Columns
            ' Shares the width evenly, less 5 pixels per column. Example: a 400-pixel tree with 2
            ' columns gives 195 each. With no columns the loop body never runs, so the division by
            ' zero is never reached.
            item.Width.Absolute = treeFiles.Width / ct - 5

        Next

    End Sub

    ''' <summary>
    ''' Each entry is "Title:flag". A flag of "0" makes a read-only grey column, any other flag an
    ''' editable white one, and no flag leaves the column's style as it was. Columns are only ever
    ''' added, never removed. Every character of the delimiter splits.
    ''' </summary>
    Public Sub PopulateTableColumnsByDelimitedString(ByVal columns As String, ByVal delimiter As String)

        If columns = "" Then
            ' With no definition, five columns are used; the first has an empty title.
            columns = ":0" & _
                    ";" & _
                    "ECAD Property Name:1" & _
                    ";" & _
                    "SolidWorks Property Name:1" & _
                    ";" & _
                    "Default:1" & _
                    ";" & _
                    "Units:0"

            delimiter = ";"
        End If

        Dim splitColumns As String() = columns.Split(delimiter.ToCharArray())
        Dim splitColumn As String() = Nothing

        If splitColumns IsNot Nothing Then
            For i As Integer = 0 To splitColumns.Length - 1

                splitColumn = splitColumns(i).Split(":".ToCharArray())

                If treeFiles.Columns.Count <= i Then
                    treeFiles.Columns.Add(New ColumnHeader)
                End If
                treeFiles.Columns(i).Text = splitColumn(0)

                If splitColumn.Length > 1 Then
                    If splitColumn(1) = "0" Then
                        treeFiles.Columns(i).CellsBackColor = Drawing.Color.FromKnownColor(KnownColor.Control)
                    Else
                        treeFiles.Columns(i).Editable = True
                        treeFiles.Columns(i).CellsBackColor = Drawing.Color.FromKnownColor(KnownColor.Window)
                    End If
                End If
            Next


        End If

    End Sub

    ''' <summary>
    ''' Get the table orientations from the current listbox
    ''' </summary>
    ''' <param name="orientations">The orientations to use, if available; otherwise XY</param>
    ''' <remarks></remarks>
    Private Function GetFileOrientationString(Optional ByVal orientations As Byte() = Nothing) As String

        Dim orientationText As String = ""
        Dim count As Integer = 0
        Dim orientation As String = "XY"


        If lvToAdd.Items.Count > 0 Then

            For Each item As ListViewItem In lvToAdd.Items

                If orientations IsNot Nothing Then
                    ' Orientations are matched to files by position; files past the end of the
                    ' array get XY.
                    If orientations.Length > count Then
                        orientation = GetOrientationStringFromByte(orientations(count))
                    Else
                        orientation = "XY"
                    End If
                Else
                    orientation = "XY"
                End If

                ' Builds one "name;orientation|" entry per file, trailing separator included.
                ' Example: files a and b with orientations {2} give "a;XZ|b;XY|". An empty list
                ' gives "".
                orientationText += item.Text + ";" + orientation + "|"
                count += 1

            Next

        End If

        Return orientationText

    End Function




    ''' <summary>
    ''' Set the orientations for the components manually
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetTagsAsDefault(Optional ByVal orientations As Byte() = Nothing)

        Dim count As Integer

        count = 0

        For Each row As Node In treeFiles.Nodes
            If orientations IsNot Nothing Then
                If orientations.Length > count Then
                    row.Cells(1).Tag = orientations(count)
                Else
                    ' 1 is the byte for XY, matching the default text written by
                    ' GetFileOrientationString.
                    row.Cells(1).Tag = 1
                End If
            Else
                row.Cells(1).Tag = 1
            End If
            count += 1
        Next

    End Sub

    ''' <summary>
    ''' Set the default orientations via the tags. Assumes XY orientation then I'll set this later for options for XZ and YZ.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetupOrientationTable(Optional ByVal orientations As Byte() = Nothing)

        ' Columns are defined before rows are added, and rows must exist before SetTagsAsDefault
        ' gives each one its tag.
        PopulateTableColumnsByDelimitedString("File,Orientation", ",")

        PopulateTableByDelimitedString(GetFileOrientationString(orientations), ";", "|")

        SetTagsAsDefault(orientations)

        SizeColumns()

    End Sub

    ''' <summary>
    ''' Setup things for the tab
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetupTab()

        btnPrevious.Enabled = True
        btnNext.Enabled = True
        btnNext.Text = sNext
        If tabDefineComponents2.SelectedTab Is tabOrientation Then

            ' Without preset settings the table is rebuilt from the file list on every visit, so
            ' orientations chosen on an earlier visit return to XY. With settings it was built
            ' once in the constructor, and the file list cannot change.
            If mCompWizardSettings Is Nothing Then
                SetupOrientationTable()

            End If

        ElseIf tabDefineComponents2.SelectedTab Is tabSelectComponents Then
            ' Next is enabled only once at least one file is in the add list.
            btnNext.Enabled = lvToAdd.Items.Count > 0
        ElseIf tabDefineComponents2.SelectedTab Is tabWelcome Then

            btnPrevious.Enabled = False

        ElseIf tabDefineComponents2.SelectedTab Is tabFileoptions Then

            If clsOptions.Instance.IsSwXDotWorks Then
                'Not relevant to eDrawings
                gbCopyFiles.Visible = False
                rdCopyLibrary.Checked = False
                rdLeave.Checked = True
                ' The package-name group takes the place of the hidden copy group, so no gap is
                ' left.
                gbNoPackageName.Location = gbCopyFiles.Location
            End If
            ' The path is lower-cased and only "solidworks" is upper-cased again. Example:
            ' "C:\Lib\SolidWorks\Parts" is shown as "c:\lib\SOLIDWORKS\parts".
            Dim str As String = clsLocalOptions.Instance.ComponentPath
            str = str.ToLower
            If str.Contains("solidworks") Then
                str = str.Replace("solidworks", "SOLIDWORKS")
                lblMoveFiles.Text = sMoveFiles.Replace("%1", str)
            Else
                lblMoveFiles.Text = sMoveFiles.Replace("%1", clsLocalOptions.Instance.ComponentPath)
            End If

        ElseIf tabDefineComponents2.SelectedTab Is TabSummary Then
            ' Finish is enabled only after the start button has been disabled, that is, once
            ' adding has begun.
            btnNext.Enabled = Not btnClickToStart.Enabled
            btnNext.Text = sFinish
        Else
            btnNext.Text = sNext
        End If


        lblHeading.Text = sHeader & " - " & tabDefineComponents2.SelectedTab.Text

    End Sub

    ''' <summary>
    ''' Get the orientation of a filename
    ''' </summary>
    ''' <param name="fileName">The full filepath</param>
    ''' <returns>The orientation to use</returns>
    ''' <remarks></remarks>
    Public Function GetOrientationFromFilename(ByVal fileName As String) As Byte

        For Each row As Node In treeFiles.Nodes
            If row.Text = fileName Then

                ' The first row whose text exactly matches, case included, gives its tag, a byte
                ' from 1 to 6.
                GetOrientationFromFilename = row.Cells(1).Tag
                Exit Function
            End If
        Next

        ' Files not in the table default to 1, XY.
        Return 1

    End Function

    ''' <summary>
    ''' Get the orientation string from its Byte value
    ''' </summary>
    ''' <param name="orientation">The Byte value</param>
    ''' <returns>The string value of the orientation</returns>
    ''' <remarks></remarks>
    Private Function GetOrientationStringFromByte(ByVal orientation As Byte) As String


        Dim orientationText As String = Nothing

        ' Byte codes 1 to 6 map to XY, XZ, YZ, -XY, -XZ, -YZ. GetOrientationByteFromString,
        ' SetOrientations and the radio buttons must keep the same pairing. Unknown codes fall
        ' back to XY.
        Select Case orientation

            Case 1
                orientationText = "XY"

            Case 2
                orientationText = "XZ"

            Case 3
                orientationText = "YZ"

            Case 4
                orientationText = "-XY"

            Case 5
                orientationText = "-XZ"

            Case 6
                orientationText = "-YZ"

            Case Else
                orientationText = "XY"

        End Select

        Return orientationText

    End Function

    ''' <summary>
    ''' Get the orientation Byte value from its string
    ''' </summary>
    ''' <param name="orientation">The string value of the orientation</param>
    ''' <returns>The Byte value</returns>
    Private Function GetOrientationByteFromString(ByVal orientation As String) As Byte

        Dim orientationByte As Byte

        Select Case orientation

            Case "XY"
                orientationByte = 1

            Case "XZ"
                orientationByte = 2

            Case "YZ"
                orientationByte = 3

            Case "-XY"
                orientationByte = 4

            Case "-XZ"
                orientationByte = 5

            Case "-YZ"
                orientationByte = 6

            ' Unrecognised text, case differences included, falls back to 1, XY.
            Case Else
                orientationByte = 1

        End Select

        Return orientationByte

    End Function

    ''' <summary>
    ''' Set which orientation was selected by the user
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetOrientations()

        If treeFiles.SelectedNodes IsNot Nothing Then

            ' Applies the checked button to every selected row, setting text and tag together so
            ' the two always agree.
            For Each row As Node In treeFiles.SelectedNodes

                If rbFrontZneg.Checked Then
                    row.Cells(1).Text = "-XY"
                    row.Cells(1).Tag = 4
                ElseIf rbFrontZpos.Checked Then
                    row.Cells(1).Text = "XY"
                    row.Cells(1).Tag = 1
                ElseIf rbRightZneg.Checked Then
                    row.Cells(1).Text = "-YZ"
                    row.Cells(1).Tag = 6
                ElseIf rbRightZpos.Checked Then
                    row.Cells(1).Text = "YZ"
                    row.Cells(1).Tag = 3
                ElseIf rbTopZneg.Checked Then
                    row.Cells(1).Text = "-XZ"
                    row.Cells(1).Tag = 5
                ElseIf rbTopZpos.Checked Then
                    row.Cells(1).Text = "XZ"
                    row.Cells(1).Tag = 2
                End If


            Next
        End If

    End Sub

    ''' <summary>
    ''' CheckedChanged fires for the button being cleared as well as the one being set;
    ''' SetOrientations reads only the checked button, so the second call writes the same values.
    ''' </summary>
    Private Sub rbFrontZpos_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFrontZpos.CheckedChanged
        SetOrientations()
    End Sub

    Private Sub rbTopZpos_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTopZpos.CheckedChanged
        SetOrientations()
    End Sub

    Private Sub rbRightZpos_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbRightZpos.CheckedChanged
        SetOrientations()
    End Sub

    Private Sub rbFrontZneg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFrontZneg.CheckedChanged
        SetOrientations()
    End Sub

    Private Sub rbTopZneg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTopZneg.CheckedChanged
        SetOrientations()
    End Sub

    Private Sub rbRightZneg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbRightZneg.CheckedChanged
        SetOrientations()
    End Sub


#Region "Import From File Tab"

    Private Sub chkFileParse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFileParse.CheckedChanged
        gbParseFilename.Enabled = chkFileParse.Checked
    End Sub

    Private Sub chkUseMappings_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseMappings.CheckedChanged
        gbProps.Enabled = chkUseMappings.Checked
    End Sub


#End Region

    ''' <summary>
    ''' Return whether the listView item already exists
    ''' </summary>
    ''' <param name="listView"></param>
    ''' <param name="item"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ExistsInList(ByVal listView As ListView, ByVal item As String) As Boolean

        ' The match ignores case, and list entries with empty text are skipped.
        If listView IsNot Nothing And item IsNot Nothing Then
            If listView.Items IsNot Nothing Then
                If listView.Items.Count > 0 Then
                    For Each listviewItem As ListViewItem In listView.Items
                        If listviewItem.Text <> "" Then
                            If (listviewItem.Text.ToUpper = item.ToUpper) Then
                                Return True
                            End If
                        End If
                    Next
                End If
            End If
        End If
        Return False

    End Function

#Region "Buttons"
    Private Sub btnremoveSingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnremoveSingle.Click

        Dim lvItem As ListViewItem

        For Each selected As ListViewItem In lvToAdd.SelectedItems
            ' A copy is made because a ListViewItem cannot belong to two ListViews at once.
            lvItem = New ListViewItem(selected.Text)
            lvItem.ImageIndex = selected.ImageIndex
            lvItem.Tag = selected.Tag

            ' An item tagged with a .ZIP path goes back to the source list only while a .ZIP
            ' folder is the one being browsed; otherwise it is just removed. Names already in the
            ' source list are not added twice.
            If Not lvItem.Tag.ToString.ToUpper.EndsWith(".ZIP") Or cbFolder.SelectedFolder.ToUpper.EndsWith(".ZIP") Then
                If Not ExistsInList(lvSWFiles, lvItem.Text) Then
                    lvSWFiles.Items.Add(lvItem)
                End If
            End If
            selected.Remove()
        Next

        ' Next stays disabled while no files remain to add.
        If lvToAdd.Items.Count = 0 Then
            btnNext.Enabled = False
        Else
            btnNext.Enabled = True
        End If


    End Sub

    Private Sub btnRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click

        Dim lvItem As ListViewItem

        For Each selected As ListViewItem In lvToAdd.Items
            lvItem = New ListViewItem(selected.Text)
            lvItem.ImageIndex = selected.ImageIndex
            lvItem.Tag = selected.Tag

            If Not lvItem.Tag.ToString.ToUpper.EndsWith(".ZIP") Or cbFolder.SelectedFolder.ToUpper.EndsWith(".ZIP") Then
                If Not ExistsInList(lvSWFiles, lvItem.Text) Then
                    lvSWFiles.Items.Add(lvItem)
                End If
            End If
            selected.Remove()
        Next

        If lvToAdd.Items.Count = 0 Then
            btnNext.Enabled = False
        Else
            btnNext.Enabled = True
        End If

    End Sub

#End Region


    Public Sub New(ByVal compWizardSettings As CompWizardSettings)
        InitializeComponent()
        tabDefineComponents2.SelectedTab = tabDefineComponents2.Tabs.Item(0)
        mCompWizardSettings = compWizardSettings

        ' Preset settings fill the file list and lock the selection page, so the orientation table
        ' can be built at once from those files.
        If Not compWizardSettings Is Nothing Then
            If Not compWizardSettings.Files Is Nothing Then
                For Each file As String In compWizardSettings.Files
                    AddFile(file)
                Next

                pnPage1.Enabled = False
                SetupOrientationTable()
                ' Setting these check boxes raises their CheckedChanged handlers, which enable the
                ' matching group boxes.
                chkFileParse.Checked = Not (compWizardSettings.FilePattern = "")
                txtPattern.Text = compWizardSettings.FilePattern
                ' Mappings are switched on when either the package-name or the part-number
                ' property is given.
                chkUseMappings.Checked = Not (compWizardSettings.PackageNameProp = "") Or Not (compWizardSettings.PartNumberProp = "")
                ' Each radio pair is set from one boolean, so exactly one of the pair ends up
                ' checked.
                rdoPrompt.Checked = compWizardSettings.Prompt
                rdoIgnore.Checked = Not compWizardSettings.Prompt
                rdCopyLibrary.Checked = compWizardSettings.CopyFiles
                rdLeave.Checked = Not compWizardSettings.CopyFiles
            End If

        End If


    End Sub
    Dim mHasActivated As Boolean = False
    Public Sub New()
        MyBase.New()


        InitializeComponent()
        tabDefineComponents2.SelectedTab = tabDefineComponents2.Tabs.Item(0)




        ' Options are loaded only when no instance exists yet, so a host that already loaded them
        ' keeps its settings and language.
        If clsOptions.HasInstance = False Then
            clsOptions.Instance.Load()
            clsOptions.Instance.CurrentLanguage = clsSWFunc.Instance.CurrentCADLang
            ' The language is set after Load, so the value read from the CAD session replaces the
            ' loaded one.
            clsLanguage.CurrentLanguage = clsOptions.Instance.CurrentLanguage
        End If
    End Sub

    Private Sub treeFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles treeFiles.Click

    End Sub

    Private Sub btnResult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResult.Click
        ' Opens the token menu at the mouse pointer.
        ContextMenuStrip1.Show(Cursor.Position)


    End Sub
    Private Sub PackageNameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PackageNameToolStripMenuItem.Click
        Dim s1 As String = ""
        Dim s2 As String = ""

        Dim selectionStart As Integer = 0
        Dim selectionLength As Integer = 0
        Dim removeStart As Integer = 0
        If Not txtPattern.Text = "" Then

            ' Moves the caret out of any token first, so the text is never split in the middle of
            ' "[Package Name]" or "[Part Number]".
            OffsetSelectionIfInToken()

            selectionStart = txtPattern.SelectionStart
            selectionLength = txtPattern.SelectionLength
            removeStart = txtPattern.Text.IndexOf("[Package Name]")
            ' Removing the token shifts later text left by 14, the length of "[Package Name]", so
            ' a caret after it is moved back by the same amount. Example: in "[Package Name]_X"
            ' with the caret at 16, the text becomes "_X" and the caret 2.
            txtPattern.Text = txtPattern.Text.Replace("[Package Name]", "")
            If selectionStart > removeStart And removeStart > -1 Then
                selectionStart -= 14
            End If

            If Not txtPattern.Text = "" And selectionStart > 0 Then
                s1 = txtPattern.Text.Substring(0, selectionStart)
            End If

            If Not txtPattern.Text = "" And selectionStart + selectionLength < txtPattern.Text.Length Then
                s2 = txtPattern.Text.Substring(selectionStart + selectionLength)
            End If
        End If
        ' With an empty pattern s1 and s2 stay empty and the pattern becomes the token alone; a
        ' token already in the text was removed above, so it appears only once.
        txtPattern.Text = s1 + "[Package Name]" + s2
        ' Places the caret right after the inserted token, ready for the next separator.
        txtPattern.SelectionStart = txtPattern.Text.IndexOf("[Package Name]") + 14
        txtPattern.Focus()
    End Sub

    Private Sub OffsetSelectionIfInToken()

        'Don't add token inside an existing token
        Dim selectionStart As Integer
        Dim SelectionLength As Integer
        selectionStart = txtPattern.SelectionStart
        SelectionLength = txtPattern.SelectionLength
        Dim tagIndex As Integer = 0
        If Not txtPattern.Text = "" Then
            Dim p1Start As Integer = txtPattern.Text.IndexOf("[Part Number]")
            tagIndex = txtPattern.Text.IndexOf("[Package Name]")
            ' A caret strictly inside "[Package Name]" (14 characters) is moved to just after it,
            ' and the selection is shortened by the characters skipped, never below zero. Example:
            ' token at 0, caret at 5, length 12 gives caret 14, length 3.
            If tagIndex > -1 AndAlso selectionStart > tagIndex AndAlso selectionStart < tagIndex + 14 Then
                SelectionLength -= (tagIndex + 14 - selectionStart)
                selectionStart = tagIndex + 14
                If SelectionLength < 0 Then
                    SelectionLength = 0
                End If
            End If
            tagIndex = p1Start
            ' Checked after the package-name step, so it uses the caret that step may already have
            ' moved; 13 is the length of "[Part Number]".
            If tagIndex > -1 AndAlso selectionStart > tagIndex AndAlso selectionStart < tagIndex + 13 Then
                SelectionLength -= (tagIndex + 13 - selectionStart)
                selectionStart = tagIndex + 13
                If SelectionLength < 0 Then
                    SelectionLength = 0
                End If
            End If
        End If
        txtPattern.SelectionStart = selectionStart
        txtPattern.SelectionLength = SelectionLength
    End Sub

    Private Sub PartNumberToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PartNumberToolStripMenuItem.Click

        Dim s1 As String = ""
        Dim s2 As String = ""
        Dim selectionStart As Integer = 0
        Dim selectionLength As Integer = 0
        Dim removeStart As Integer = 0
        If Not txtPattern.Text = "" Then
            OffsetSelectionIfInToken()
            selectionStart = txtPattern.SelectionStart
            selectionLength = txtPattern.SelectionLength
            removeStart = txtPattern.Text.IndexOf("[Part Number]")
            txtPattern.Text = txtPattern.Text.Replace("[Part Number]", "")
            ' Same shift as for the package name, but by 13, the length of "[Part Number]".
            If selectionStart > removeStart And removeStart > -1 Then
                selectionStart -= 13
            End If

            If Not txtPattern.Text = "" And selectionStart > 0 Then
                s1 = txtPattern.Text.Substring(0, selectionStart)
            End If

            If Not txtPattern.Text = "" And selectionStart + selectionLength < txtPattern.Text.Length Then
                s2 = txtPattern.Text.Substring(selectionStart + selectionLength)
            End If

        End If
        txtPattern.Text = s1 + "[Part Number]" + s2
        txtPattern.SelectionStart = txtPattern.Text.IndexOf("[Part Number]") + 13
        txtPattern.Focus()
    End Sub

    Private Function GetPartNumberAndPackageNameFields(ByRef packageNameField As String, ByRef partNumberField As String, ByRef heightField As String) As Integer

        Dim mappedObjectCount As Integer = 0
        ' Rows are split on Cr alone, so every row after the first keeps a leading Lf; only field
        ' 0 carries it, and field 1 is read. At least two rows with at least two tab-separated
        ' fields each are required: row 0 is the package name, row 1 the part number, and row 2,
        ' if present, the height.
        Dim contents() As String = CtlCustomProperties1.GetDelimitedStringFromContents(ControlChars.Tab, vbCrLf).Split(ControlChars.Cr)
        If contents IsNot Nothing Then
            packageNameField = contents(0).Split(ControlChars.Tab)(1)
            partNumberField = contents(1).Split(ControlChars.Tab)(1)
            ' With fewer than three rows heightField keeps the value the caller passed in.
            If contents.Length >= 3 Then
                heightField = contents(2).Split(ControlChars.Tab)(1)
            End If
        End If

        If packageNameField <> "" Then
            mappedObjectCount += 1
        End If
        If partNumberField <> "" Then
            mappedObjectCount += 1
        End If
        If heightField <> "" Then
            mappedObjectCount += 1
        End If
        ' Returns 0 to 3, one for each non-empty mapped field.
        Return mappedObjectCount

    End Function

    ''' <summary>
    ''' Returns "" when there are no preset settings or the index is past the end of PackageNames.
    ''' </summary>
    Private Function GetPackageName(ByVal index As Integer) As String
        Dim PackageName As String = ""
        If Not mCompWizardSettings Is Nothing AndAlso Not mCompWizardSettings.PackageNames Is Nothing AndAlso mCompWizardSettings.PackageNames.Length > index Then
            PackageName = mCompWizardSettings.PackageNames(index)
        End If

        Return PackageName

    End Function

    ''' <summary>
    ''' Returns "" when there are no preset settings or the index is past the end of PartNumbers.
    ''' </summary>
    Private Function GetPartNumber(ByVal index As Integer) As String
        Dim PartNumber As String = ""
        If Not mCompWizardSettings Is Nothing AndAlso Not mCompWizardSettings.PartNumbers Is Nothing AndAlso mCompWizardSettings.PartNumbers.Length > index Then
            PartNumber = mCompWizardSettings.PartNumbers(index)
        End If

        Return PartNumber

    End Function


End Class
