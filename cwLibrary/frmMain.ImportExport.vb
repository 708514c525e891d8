Imports DevComponents.DotNetBar

Partial Public Class frmMain
    Inherits Office2007Form

#Region "Global Variables"

    ''' <summary>
    ''' In an import row, standard property columns start at index 15 and custom properties at index
    ''' 20, each one index later in the IsSwXDotWorks and Is3DEXPConnector modes. Index 15 supplies
    ''' the extra value passed to AddComponentAsText in those two modes.
    ''' </summary>
    Private Const COMPONENTS_TABLE_MIN_COLUMNS As Integer = 15
    Private Const COMPONENTS_TABLE_MAX_COLUMNS As Integer = 20

#End Region

#Region "Imports and Exports"
    'This section contains the code for selecting a CSV file and then looping through
    'each row of the selected CSV file, verifying if the record is already in the library.
    ''' <summary>
    ''' Import parts to the database from a file
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ImportFromFile() As Boolean
        ' Reads a delimited file one line at a time and adds each component not already in the
        ' library. The field count of each line decides how its columns are mapped. Returns True
        ' after showing the summary. Returns False on cancel, on error, when the user stops, or
        ' when the two special modes add nothing.
        Dim ADDED As Boolean
        Dim NewRecs As Long = 0
        Dim ExistingRecs As Long = 0
        Dim TotalRecs As Long = 0
        Dim FoundCompID As Integer
        Dim FoundValue As Double
        Dim ExtraInfo As List(Of KeyValuePair(Of Integer, String)) = Nothing
        Dim CompProperties As List(Of KeyValuePair(Of Integer, String)) = Nothing
        Dim OpenFileDialog2 As New OpenFileDialog
        OpenFileDialog2.Title = cwLanguage.clsLanguage.langStr(348)
        OpenFileDialog2.Filter = cwLanguage.clsLanguage.langStr(1088) & " (*.csv)|*.csv|" &
                             cwLanguage.clsLanguage.langStr(1089) & " (*.csv)|*.csv|" &
                             cwLanguage.clsLanguage.langStr(1088) & " (*.txt)|*.txt|" &
                             cwLanguage.clsLanguage.langStr(1090) & " (*.txt) |*.txt|" &
                             cwLanguage.clsLanguage.langStr(1393) & " (*.xrf) |*.xrf"   ' e-CAD files"
        OpenFileDialog2.InitialDirectory = cwOPTDEF.clsOptions.Instance.LastCustomFolder
        Try
            If OpenFileDialog2.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim FileName As String = OpenFileDialog2.FileName
                ' The folder is remembered as soon as a file is chosen, before any line is read.
                cwOPTDEF.clsOptions.Instance.LastCustomFolder = objDatabase.PathOnly(FileName)
                If FileName <> "" Then
                    Me.Cursor = Cursors.WaitCursor
                    Dim FilterIndex As Integer = OpenFileDialog2.FilterIndex
                    Dim DefaultDelimiter As String
                    ' FilterIndex is 1-based and follows the order of the Filter entries above.
                    ' Entries 1 and 3 split on commas, 2 on tabs, 4 on the configured
                    ' FieldDelimiter and 5 (the .xrf entry) on "=". Reordering the filter list
                    ' changes which delimiter each entry gets.
                    Select Case (FilterIndex)
                        Case 1
                            DefaultDelimiter = ","
                        Case 2
                            DefaultDelimiter = vbTab
                        Case 3
                            DefaultDelimiter = ","
                        Case 4
                            DefaultDelimiter = cwOPTDEF.clsOptions.Instance.FieldDelimiter
                        Case Else
                            DefaultDelimiter = "="
                    End Select
                    Dim objFile As New IO.StreamReader(FileName)
                    Dim FileLine As String
                    Dim Fields() As String
                    Dim Fields2() As String
                    Dim splitFile As String
                    Dim Num_Fields As Integer
                    Dim PartNum As String
                    Dim Path As String
                    Dim shortName As String
                    Dim ConfigName As String
                    Dim compType As String
                    Try
                        ' DoEvents runs only here, before the loop, so the form can repaint after
                        ' the dialog closes. Nothing pumps messages inside the loop.
                        System.Windows.Forms.Application.DoEvents()
                        ' Each line is handled on its own, and nothing here rolls back. Rows
                        ' already stored stay stored if a later line throws or the user stops at
                        ' an unsupported field count. TotalRecs counts every line read, including
                        ' unsupported ones the user chose to skip.
                        While objFile.EndOfStream = False
                            'Read line of data from text file
                            FileLine = objFile.ReadLine
                            'Separate data based on pre-defined delimiter
                            Fields = Split(FileLine, DefaultDelimiter)
                            ' This shows NewRecs + 1, the number of the next new record, not the
                            ' number of the line being read.
                            Me.lblFeedback.Text = cwLanguage.clsLanguage.langStr(349, CStr(NewRecs + 1))
                            'get number of fields that were in the line that was just read in
                            Num_Fields = UBound(Fields)
                            ' Two fields, as in an .xrf line "NAME=path|config". The first field
                            ' is upper-cased and used as both name and part number. The second
                            ' field may carry a configuration after "|".
                            If Num_Fields = 1 Then
                                'only 2 fields were found
                                splitFile = Fields(0).ToUpper
                                Fields2 = Split(Fields(1), "|")
                                Select Case UBound(Fields2)
                                    Case 0
                                        'only a path to the file is given
                                        Path = objDatabase.PathOnly(Fields2(0))
                                        shortName = objDatabase.NameOnly(Fields2(0))
                                        PartNum = splitFile
                                        ConfigName = ""
                                    Case 1
                                        'path and config data is given
                                        Path = objDatabase.PathOnly(Fields2(0))
                                        shortName = objDatabase.NameOnly(Fields2(0))
                                        PartNum = splitFile
                                        ConfigName = Fields2(1)
                                    Case Else
                                        'Weird data is given, treat it as just a path
                                        Path = objDatabase.PathOnly(Fields2(0))
                                        shortName = objDatabase.NameOnly(Fields2(0))
                                        PartNum = splitFile
                                        ConfigName = ""
                                End Select
                                ' When the second field has no file name, the file is taken to be
                                ' the upper-cased name plus CADPartExt.
                                If shortName = "" Then
                                    'only a name is given, assume name and file are the same
                                    shortName = splitFile & cwOPTDEF.clsOptions.Instance.CADPartExt
                                End If
                                ' InStr with CompareMethod.Text ignores case and matches anywhere
                                ' in the name, so the extension is appended only when it appears
                                ' nowhere in it.
                                If InStr(shortName, cwOPTDEF.clsOptions.Instance.CADPartExt, CompareMethod.Text) = 0 Then
                                    'extension to file name was not supplied, assume part file
                                    shortName = shortName & cwOPTDEF.clsOptions.Instance.CADPartExt
                                End If
                                If Path = "" Then
                                    ' no path is included in the file, will assume the PATH does not include the component
                                    Path = ""
                                End If

                                If IsNumeric(Mid(Fields(0), 1, 1)) Then
                                    compType = "N"
                                Else
                                    compType = Mid(Fields(0), 1, 1)
                                End If
                                Dim ccType As String = "1"

                                'find out if first record is already in table / not added
                                If objDatabase.FindComponent(splitFile, PartNum, "0", CStr(CADSystem.THIRDPARTY), FoundCompID, FoundValue, "", "", 0) = False Then
                                    'first record is not in table, add into database
                                    ADDED = objDatabase.AddComponentAsText(False, splitFile, PartNum, Path, shortName, ConfigName, "0", cwOPTDEF.clsOptions.Instance.Orientation.ToString,
                                                         compType, CInt(Component_Type.Part), CInt(CADSystem.THIRDPARTY),
                                                         0, 0, 0, 0, 0, "", "")
                                    ' In this branch and the next four, NewRecs counts every
                                    ' insert attempt. Only the 14-field and longer branches count
                                    ' a row only when AddComponentAsText returns True.
                                    NewRecs = NewRecs + 1
                                Else
                                    'record is already in database
                                    ExistingRecs = ExistingRecs + 1
                                End If
                            ElseIf Num_Fields = 4 Then
                                'path and file are also defined when 4 fields are given
                                If IsNumeric(Mid(Fields(0), 1, 1)) Then
                                    compType = "N"
                                Else
                                    compType = Mid(Fields(0), 1, 1)
                                End If
                                ' The slot that the two-field branch fills with the configured
                                ' orientation gets "1" here, and the CAD system is passed as 0. No
                                ' orientation column is read from the file.
                                Dim ccType As String = "1"
                                'find out if record is already in table / not added
                                If objDatabase.FindComponent(Fields(0), Fields(0), Fields(4), "0", FoundCompID, FoundValue, "", "", 0) = False Then
                                    'record is not in table, add it
                                    ADDED = objDatabase.AddComponentAsText(False, Fields(0), Fields(0), Fields(1), Fields(2),
                                                         Fields(3), Fields(4), ccType, compType, CInt(Component_Type.Part),
                                                         0, 0, 0, 0, 0, 0, "", "")
                                    NewRecs = NewRecs + 1
                                Else
                                    'record is already in database
                                    ExistingRecs = ExistingRecs + 1
                                End If
                            ElseIf Num_Fields = 5 Then
                                'path and file name are also defined when 5 fields are given
                                If IsNumeric(Mid(Fields(0), 1, 1)) Then
                                    compType = "N"
                                Else
                                    compType = Mid(Fields(0), 1, 1)
                                End If

                                'find out if record is already in table / not added
                                If objDatabase.FindComponent(Fields(0), Fields(0), Fields(4), "0", FoundCompID, FoundValue, "", "", 0) = False Then
                                    'record is not in table so add it
                                    ADDED = objDatabase.AddComponentAsText(False, Fields(0), Fields(0), Fields(1), Fields(2),
                                                         Fields(3), Fields(4), Fields(5), compType, CInt(Component_Type.Part),
                                                         0, 0, 0, 0, 0, 0, "", "")
                                    NewRecs = NewRecs + 1
                                Else
                                    'record is already in database
                                    ExistingRecs = ExistingRecs + 1
                                End If
                            ElseIf Num_Fields = 9 Then
                                'find out if record is already in table / not added
                                If objDatabase.FindComponent(Fields(0), Fields(1), Fields(5),
                                                   Fields(9), FoundCompID, FoundValue, "", "", 0) = False Then
                                    'component does not existings, add it to library
                                    Dim ADDEDCADSystem As Integer = 0
                                    Dim ADDEDType As Integer = 0
                                    'TryParse is needed to prevent crash when file is empty
                                    Int32.TryParse(Fields(8), ADDEDType)
                                    ' The duplicate check above compares the raw text of
                                    ' Fields(9), while the stored CAD system is the parsed value.
                                    Int32.TryParse(Fields(9), ADDEDCADSystem)
                                    ADDED = objDatabase.AddComponentAsText(False, Fields(0), Fields(1), Fields(2), Fields(3),
                                                         Fields(4), Fields(5), Fields(6), Fields(7), ADDEDType,
                                                         ADDEDCADSystem, 0, 0, 0, 0, 0, "", "")
                                    'increment number of records added
                                    NewRecs = NewRecs + 1
                                Else
                                    'record is already in database
                                    ExistingRecs = ExistingRecs + 1
                                End If
                            ElseIf Num_Fields = 12 Then
                                'find out if record is already in table / not added
                                If objDatabase.FindComponent(Fields(0), Fields(1), Fields(5), Fields(9), FoundCompID,
                                                        FoundValue, "", "", 0) = False Then
                                    'record does not exist in library, add it
                                    Dim ADDEDCADSystem As Integer = 0
                                    Dim ADDEDType As Integer = 0
                                    Dim ADDEDWidth As Double = 0
                                    Dim ADDEDDepth As Double = 0
                                    Dim ADDEDHeight As Double = 0
                                    'TryParse is needed to prevent crash when file is empty
                                    Int32.TryParse(Fields(8), ADDEDType)
                                    Int32.TryParse(Fields(9), ADDEDCADSystem)
                                    Double.TryParse(Fields(10), ADDEDWidth)
                                    Double.TryParse(Fields(11), ADDEDDepth)
                                    Double.TryParse(Fields(12), ADDEDHeight)
                                    ADDED = objDatabase.AddComponentAsText(False, Fields(0), Fields(1), Fields(2), Fields(3),
                                                         Fields(4), Fields(5), Fields(6), Fields(7), ADDEDType,
                                                         ADDEDCADSystem, ADDEDWidth, ADDEDDepth, ADDEDHeight, 0, 0, "", "")
                                    'increment number of records added
                                    NewRecs = NewRecs + 1
                                Else
                                    'record is already in database
                                    ExistingRecs = ExistingRecs + 1
                                End If

                            ElseIf Num_Fields = 13 Then
                                'find out if record is already in table / not added
                                If objDatabase.FindComponent(Fields(0), Fields(1), Fields(5), Fields(9), FoundCompID,
                                                        FoundValue, "", "", 0) = False Then
                                    'record does not exist in library, add it
                                    Dim ADDEDCADSystem As Integer = 0
                                    Dim ADDEDType As Integer = 0
                                    Dim ADDEDWidth As Double = 0
                                    Dim ADDEDDepth As Double = 0
                                    Dim ADDEDHeight As Double = 0
                                    Dim ADDEDCost As Double = 0
                                    'TryParse is needed to prevent crash when file is empty
                                    Int32.TryParse(Fields(8), ADDEDType)
                                    Int32.TryParse(Fields(9), ADDEDCADSystem)
                                    Double.TryParse(Fields(10), ADDEDWidth)
                                    Double.TryParse(Fields(11), ADDEDDepth)
                                    Double.TryParse(Fields(12), ADDEDHeight)
                                    Double.TryParse(Fields(13), ADDEDCost)
                                    ADDED = objDatabase.AddComponentAsText(False, Fields(0), Fields(1), Fields(2), Fields(3),
                                                         Fields(4), Fields(5), Fields(6), Fields(7), ADDEDType,
                                                         ADDEDCADSystem, ADDEDWidth, ADDEDDepth, ADDEDHeight, 0, ADDEDCost, "", "")
                                    'increment number of records added
                                    NewRecs = NewRecs + 1
                                Else
                                    'record is already in database
                                    ExistingRecs = ExistingRecs + 1
                                End If

                            ElseIf Num_Fields = 14 Then
                                'find out if record is already in table / not added
                                If objDatabase.FindComponent(Fields(0), Fields(1), Fields(5), Fields(9),
                                                        FoundCompID, FoundValue, "", "", 0) = False Then

                                    'record does not exist in library, add it
                                    Dim ADDEDCADSystem As Integer = 0
                                    Dim ADDEDType As Integer = 0
                                    Dim ADDEDWidth As Double = 0
                                    Dim ADDEDDepth As Double = 0
                                    Dim ADDEDHeight As Double = 0
                                    Dim ADDEDCost As Double = 0
                                    Dim ADDEDchar1 As String = ""
                                    'TryParse is needed to prevent crash when file is empty
                                    Int32.TryParse(Fields(8), ADDEDType)
                                    Int32.TryParse(Fields(9), ADDEDCADSystem)
                                    Double.TryParse(Fields(10), ADDEDWidth)
                                    Double.TryParse(Fields(11), ADDEDDepth)
                                    Double.TryParse(Fields(12), ADDEDHeight)
                                    Double.TryParse(Fields(13), ADDEDCost)
                                    ADDEDchar1 = Fields(14)
                                    ADDED = objDatabase.AddComponentAsText(False, Fields(0), Fields(1), Fields(2), Fields(3),
                                                         Fields(4), Fields(5), Fields(6), Fields(7), ADDEDType,
                                                         ADDEDCADSystem, ADDEDWidth, ADDEDDepth, ADDEDHeight, 0, ADDEDCost,
                                                         ADDEDchar1, "")
                                    'increment number of records added
                                    If ADDED = True Then NewRecs = NewRecs + 1

                                Else
                                    'record is already in database
                                    ExistingRecs = ExistingRecs + 1
                                End If
                            ElseIf Num_Fields >= COMPONENTS_TABLE_MIN_COLUMNS Then
                                'find out if record is already in table / not added
                                If objDatabase.FindComponent(Fields(0), Fields(1), Fields(5), Fields(9), FoundCompID,
                                                        FoundValue, "", "", 0) = False Then
                                    'record does not exist in library, add it
                                    Dim ADDEDCADSystem As Integer = 0
                                    Dim ADDEDType As Integer = 0
                                    Dim ADDEDWidth As Double = 0
                                    Dim ADDEDDepth As Double = 0
                                    Dim ADDEDHeight As Double = 0
                                    Dim ADDEDCost As Double = 0
                                    'TryParse is needed to prevent crash when file is empty
                                    Int32.TryParse(Fields(8), ADDEDType)
                                    Int32.TryParse(Fields(9), ADDEDCADSystem)
                                    Double.TryParse(Fields(10), ADDEDWidth)
                                    Double.TryParse(Fields(11), ADDEDDepth)
                                    Double.TryParse(Fields(12), ADDEDHeight)
                                    Double.TryParse(Fields(13), ADDEDCost)
                                    If cwOPTDEF.clsOptions.Instance.IsSwXDotWorks Then
                                        ADDED = False
                                        ' Index COMPONENTS_TABLE_MIN_COLUMNS always exists here,
                                        ' because this branch requires a UBound of at least that
                                        ' value. In this mode a row with a blank value at that
                                        ' index is not added.
                                        If Not String.IsNullOrEmpty(Fields(COMPONENTS_TABLE_MIN_COLUMNS).Trim) Then
                                            ADDED = objDatabase.AddComponentAsText(False, Fields(0), Fields(1), Fields(2), Fields(3),
                                                         Fields(4), Fields(5), Fields(6), Fields(7), ADDEDType,
                                                         ADDEDCADSystem, ADDEDWidth, ADDEDDepth, ADDEDHeight, 0, ADDEDCost,
                                                                                    Fields(14), Fields(COMPONENTS_TABLE_MIN_COLUMNS))
                                        End If
                                    ElseIf cwOPTDEF.clsOptions.Instance.Is3DEXPConnector Then
                                        ADDED = objDatabase.AddComponentAsText(False, Fields(0), Fields(1), Fields(2), Fields(3),
                                             Fields(4), Fields(5), Fields(6), Fields(7), ADDEDType,
                                             ADDEDCADSystem, ADDEDWidth, ADDEDDepth, ADDEDHeight, 0, ADDEDCost,
                                                                    Fields(14), Fields(COMPONENTS_TABLE_MIN_COLUMNS))

                                    Else
                                        ADDED = objDatabase.AddComponentAsText(False, Fields(0), Fields(1), Fields(2), Fields(3),
                                                                                Fields(4), Fields(5), Fields(6), Fields(7), ADDEDType,
                                                         ADDEDCADSystem, ADDEDWidth, ADDEDDepth, ADDEDHeight, 0, ADDEDCost,
                                                                                Fields(14), "")
                                    End If
                                    'increment number of records added
                                    If ADDED = True Then NewRecs = NewRecs + 1

                                    'Add properties

                                    'Get the properties that are included in the import file and add them to the properties list for this component.
                                    Dim iPropertyNumber As Integer = UBound(Fields)
                                    Dim iColumnOffset As Integer = 0
                                    If cwOPTDEF.clsOptions.Instance.IsSwXDotWorks Or cwOPTDEF.clsOptions.Instance.Is3DEXPConnector Then iColumnOffset = 1
                                    Dim PropertiesListFromFile As New ArrayList

                                    CompProperties = objDatabase.GetAllProperties()
                                    If iPropertyNumber >= COMPONENTS_TABLE_MIN_COLUMNS + iColumnOffset Then

                                        'Loop through all the fields that could have properties and gather their data.
                                        For i As Integer = COMPONENTS_TABLE_MIN_COLUMNS + iColumnOffset To iPropertyNumber Step 1
                                            ' Standard properties take indexes 15 through 19 only,
                                            ' or 16 through 20 when index 15 holds the document ID.
                                            ' For a row of 23 fields (UBound 22), indexes 15-19
                                            ' give five property values and indexes 20-22 are left
                                            ' for the custom-property loop below.
                                            If i >= COMPONENTS_TABLE_MAX_COLUMNS + iColumnOffset Then Exit For
                                            PropertiesListFromFile.Add(Fields(i))
                                        Next

                                        'figure out if the number of property field found is the same as the number of property field in the user options, if not do nothing
                                        If CompProperties.Count >= PropertiesListFromFile.Count Then
                                            ' The lookup is repeated to get the ID of the row just
                                            ' inserted. FoundCompID from the first FindComponent
                                            ' cannot be used, because that call found nothing.
                                            If objDatabase.FindComponent(Fields(0), Fields(1), Fields(5), Fields(9), FoundCompID,
                                                                   FoundValue, "", "", 0) Then
                                                For i As Integer = 0 To PropertiesListFromFile.Count - 1
                                                    ' Blank values are skipped, so an empty column
                                                    ' leaves a stored value unchanged rather than
                                                    ' clearing it.
                                                    If PropertiesListFromFile(i).ToString.Trim.Length > 0 Then
                                                        'add or update the property
                                                        objDatabase.AddComponentPropertyValueAsText(False, FoundCompID, CompProperties.Item(i).Key, PropertiesListFromFile(i).ToString)
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End If

                                    Dim PropertiesCustomListFromFile As New ArrayList

                                    ExtraInfo = objDatabase.GetAllCustomProperties()
                                    'Sub-Items Import/Export functionality: Loop through all the fields that could have properties and gather their data.
                                    If iPropertyNumber >= COMPONENTS_TABLE_MAX_COLUMNS + iColumnOffset Then
                                        For i As Integer = COMPONENTS_TABLE_MAX_COLUMNS + iColumnOffset To iPropertyNumber Step 1
                                            PropertiesCustomListFromFile.Add(Fields(i))
                                        Next


                                        'figure out if the number of property field found is the same as the number of property field in the user options, if not do nothing
                                        If ExtraInfo.Count >= PropertiesCustomListFromFile.Count Then
                                            If objDatabase.FindComponent(Fields(0), Fields(1), Fields(5), Fields(9), FoundCompID,
                                                                    FoundValue, "", "", 0) Then
                                                For i As Integer = 0 To PropertiesCustomListFromFile.Count - 1
                                                    If PropertiesCustomListFromFile(i).ToString.Trim.Length > 0 Then
                                                        'add or update the property
                                                        objDatabase.AddCustomPropertyValueAsText(False, FoundCompID, ExtraInfo.Item(i).Key, PropertiesCustomListFromFile(i).ToString)
                                                    End If
                                                Next

                                            End If
                                        End If
                                    End If


                                Else
                                    'record is already in database
                                    ExistingRecs = ExistingRecs + 1
                                End If
                            Else
                                'Change invalid to include only a path or nothing when AllowNULLS is turned on
                                If MessageBox.Show(cwLanguage.clsLanguage.langStr(350, FileLine.ToString), AppName,
                                               MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Function
                            End If
                            'keep track of the total number of lines that were read in from the database
                            TotalRecs = TotalRecs + 1
                        End While
                        objFile.Close()
                    Finally
                        objFile.Dispose()
                    End Try

                    ' In these two modes, an import that adds nothing shows message 2702 and
                    ' returns False without the summary. Or evaluates both flags; either mode
                    ' being set is enough.
                    If (cwOPTDEF.clsOptions.Instance.IsSwXDotWorks Or cwOPTDEF.clsOptions.Instance.Is3DEXPConnector) And NewRecs <= 0 Then
                        MessageBox.Show(cwLanguage.clsLanguage.langStr(2702, Environment.NewLine), AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        'no records were added into database, give feedback to user
                        ImportFromFile = False
                        Exit Function
                    Else
                        'give results to user
                        MessageBox.Show(cwLanguage.clsLanguage.langStr(351, TotalRecs.ToString, NewRecs.ToString, ExistingRecs.ToString), AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ImportFromFile = True
                    End If
                End If
            Else
                'open file dialog was cancelled
                ImportFromFile = False
            End If
        Catch ex As Exception
            ' Any exception, including one from the reader, lands here after the inner Finally has
            ' disposed the file. Records added earlier from the file remain.
            MessageBox.Show(cwLanguage.clsLanguage.langStr(352, AppName, ex.ToString), AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ImportFromFile = False
        Finally
            Me.lblFeedback.Text = ""
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Imports parts from a folder
    ''' </summary>
    ''' <returns></returns>
    Private Function ImportFromFolder2() As Boolean
        ' Returns False only when the wizard is cancelled; any other dialog result counts as
        ' success.
        Dim frm As New cwSetupWizardGui.compWizForm
        Try
            Dim result As DialogResult = frm.ShowDialog()

            If result = Windows.Forms.DialogResult.Cancel Then
                ImportFromFolder2 = False
                Exit Function
            End If
            ImportFromFolder2 = True
        Catch ex As Exception
            MessageBox.Show(cwLanguage.clsLanguage.langStr(1037, AppName) & " " & ex.Message, AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ImportFromFolder2 = False
        Finally
            frm.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' The dialog result is ignored, so this returns True whenever ShowDialog returns without
    ''' throwing. objImportPartForm must be created before this is called.
    ''' </summary>
    Private Function ImportFromFolder() As Boolean

        Try
            Me.Cursor = Cursors.WaitCursor
            objImportPartForm.ShowDialog()
            ImportFromFolder = True
        Catch ex As Exception
            MessageBox.Show(cwLanguage.clsLanguage.langStr(1037, AppName) & " " & ex.Message, AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ImportFromFolder = False
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Import library from a database file
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ImportFromDatabase() As Boolean

        Dim OpenFileDialog2 As New OpenFileDialog
        OpenFileDialog2.Title = cwLanguage.clsLanguage.langStr(353)
        OpenFileDialog2.Filter = AppName & " " & cwLanguage.clsLanguage.langStr(333) & " (*.db,*.mdb)|*.mdb;*.db"
        OpenFileDialog2.InitialDirectory = cwOPTDEF.clsOptions.Instance.LastCustomFolder
        Try
            If OpenFileDialog2.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The feedback text is set before the file name is checked. The Finally clears it
                ' on every path.
                Me.lblFeedback.Text = cwLanguage.clsLanguage.langStr(354)
                Me.Cursor = Cursors.WaitCursor
                Dim CopyFromFile As String = OpenFileDialog2.FileName
                ' As in ImportFromFile, the folder is stored before the import runs.
                cwOPTDEF.clsOptions.Instance.LastCustomFolder = objDatabase.PathOnly(CopyFromFile)
                If CopyFromFile <> "" Then
                    ' In IsSwXDotWorks mode the source file must pass IsTableExists before
                    ' anything is imported. Otherwise message 2702 is shown and False is returned.
                    If cwOPTDEF.clsOptions.Instance.IsSwXDotWorks AndAlso objDatabase.IsTableExists(CopyFromFile) = False Then
                        MessageBox.Show(cwLanguage.clsLanguage.langStr(2702, Environment.NewLine), AppName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        'no records were added into database, give feedback to user
                        ImportFromDatabase = False
                        Exit Function
                    End If

                    Dim lTotalRecs As Integer
                    Dim lNewRecs As Integer
                    Dim lExistingRecs As Integer

                    ' ImportDBItems fills the three counters through its arguments, and they are
                    ' shown only when it returns True.
                    If objDatabase.ImportDBItems(CopyFromFile, lTotalRecs, lExistingRecs, lNewRecs) Then

                        MessageBox.Show(cwLanguage.clsLanguage.langStr(351, lTotalRecs.ToString, lNewRecs.ToString, lExistingRecs.ToString),
                                                AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ImportFromDatabase = True
                    Else
                        'An error occured, give informative error message and close
                        MessageBox.Show(cwLanguage.clsLanguage.langStr(352, AppName, CopyFromFile), AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ImportFromDatabase = False
                    End If
                End If
            End If
        Catch ex As Exception
            'An error occured, give informative error message and close
            MessageBox.Show(cwLanguage.clsLanguage.langStr(356, AppName, ex.ToString), AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ImportFromDatabase = False
        Finally
            Me.lblFeedback.Text = ""
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Exports current library to a file
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveDatabaseToTextfile()

        Dim SaveFileDialog1 As New SaveFileDialog
        Dim FileName As String
        Dim SaveString As String

        Dim comps() As cwUDTDEF.clsComponent
        Dim RecFound As Boolean
        Dim DefaultDelimiter As String
        'obtain the list of ALL the correspondence propertie NAMES.
        Dim PropertyList As System.Collections.Generic.List(Of KeyValuePair(Of Integer, String)) = Nothing
        ' Both property lists are fetched outside the Try. A failure there reaches the caller
        ' instead of the error message below.
        PropertyList = objDatabase.GetAllProperties()
        'obtain the list of ALL the correspondence propertie ('sub-items') NAMES.
        Dim CustomPropertyList As System.Collections.Generic.List(Of KeyValuePair(Of Integer, String)) = Nothing
        CustomPropertyList = objDatabase.GetAllCustomProperties()
        Try
            comps = objDatabase.GetAllComponents(RecFound)
            If RecFound = True Then
                SaveFileDialog1.Title = cwLanguage.clsLanguage.langStr(346)
                SaveFileDialog1.Filter = cwLanguage.clsLanguage.langStr(1088) & " (*.csv)|*.csv|" &
                                     cwLanguage.clsLanguage.langStr(1089) & " (*.csv)|*.csv|" &
                                     cwLanguage.clsLanguage.langStr(1090) & " (*.txt) |*.txt"
                SaveFileDialog1.InitialDirectory = cwOPTDEF.clsOptions.Instance.LastCustomFolder
                If SaveFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.Cancel Then
                    FileName = SaveFileDialog1.FileName
                    cwOPTDEF.clsOptions.Instance.LastCustomFolder = objDatabase.PathOnly(FileName)
                    Dim FilterIndex As Integer = SaveFileDialog1.FilterIndex
                    ' This dialog has only three entries: 1 uses a comma, 2 a tab, and anything
                    ' else the configured FieldDelimiter. The user-delimiter entry is index 3 here
                    ' but index 4 in the import dialog.
                    Select Case (FilterIndex)
                        Case 1
                            DefaultDelimiter = ","
                        Case 2
                            DefaultDelimiter = vbTab
                        Case Else
                            DefaultDelimiter = cwOPTDEF.clsOptions.Instance.FieldDelimiter
                    End Select
                    Me.Cursor = Cursors.WaitCursor
                    Dim fil As New System.IO.FileInfo(FileName)
                    Dim objFile As System.IO.StreamWriter
                    ' CreateText replaces an existing file of the same name.
                    objFile = fil.CreateText
                    Try
                        For i As Integer = 0 To comps.Length - 1
                            ' Columns are written in a fixed order: name, part number, path, file,
                            ' configuration, height, orientation, prefix, type, CAD system, four shape
                            ' values, then device class. Values are not quoted, so a value that
                            ' contains the delimiter becomes extra fields when read back.
                            SaveString = comps(i).Name & DefaultDelimiter & comps(i).PartNumber &
                                        DefaultDelimiter & comps(i).ShortPath & DefaultDelimiter & comps(i).FileName &
                                        DefaultDelimiter & comps(i).CADConfig & DefaultDelimiter &
                                        (comps(i).Height / 1000).ToString &
                                        DefaultDelimiter & comps(i).Orientation.ToString &
                                        DefaultDelimiter & comps(i).RefDesPrefix &
                                        DefaultDelimiter & comps(i).Type &
                                        DefaultDelimiter & comps(i).CADSystem &
                                        DefaultDelimiter & comps(i).Shape.Xpos.ToString &
                                        DefaultDelimiter & comps(i).Shape.Ypos.ToString &
                                        DefaultDelimiter & comps(i).Shape.Rotation.ToString &
                                        DefaultDelimiter & comps(i).Shape.Zpos.ToString &
                                        DefaultDelimiter & comps(i).DeviceClass

                            ' This extra column lands at index 15. ImportFromFile reads that index as
                            ' the last AddComponentAsText argument in the same two modes. Property
                            ' columns then start at 16 instead of 15.
                            If cwOPTDEF.clsOptions.Instance.IsSwXDotWorks Or cwOPTDEF.clsOptions.Instance.Is3DEXPConnector Then
                                SaveString &= DefaultDelimiter & comps(i).swDocID
                            End If

                            If PropertyList.Count <> 0 Then
                                For j As Integer = 0 To (PropertyList.Count - 1)
                                    '   Get the Property Value -value for current Component and current Property 
                                    Dim lPropertyValue As String = objDatabase.GetComponentPropertiesValue(Integer.Parse(comps(i).ID), PropertyList.ElementAt(j).Key)
                                    '  Add it to the 'save' string
                                    SaveString &= DefaultDelimiter & lPropertyValue
                                Next
                            End If
                            'Sub-Items Import/Export functionality: check that there is ANY CustomProperty in the LibraryMaintenance list.
                            If CustomPropertyList.Count <> 0 Then
                                'At least ONE CustomProperty has been defined by the user in the 'Library Maintenance'.
                                'So, get each CustomProperty Value for CURRENT component (i) and iterate with each CustomProperyName. 
                                For j As Integer = 0 To (CustomPropertyList.Count - 1)
                                    '   Get the 'Custom Property' based on current Component.ID and the usersCustomProperty. 
                                    SaveString = SaveString & DefaultDelimiter & GetUpdatedValueForSubitem(CustomPropertyList(j).Value, comps(i).ID)
                                Next
                            End If
                            ' Custom values are looked up by property name, but ImportFromFile maps
                            ' them back by position. Both therefore depend on GetAllCustomProperties
                            ' returning the same order.
                            objFile.WriteLine(SaveString)
                        Next
                        objFile.Close()
                    Finally
                        objFile.Dispose()
                    End Try
                    MessageBox.Show(cwLanguage.clsLanguage.langStr(1234, FileName), AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(cwLanguage.clsLanguage.langStr(1235) & ": " & ex.ToString, AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    '''  Exports current library database file to a file
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveDatabase()
        Dim SaveFileDialog1 As New SaveFileDialog
        Try
            SaveFileDialog1.Title = cwLanguage.clsLanguage.langStr(346)
            SaveFileDialog1.Filter = AppName & " " & cwLanguage.clsLanguage.langStr(333) & " (*.db)|*.db"
            SaveFileDialog1.FileName = "ecadlib.db"
            SaveFileDialog1.InitialDirectory = cwOPTDEF.clsOptions.Instance.LastCustomFolder
            If SaveFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.Cancel Then
                Dim FileName As String = SaveFileDialog1.FileName
                ' The source path is DatabasePath joined directly to "ecadlib.db", so DatabasePath
                ' must end with a separator. File.Copy is called without overwrite, so choosing an
                ' existing file raises an IOException that the Catch reports.
                System.IO.File.Copy(cwOPTDEF.clsLocalOptions.Instance.DatabasePath & "ecadlib.db", FileName)
                MessageBox.Show(cwLanguage.clsLanguage.langStr(1234, FileName), AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(cwLanguage.clsLanguage.langStr(1235) & ": " & ex.ToString, AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
#End Region

#Region "Find a component"
    ''' <summary>
    '''  Finds components based on search criteria, show first match
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub objFind_MatchFound(ByVal MatchID As Integer) Handles objFind.MatchFound

        'show first match
        ComponentList.SelectedItems.Clear()
        ' MatchID is used as a position in ComponentList.Items, so it must be a list index, not a
        ' component ID from the database. Clearing the selection first leaves only the match
        ' selected.
        ComponentList.Items.Item(MatchID).EnsureVisible()
        ComponentList.Items.Item(MatchID).Selected = True
        ' ShowDetails runs after the selection so that it shows the matched item.
        ShowDetails()

    End Sub
#End Region



#Region "Form Events"

    'Event that raises when library record information changes (add, delete,replace)
    Private Sub frmMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Raised on every close, whether or not the library changed, so handlers should not assume
        ' a change.
        RaiseEvent LibraryInfoChanged()
    End Sub
#End Region

End Class
