' Collects part files, either loose or packed in zip archives, works out a package name and part
' number for each, and adds them to a component library. btnClickToStart_Click drives the batch,
' calling GetPartNumberAndPackageName for each listed file. That call extracts archives into one
' shared EXTRACT_ folder and takes names from preset arrays, mapped custom properties or the
' file-name pattern in txtPattern. Items still missing a value are either prompted for or ignored,
' and accepted ones go to wizForm.AddToLibrary and get CW_Name/CW_Number written back. Outcomes
' accumulate in mComponentsProcessed for the details dialog, and extraction folders are queued in
' DirectoriesToClean for CleanDirectories.
Imports EDMD
Imports swDocManger
Imports System.IO
Imports cwUserInputBox
Imports swCADFunc
Imports swCADFunc.clsSWFunc
Imports cwLanguage
Imports System.Xml.Serialization
Imports belbeLor
Imports DevComponents.DotNetBar
Imports cwDPIHelper
Imports cwOPTDEF
Imports cwOPTDEF.clsPathInfo.tProductPaths

Partial Public Class compWizForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Settings for one wizard run. Public fields plus an empty constructor let it be filled field
    ''' by field, and DeleteZip and Files are read later by CleanDirectories.
    ''' </summary>
    Public Class CompWizardSettings
        Public Files() As String
        Public CoOrds() As Byte
        Public PartNumbers() As String
        Public PackageNames() As String
        Public FilePattern As String
        Public PackageNameProp As String
        Public PartNumberProp As String
        Public HeightProp As String
        Public CopyFiles As Boolean
        Public Prompt As Boolean
        Public AutoStart As Boolean
        Public DeleteZip As Boolean
        ''' <summary>
        ''' Rebuilds PackageNames and PartNumbers as parallel arrays with one entry per .sldprt
        ''' inside each zip and one per other file, each named after its file without extension and
        ''' numbered "0". Example: Files {"a.zip" holding x.sldprt and y.sldprt, "b.sldprt"} gives
        ''' {x, y, b} and {"0","0","0"}. ReDim Preserve sizes both arrays to index+1, so older,
        ''' longer arrays end up truncated. If Files is Nothing or yields no entries, the arrays are
        ''' left untouched.
        ''' </summary>
        Public Sub GeneratePackageNamesAndPartNumbers()

            Dim index As Integer = 0
            If Me.Files IsNot Nothing Then
                For Each file As String In Me.Files
                    ' The ToUpper comparison makes the .zip test case-insensitive. A zip for which
                    ' GetFilesInZip returns Nothing contributes no entries.
                    If file.ToUpper.EndsWith(".ZIP") Then
                        Dim zipFiles() As String = Zip.GetFilesInZip(file, "*.sldprt")
                        If Not zipFiles Is Nothing Then
                            For Each fn As String In zipFiles
                                ReDim Preserve Me.PackageNames(index)
                                ReDim Preserve Me.PartNumbers(index)
                                Me.PackageNames(index) = Path.GetFileNameWithoutExtension(fn)
                                Me.PartNumbers(index) = "0"
                                index += 1
                            Next
                        End If
                    Else
                        ReDim Preserve Me.PackageNames(index)
                        ReDim Preserve Me.PartNumbers(index)
                        Me.PackageNames(index) = Path.GetFileNameWithoutExtension(file)
                        Me.PartNumbers(index) = "0"
                        index += 1
                    End If
                Next
            End If
        End Sub
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Copies each argument into its field. PackageNames, PartNumbers and HeightProp are left
        ''' unset here.
        ''' </summary>
        Public Sub New(ByVal Files() As String, ByVal Coords() As Byte, ByVal Filepattern As String, ByVal pkgProp As String, ByVal partNoProp As String, ByVal copyFiles As Boolean, ByVal prompt As Boolean, ByVal autoStart As Boolean, ByVal deleteZip As Boolean)
            Me.Files = Files
            Me.CoOrds = Coords
            Me.FilePattern = Filepattern
            Me.PackageNameProp = pkgProp
            Me.PartNumberProp = partNoProp
            Me.CopyFiles = copyFiles
            Me.Prompt = prompt
            Me.AutoStart = autoStart
            Me.DeleteZip = deleteZip
        End Sub

    End Class

    ''' <summary>
    ''' Returns the path the component should point at, which is the extracted copy for zip entries,
    ''' and fills packageName, partNumber and compHeight through ByRef. zipExtractDirectory and
    ''' index are carried across calls by the caller. Extraction therefore happens only on the first
    ''' call that finds the folder absent, and index tracks the position in the preset name arrays.
    ''' Precedence is a non-empty preset package name (early return), then mapped custom properties,
    ''' then file-name parsing for whatever is still empty. An empty pathName changes nothing and
    ''' leaves index unchanged.
    ''' </summary>
    Private Function GetPartNumberAndPackageName(ByVal pathName As String, ByVal fileName As String, ByRef packageName As String, ByRef partNumber As String, ByRef compHeight As String, ByRef zipExtractDirectory As String, ByRef index As Integer, Optional ByRef packageNameField As String = "", Optional ByRef partNumberField As String = "", Optional ByVal heightField As String = "") As String
        Dim fnamePackageName As String = ""
        Dim fnamePartNumber As String = ""
        Dim valueArray() As String = Nothing
        If pathName <> "" Then
            If pathName.ToUpper.EndsWith(".ZIP") Then
                If zipExtractDirectory = "" Then
                    ' Example: C:\parts\lib.zip gives C:\parts\EXTRACT_ followed by the current
                    ' tick count, a folder unique to this run.
                    zipExtractDirectory = Path.Combine(Path.GetDirectoryName(pathName), "EXTRACT_" & Now.Ticks.ToString)
                End If
                If Not Directory.Exists(zipExtractDirectory) Then
                    Directory.CreateDirectory(zipExtractDirectory)
                    Zip.ExtractZip(pathName, zipExtractDirectory, False, True)
                End If
                ' The entry is expected at the root of the extraction folder under its listed
                ' name.
                pathName = zipExtractDirectory & Path.DirectorySeparatorChar & fileName
                'ensure the file is not Read-Only
                If File.Exists(pathName) Then
                    ' The read-only flag is cleared because the file is modified later when
                    ' SetCustomProperties writes CW_Name and CW_Number into it.
                    File.SetAttributes(pathName, File.GetAttributes(pathName) And Not FileAttributes.ReadOnly)
                End If
            End If

            packageName = Me.GetPackageName(index)
            partNumber = Me.GetPartNumber(index)
            ' The index advances once per call, including for calls that return early, so preset
            ' entries stay aligned with list order.
            index = index + 1

            If Not packageName = "" Then
                ' Return the pathname to the file (the file may have been extracted from a zip file).
                Return pathName
            ElseIf chkUseMappings.Checked Then
                Me.GetPartNumberAndPackageNameFields(packageNameField, partNumberField, heightField)
                ' The returned values line up with the requested field order: 0 is package name, 1
                ' is part number, 2 is height. compHeight is only assigned on this path.
                valueArray = clsSWDocument.Instance.GetCustomPropertiesAsString(pathName, New String() {packageNameField, partNumberField, heightField}, "")
                packageName = valueArray(0)
                partNumber = valueArray(1)
                compHeight = valueArray(2)
            End If
            ' Parsing runs even after mappings were read, but it only fills fields that are still
            ' empty.
            If chkFileParse.Checked Then
                GetPartNumberAndPackageNameFromFilename(fileName, fnamePackageName, fnamePartNumber)
                If packageName = "" Then
                    packageName = fnamePackageName
                End If
                If partNumber = "" Then
                    partNumber = fnamePartNumber
                End If
            End If
        End If
        Return pathName
    End Function
    ''' <summary>
    ''' Parses fileName against txtPattern, where [Part Number] and [Package Name] mark values and
    ''' the literal text between them may contain * wildcards. It returns how many tokens it ordered
    ''' (0 to 2), a value the caller here ignores. The literal text before each token is located in
    ''' the name, and the previous token's value is the span between the end of the last literal and
    ''' the start of this one. Example: pattern "[Part Number]_[Package Name]" with
    ''' "1234_SOIC8.sldprt" gives part number "1234" and package name "SOIC8".
    ''' </summary>
    Private Function GetPartNumberAndPackageNameFromFilename(ByVal fileName As String, ByRef packageName As String, ByRef partNumber As String) As Integer
        Dim fieldArray As String = txtPattern.Text
        Dim fnameFragment As String = ""
        Dim fnameDelimiter1 As String = "[Part Number]"
        Dim fnameDelimiter2 As String = "[Package Name]"
        Dim numArray() As String = Nothing
        Dim indexStart As Integer = 0
        Dim delimitersFound As Integer = 0
        Dim delimiterLength As Integer = 0
        Dim wildCardLength As Integer = 0
        Dim tempWildCardIndex As Integer = 0
        Dim indexEnd As Integer = 0
        Dim firstWildCardIndex As Integer = 0
        Dim lastEndIndex As Integer = -1
        Dim previousDelimiter As String = ""

        Dim indexOfField1 As Integer = fieldArray.IndexOf(fnameDelimiter1)
        Dim indexOfField2 As Integer = fieldArray.IndexOf(fnameDelimiter2)
        ' Orders the tokens by their position in the pattern. A pattern holding only one token is
        ' picked up only when it is [Part Number] after position 0. Otherwise numArray stays
        ' Nothing and the function returns 0 with both outputs unchanged.
        If (indexOfField2 < indexOfField1) And (indexOfField2 > -1) Then
            ReDim Preserve numArray(0)
            numArray(0) = fnameDelimiter2
            If indexOfField1 > 0 Then
                ReDim Preserve numArray(1)
                numArray(1) = fnameDelimiter1
            End If
        ElseIf (indexOfField1 < indexOfField2) And (indexOfField1 > -1) Then
            ReDim Preserve numArray(0)
            numArray(0) = fnameDelimiter1
            If indexOfField2 > 0 Then
                ReDim Preserve numArray(1)
                numArray(1) = fnameDelimiter2
            End If
        Else
            If indexOfField1 > 0 Then
                ReDim Preserve numArray(0)
                numArray(0) = fnameDelimiter1
                If indexOfField2 > 0 Then
                    ReDim Preserve numArray(1)
                    numArray(1) = fnameDelimiter2
                End If
            End If
        End If

        If Not numArray Is Nothing Then
            delimitersFound = numArray.Length
            For Each dot As String In numArray
                ' Once a literal cannot be found (index -1), later tokens are skipped, though
                ' indexEnd still advances past them.
                If firstWildCardIndex > -1 Then
                    If dot = fnameDelimiter1 Then
                        indexStart = indexOfField1
                        delimiterLength = fnameDelimiter1.Length
                        ' The fragment is the pattern text between the end of the previous token
                        ' (indexEnd) and the start of this one. In the example, the first token
                        ' gives "" and the second gives "_".
                        fnameFragment = fieldArray.Substring(indexEnd, CType(indexOfField1 - indexEnd, Integer))
                    Else
                        indexStart = indexOfField2
                        delimiterLength = fnameDelimiter2.Length
                        fnameFragment = fieldArray.Substring(indexEnd, CType(indexOfField2 - indexEnd, Integer))
                    End If
                    If fnameFragment <> "" Then
                        ' Each *-separated piece is searched in order, starting from where the
                        ' previous piece matched. In the example, "_" is found at 4 and
                        ' wildCardLength becomes 1.
                        Dim pattern() As String = fnameFragment.Split("*")
                        wildCardLength = 0
                        tempWildCardIndex = 0
                        For Each square As String In pattern
                            'first wildcard is represented by firstWildCardIndex.
                            'subsequent indices represent partial matches.

                            firstWildCardIndex = fileName.IndexOf(square, firstWildCardIndex)
                            ' Keeps the first non-zero match position, which is where the literal
                            ' before the current token begins and so where the previous token's
                            ' value ends.
                            If tempWildCardIndex = 0 And firstWildCardIndex <> 0 Then
                                tempWildCardIndex = firstWildCardIndex
                            End If
                            If firstWildCardIndex = -1 Then
                                Exit For
                            End If
                            If square <> "" Then
                                wildCardLength = square.Length
                            End If
                        Next
                        'Find the required substring of the filename on the NEXT WILDCARD traversal.

                        If (lastEndIndex > -1 And firstWildCardIndex > lastEndIndex) Then
                            'Takes substring from previous start until first wildcard.
                            If previousDelimiter = fnameDelimiter2 Then
                                ' Takes the previous token's value between the end of the last
                                ' literal and the start of this one. In the example, Substring(0,
                                ' 4 - 0) gives "1234".
                                packageName = fileName.Substring(lastEndIndex, CType(tempWildCardIndex - lastEndIndex, Integer))
                            Else
                                partNumber = fileName.Substring(lastEndIndex, CType(tempWildCardIndex - lastEndIndex, Integer))
                            End If
                        End If

                        ' Moves the value start past the matched literal. In the example, 4 + 1 =
                        ' 5 is where [Package Name] begins in the name.
                        lastEndIndex = firstWildCardIndex + wildCardLength
                    Else
                        ' An empty fragment means the value starts at the beginning of the name.
                        lastEndIndex = 0
                    End If
                End If
                ' Calculate the end index from the start index of the current delimiter.
                indexEnd = indexStart + delimiterLength
                previousDelimiter = dot
            Next

            ' Handles the last token, whose value ends either where the trailing literal is found
            ' or at the end of the name without extension. In the example, the pattern ends with
            ' the token, so the end is 10 and Substring(5, 5) gives "SOIC8".
            If lastEndIndex > -1 Then
                If System.IO.Path.GetFileNameWithoutExtension(fileName).Length > lastEndIndex Then
                    If indexEnd <> fieldArray.Length Then

                        fnameFragment = fieldArray.Substring(indexEnd)

                        If fnameFragment <> "" Then
                            Dim pattern() As String = fnameFragment.Split("*")
                            For Each square As String In pattern
                                'first wildcard is represented by firstWildCardIndex.
                                'subsequent indices represent partial matches.

                                firstWildCardIndex = fileName.IndexOf(square, firstWildCardIndex)
                                If firstWildCardIndex = -1 Then Exit For
                            Next
                        End If
                    Else
                        'traverse to the end of the file name
                        firstWildCardIndex = System.IO.Path.GetFileNameWithoutExtension(fileName).Length
                    End If
                    If firstWildCardIndex < lastEndIndex Then
                        ' Trailing text of the pattern that the name lacks: the field keeps its value.
                    ElseIf previousDelimiter = fnameDelimiter2 Then
                        packageName = System.IO.Path.GetFileNameWithoutExtension(fileName).Substring(lastEndIndex, CType(firstWildCardIndex - lastEndIndex, Integer))
                    ElseIf previousDelimiter = fnameDelimiter1 Then
                        partNumber = System.IO.Path.GetFileNameWithoutExtension(fileName).Substring(lastEndIndex, CType(firstWildCardIndex - lastEndIndex, Integer))
                    End If
                End If
            End If
        End If
        Return delimitersFound

    End Function

#Region "add to library"

    ''' <summary>
    ''' Looks the component up through FindComponent by name, part number, height and CAD system.
    ''' Only when FindComponent sets geoCatToUse to non-zero does the user get the name dialog. OK
    ''' renames the component and updates it in that category, while Cancel returns Ignored. With
    ''' geoCatToUse at 0 the library is not touched and Ignored is returned.
    ''' </summary>
    Public Shared Function UpdateLibrary(ByVal comp As cwUDTDEF.clsComponent, ByVal cwlib As clsLibrary) As wizForm.ComponentCopyStatus
        Dim result As DialogResult
        Dim geoCatToUse As Integer = 0
        Dim componentStatus As wizForm.ComponentCopyStatus = wizForm.ComponentCopyStatus.Ignored
        Dim library As clsLibrary = cwlib

        Dim com As cwUDTDEF.clsBaseComponent = comp
        Dim fileName As String = com.Name
        Dim filePartNumber As String = com.PartNumber

        Dim height As Double

        Dim cadSystem As Byte = com.CADSystem
        Dim vaultID As String = ""
        Dim vaultFolderID As String = ""
        library.FindComponent(fileName, filePartNumber, comp.Height, cadSystem, geoCatToUse, height, vaultID, vaultFolderID)

        If geoCatToUse <> 0 Then

            Dim Form As New frmPackageName(com.CADPath, Path.GetFileName(com.CADPath), com.Name, com.PartNumber)

            result = Form.ShowDialog
            If result = Windows.Forms.DialogResult.OK Then
                com.Name = Form.PackageName
                com.PartNumber = Form.PartNumber
                componentStatus = wizForm.ComponentCopyStatus.Success
            Else
                componentStatus = wizForm.ComponentCopyStatus.Ignored

            End If
            If Not componentStatus = wizForm.ComponentCopyStatus.Ignored Then
                cwlib.UpdateComponent(geoCatToUse, comp, "", "", False)
            End If

        End If
        Return componentStatus

    End Function
    ''' <summary>
    ''' Prompts only when the package name or part number is empty, and Cancel returns Ignored
    ''' without adding anything. Otherwise it delegates to wizForm.AddToLibrary and passes the ByRef
    ''' choices straight through, so "apply to all" style answers persist across the caller's
    ''' successive calls.
    ''' </summary>
    Public Shared Function AddToLibrary(ByVal comp As cwUDTDEF.clsComponent, ByVal cwlib As clsLibrary, ByVal destPath As String, ByRef isDuplicate As Boolean, ByRef applyToAll As Boolean, ByRef overwriteComp As Boolean, ByRef applyToAllEmptyComp As Boolean, ByRef addEmptyComponents As Boolean) As wizForm.ComponentCopyStatus
        Dim form As New frmPackageName(comp.CADPath, Path.GetFileName(comp.CADPath), comp.Name, comp.PartNumber)

        Dim componentStatus As wizForm.ComponentCopyStatus = wizForm.ComponentCopyStatus.Success
        Dim com As cwUDTDEF.clsBaseComponent = comp
        If com.Name = "" Or com.PartNumber = "" Then
            If form.ShowDialog = Windows.Forms.DialogResult.OK Then
                com.Name = form.PackageName
                com.PartNumber = form.PartNumber
                componentStatus = wizForm.ComponentCopyStatus.Success
            Else
                componentStatus = wizForm.ComponentCopyStatus.Ignored
            End If
        End If
        If Not componentStatus = wizForm.ComponentCopyStatus.Ignored Then
            componentStatus = wizForm.AddToLibrary(comp, cwlib, destPath, isDuplicate, applyToAll, overwriteComp, applyToAllEmptyComp, addEmptyComponents)
        End If
        Return componentStatus
    End Function

#End Region

#Region "set custom properties"

    ''' <summary>
    ''' Writes the two values to the fixed properties CW_Name and CW_Number, paired by array
    ''' position, and returns whatever clsSWDocument reports.
    ''' </summary>
    Private Function SetCustomProperties(ByVal fileName As String, ByVal packageName As String, ByVal partNumber As String) As Integer
        Dim propertyArray() As String = {"CW_Name", "CW_Number"}
        Dim valueArray() As String = {packageName, partNumber}
        Return clsSWDocument.Instance.SetCustomProperties(fileName, propertyArray, valueArray)
    End Function

#End Region

#Region "Remove suffix"
    ''' <summary>
    ''' Strips the text after the last dot. InStrRev is 1-based, so "pkg.v2.sldprt" gives 7 and
    ''' Left(…, 6) gives "pkg.v2". A string without a dot is returned unchanged.
    ''' </summary>
    Private Function RemoveSuffix(ByVal StringIn As String) As String
        'find last . character
        Dim suffixIndex As Integer = InStrRev(StringIn, ".")
        If suffixIndex > 0 Then
            Return Strings.Left(StringIn, suffixIndex - 1)
        End If
        Return StringIn
    End Function
#End Region
#Region "file browse and navigation"
    ''' <summary>
    ''' Runs the batch over lvToAdd. For each item it resolves the path, names and height, prompts
    ''' or ignores when a value the pattern or a mapping expects is missing, and adds accepted items
    ''' to the library. It tallies added, failed and duplicate counts in the labels and records each
    ''' outcome in mComponentsProcessed.
    ''' </summary>
    Private Sub btnClickToStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClickToStart.Click
        Dim partNumber As String = ""
        Dim packageName As String = ""
        Dim zipExtractDirectory As String = ""
        Dim sProgress1 As String = Me.sProgress1
        Dim sProgress2 As String = Me.sProgress2
        Dim comp As cwUDTDEF.clsComponent = Nothing
        Dim componentStatus As wizForm.ComponentCopyStatus = wizForm.ComponentCopyStatus.Success
        Dim library As clsLibrary = CType(clsLibrary.CreateInstance(clsLocalOptions.Instance.DatabasePath, True), clsLibrary)
        Dim overwriteComp As Boolean = False
        Dim applyToAll As Boolean = False
        Dim applyToAllEmptyComp As Boolean = False
        Dim addEmptyComponents As Boolean = False
        Dim geoCatToUse As Boolean = False
        Dim nameArraySubscript As Integer = 0
        Dim partNumberField As String = ""
        Dim packageNameField As String = ""
        Dim heightField As String = ""
        Dim compHeight As String = ""
        Dim startTime As DateTime = Now
        Dim endTime As DateTime = Nothing
        Dim timeRemaining As TimeSpan
        Dim elapsedTimeSinceStart As TimeSpan
        Dim dest As String = ""
        lblCopyingFiles.Text = sCopyingFiles2
        lblADdedCount.Text = "0"
        lblFailedCount.Text = "0"
        lblDupCount.Text = "0"
        pbCopy.Value = 0
        ' dest stays "" unless files are copied into the library or one of the two integration
        ' modes is active.
        If rdCopyLibrary.Checked Or clsOptions.Instance.IsSwXDotWorks Or clsOptions.Instance.Is3DEXPConnector Then
            dest = clsLocalOptions.Instance.ComponentPath
        End If


        ' The buttons are disabled because Application.DoEvents in the loop keeps processing
        ' clicks, which could otherwise start a second run or navigate away mid-batch.
        btnClickToStart.Enabled = False

        btnNext.Enabled = False
        btnPrevious.Enabled = False
        btnDetails.Enabled = False

        If Not lvToAdd.Items Is Nothing Then
            If Me.mComponentsProcessed IsNot Nothing Then
                Me.mComponentsProcessed.Clear()
            End If
            ' The result table is rebuilt every run, keyed by component with its status as the
            ' value. The details dialog reads it.
            Me.mComponentsProcessed = New Hashtable(lvToAdd.Items.Count)
            Me.pbCopy.Maximum = lvToAdd.Items.Count

            clsSWFunc.Instance().GetSW3DExperienceState()

            clsSWFunc.Instance().GetComponentTableName()

            For Each i As ListViewItem In lvToAdd.Items

                ' Per-item values are reset so names from the previous file do not carry over.
                componentStatus = wizForm.ComponentCopyStatus.Success
                packageName = ""
                partNumber = ""

                lblProgress1.Text = sProgress1.Replace("%1", i.Text)
                lblProgress1.Visible = True
                ' endTime is set only after the first item finishes, so the estimate starts on the
                ' second item, when pbCopy.Value is at least 1. Estimated total is elapsed × items
                ' ÷ done. Example: 30 s for 2 of 10 items gives 150 s, so 120 s remain.
                If endTime <> Nothing Then
                    elapsedTimeSinceStart = CType(endTime - startTime, TimeSpan)
                    timeRemaining = New TimeSpan((elapsedTimeSinceStart.Ticks * pbCopy.Maximum) / pbCopy.Value)
                    Me.lblProgress2.Text = sProgress2.Replace("%1", wizForm.GetTimespanString(timeRemaining - elapsedTimeSinceStart).ToString)

                    Me.lblProgress2.Visible = True

                End If

                comp = New cwUDTDEF.clsComponent
                ' nameArraySubscript and zipExtractDirectory are passed by reference so that
                ' preset-name position and the shared extraction folder persist across items.
                comp.CADPath = GetPartNumberAndPackageName(i.Tag, i.Text, packageName, partNumber, compHeight, zipExtractDirectory, _
                       nameArraySubscript, packageNameField, partNumberField, heightField)
                comp.Name = packageName
                comp.PartNumber = partNumber


                comp.Orientation = Me.GetOrientationFromFilename(i.Text)
                ' Height comes only from the mapped property. Anything non-numeric, including an
                ' empty string, becomes 0.
                If IsNumeric(compHeight) Then
                    comp.Height = Double.Parse(compHeight)
                Else
                    comp.Height = 0
                End If

                ' A value counts as missing when it is empty while the pattern names that token,
                ' with or without brackets, or a mapping field for it is set. Example: pattern
                ' "[Package Name]" parses nothing, so packageName stays "" and the item goes to
                ' the prompt.
                If (packageName = "" And (Me.txtPattern.Text.Contains("[Package Name]") Or packageNameField <> "")) Or _
                    (partNumber = "" And (Me.txtPattern.Text.Contains("[Part Number]") Or partNumberField <> "")) Or _
                    (packageName = "" And (Me.txtPattern.Text.Contains("Package Name") Or packageNameField <> "")) Or _
                    (partNumber = "" And (Me.txtPattern.Text.Contains("Part Number") Or partNumberField <> "")) Then
                    If rdoPrompt.Checked Then
                        ' When the pattern is just one token, the dialog is prefilled with the
                        ' whole file name minus its extension.
                        If txtPattern.Text = "[Package Name]" Then
                            packageName = Me.RemoveSuffix(i.Text)
                        ElseIf txtPattern.Text = "[Part Number]" Then
                            partNumber = Me.RemoveSuffix(i.Text)
                        End If

                        Dim Form As New frmPackageName(comp.CADPath, i.Text, packageName, partNumber)

                        Dim formResult As DialogResult = Form.ShowDialog
                        If formResult = Windows.Forms.DialogResult.OK Then
                            packageName = Form.PackageName
                            partNumber = Form.PartNumber
                            comp.Name = packageName
                            comp.PartNumber = partNumber
                            componentStatus = wizForm.ComponentCopyStatus.Success
                        Else
                            componentStatus = wizForm.ComponentCopyStatus.Ignored

                        End If

                    Else
                        ' Without prompt mode, an item missing a value is skipped and counted as
                        ' failed.
                        componentStatus = wizForm.ComponentCopyStatus.Ignored
                    End If

                End If
                If Not componentStatus = wizForm.ComponentCopyStatus.Ignored Then
                    ' geoCatToUse is passed as the by-reference duplicate flag, and it is read and
                    ' reset just below.
                    componentStatus = wizForm.AddToLibrary(comp, library, dest, geoCatToUse, applyToAll, overwriteComp, applyToAllEmptyComp, addEmptyComponents)
                End If

                If componentStatus = wizForm.ComponentCopyStatus.Success Then
                    ' Only successful items have CW_Name/CW_Number written. For zip entries,
                    ' CADPath points at the extracted copy.
                    SetCustomProperties(comp.CADPath, comp.Name, comp.PartNumber)


                    ' The labels themselves are the running counters, parsed and rewritten each
                    ' time.
                    lblADdedCount.Text = (CInt(Me.lblADdedCount.Text) + 1).ToString
                Else
                    lblFailedCount.Text = (CInt(Me.lblFailedCount.Text) + 1).ToString
                End If
                If geoCatToUse Then
                    lblDupCount.Text = (CInt(Me.lblDupCount.Text) + 1).ToString
                    geoCatToUse = False

                End If
                ' Each key is a freshly created component, so Add never meets a duplicate key.
                Me.mComponentsProcessed.Add(comp, componentStatus)

                pbCopy.Value += 1
                endTime = Now
                Application.DoEvents()

            Next
            lblCopyingFiles.Text = sProgressFinished
            ' The shared extraction folder is queued once per run. The array grows by one, for
            ' example from length 2 to 3 with the new entry at index 2.
            If Not zipExtractDirectory = "" Then
                If Me.DirectoriesToClean Is Nothing Then
                    ReDim Preserve DirectoriesToClean(0)
                Else
                    ReDim Preserve DirectoriesToClean(DirectoriesToClean.Length)
                End If
                DirectoriesToClean(DirectoriesToClean.Length - 1) = zipExtractDirectory
            End If

        End If
        ' Only Details and Next are re-enabled, so Start and Previous stay disabled after a run.
        Me.btnDetails.Enabled = True
        Me.btnNext.Enabled = True


    End Sub


#End Region

#Region "directory clean up"
    ''' <summary>
    ''' Widens pnlSide to the widest item text plus 10 pixels and never narrows it. Every item is
    ''' measured with the font of item 1, so the list needs at least two items.
    ''' </summary>
    Private Sub ResizeSidebar()
        Dim maxWidth As Integer = 0
        Dim currWidth As Integer = 0

        For Each i As ListViewItem In lvSubHeadings.Items
            currWidth = System.Windows.Forms.TextRenderer.MeasureText(i.Text, lvSubHeadings.Items(1).Font).Width
            If maxWidth < currWidth Then
                maxWidth = currWidth
            End If
        Next

        If pnlSide.Width < (maxWidth + 10) Then
            pnlSide.Width = maxWidth + 10
        End If
    End Sub

    ''' <summary>
    ''' Extraction folders are deleted only when parts were copied into the library and only if
    ''' their path holds a separator followed by "EXTRACT_". Source zips are deleted only when
    ''' DeleteZip is set, whatever the copy mode. A second failure after clearing read-only flags
    ''' is not caught.
    ''' </summary>
    Public Sub CleanDirectories()
        If Not Me.DirectoriesToClean Is Nothing Then
            For Each path As String In DirectoriesToClean
                If path.Contains(IO.Path.DirectorySeparatorChar & "EXTRACT_") And rdCopyLibrary.Checked Then
                    If Directory.Exists(path) Then
                        Try
                            Directory.Delete(path, True)
                        Catch ex As Exception
                            ' The retry clears read-only flags first. SetWritable only reaches
                            ' files directly inside the folder, not those in subfolders.
                            SetWritable(path)
                            Directory.Delete(path, True)
                        End Try
                    End If
                End If
            Next
        End If

        'delete the source zip if required
        If Me.mCompWizardSettings IsNot Nothing AndAlso mCompWizardSettings.DeleteZip AndAlso Me.mCompWizardSettings.Files IsNot Nothing Then
            ' The archives deleted come from the settings' Files list, not from the items
            ' processed in the batch.
            For Each path As String In Me.mCompWizardSettings.Files
                If File.Exists(path) Then
                    If path.ToUpper.EndsWith(".ZIP") Then
                        Try
                            File.Delete(path)
                        Catch ex As Exception
                            SetWritable(path)

                            File.Delete(path)
                        End Try
                    End If
                End If
            Next
        End If
    End Sub
    'Marks a specified file or all files if a directory was passed in, as writable.


    Private Sub SetWritable(ByVal path As String)
        ' Directory.GetFiles is called without a search option, so only top-level files are
        ' covered. Each file's failure is swallowed so one locked file does not stop the rest. A
        ' path that is neither a file nor a folder does nothing.
        Dim paths() As String = Nothing
        If File.Exists(path) Then
            ReDim Preserve paths(0)
            paths(0) = path
        ElseIf Directory.Exists(path) Then
            paths = Directory.GetFiles(path)
        End If
        If Not paths Is Nothing Then
            For Each zipFilePath As String In paths
                Try

                    File.SetAttributes(zipFilePath, File.GetAttributes(zipFilePath) And Not FileAttributes.ReadOnly)
                Catch ex As Exception

                End Try

            Next

        End If
    End Sub
#End Region

    ''' <summary>
    ''' Shows the recorded outcomes in frmCopyResults, which can add components there. Those are
    ''' moved from failed to added. Example: 5 added and 3 failed, with 2 added in the dialog,
    ''' become 7 and 1.
    ''' </summary>
    Private Sub btnDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetails.Click
        Dim path As String = ""
        If Me.rdCopyLibrary.Checked Then
            path = clsOptions.Instance.ComponentPath
        End If
        Dim form As New frmCopyResults(Me.mComponentsProcessed, clsLibrary.Instance, "", clsOptions.Instance.ComponentPath, True, False)
        form.ShowDialog()

        If form.componentsAdded > 0 Then
            Me.lblADdedCount.Text = (Integer.Parse(lblADdedCount.Text) + form.componentsAdded).ToString
            Me.lblFailedCount.Text = (Integer.Parse(lblFailedCount.Text) - form.componentsAdded).ToString
        End If


    End Sub


    ''' <summary>
    ''' Refreshes the file list when Enter is pressed.
    ''' </summary>
    Private Sub txtFolder_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            UpdateFileList()
        End If

    End Sub

    Private Sub chkSubfolders_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSubfolders.CheckedChanged
        UpdateFileList()
    End Sub

    ''' <summary>
    ''' Double-clicking a single zip drills into it. The zip is added to the crumb bar and the list
    ''' is replaced with the parts found inside, located through the full path in Tag. Any other
    ''' selection behaves like the add-single button.
    ''' </summary>
    Private Sub lvSWFiles_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvSWFiles.DoubleClick
        If Not lvSWFiles.SelectedItems Is Nothing Then
            If lvSWFiles.SelectedItems.Count = 1 And lvSWFiles.SelectedItems(0).Text.ToUpper.EndsWith(".ZIP") Then
                Dim itm As ListViewItem = lvSWFiles.SelectedItems(0)
                Me.cbFolder.AddToCrumbBar(itm.Text.ToString)
                lvSWFiles.Items.Clear()
                Dim newList As ListViewItem() = GetSWItemsFromZip(itm.Tag.ToString, False)

                If Not newList Is Nothing Then
                    lvSWFiles.Items.AddRange(newList)
                End If
            Else
                btnAddSingle_Click(sender, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the file list for the newly selected crumb.
    ''' </summary>
    Private Sub cbFolder_SelectionChanged(sender As Object, e As DevComponents.DotNetBar.CrumbBarSelectionEventArgs) Handles cbFolder.SelectionChanged
        UpdateFileList()
    End Sub

End Class
