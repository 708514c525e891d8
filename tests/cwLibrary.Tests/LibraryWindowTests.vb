Imports System.Reflection
Imports belbeLor
Imports cwLibrary
Imports cwOPTDEF
Imports cwUDTDEF

''' <summary>
''' The library window shown over a library database made by each test (R0805, C0603 and SOT23,
''' whose part file is missing), with the host stand-in connected. A timer answers the dialogs the
''' window opens: each queued answer takes the next one, a message is confirmed with OK.
''' </summary>
Public Class LibraryWindowTests
    Implements IDisposable

    ''' <summary>
    ''' Shared by every test in the run; the options config folder lives under it too.
    ''' </summary>
    Private Shared ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "cwlibrary-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Each test's own database folder, under the shared root.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Root, Guid.NewGuid().ToString("N"))
    Private ReadOnly Library As clsLibrary
    Private ReadOnly Window As frmMain
    ''' <summary>
    ''' Each queued action answers the next new dialog, in the order the dialogs appear.
    ''' </summary>
    Private ReadOnly Answers As New Queue(Of Action(Of Form))
    ''' <summary>
    ''' Every dialog already handled, so a dialog that stays open over several ticks is answered
    ''' only once; it also lets a test check that no dialog came up at all.
    ''' </summary>
    Private ReadOnly Dialogs As New List(Of Form)
    ''' <summary>
    ''' A WinForms timer ticks on the UI thread, in the message loop of a modal dialog too, so it
    ''' can answer dialogs that a PerformClick opened while that call is still blocked.
    ''' </summary>
    Private WithEvents Driver As New Timer With {.Interval = 50}

    ''' <summary>
    ''' Runs once before any test: options are read from a config folder under the root, texts are
    ''' in english, library integrity checks are on, and the CAD application object is created for
    ''' clsSWFunc.
    ''' </summary>
    Shared Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Root, "config"))
        cwLanguage.clsLanguage.CurrentLanguage = "english"
        clsOptions.Instance.ComponentLibrayIntegrity = True
        swCADFunc.clsSWFunc.CreateInstance(New SolidWorks.Interop.sldworks.SldWorks)
    End Sub

    Public Sub New()
        Directory.CreateDirectory(Folder)
        ' The database path needs its trailing separator.
        clsLocalOptions.Instance.DatabasePath = Folder & Path.DirectorySeparatorChar
        Library = clsLibrary.Instance()
        Library.SetupCWLibrary()
        Add(Library, "R0805", "RC0805-10K")
        Add(Library, "C0603", "CC0603-100N")
        ' SOT23 is added without its part file, which is what the remove test relies on.
        Add(Library, "SOT23", "BC847", False)
        Window = New frmMain
        Window.Show()
        Driver.Start()
        ' Waits up to ten seconds for the list to show all three components before any test
        ' starts.
        Pump(Function() Window.ComponentList.Items.Count = 3)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Driver.Dispose()
        Window.Dispose()
    End Sub

    Private Sub Add(library As clsLibrary, name As String, partNumber As String, Optional partExists As Boolean = True)
        Dim part As String = Path.Combine(Folder, name & ".SLDPRT")
        ' An empty file is enough for the part path to exist.
        If partExists Then File.WriteAllText(part, "")
        Assert.True(library.AddComponent(New clsComponent With {.Name = name, .PartNumber = partNumber, .CADPath = part, .Height = 1}))
    End Sub

    ''' <summary>
    ''' Processes window messages every 10 ms until the condition holds or the time runs out. It
    ''' always makes at least one pass and never fails on its own; the next assert reports a
    ''' timeout.
    ''' </summary>
    Private Shared Sub Pump(done As Func(Of Boolean), Optional seconds As Integer = 10)
        Dim until As Date = Date.Now.AddSeconds(seconds)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop Until done() OrElse Date.Now > until
    End Sub

    Private Sub Driver_Tick(sender As Object, e As EventArgs) Handles Driver.Tick
        ' The list is copied first, since answering a dialog can close it and change OpenForms
        ' while it is being walked.
        For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If dialog Is Window OrElse Not dialog.Visible OrElse Dialogs.Contains(dialog) Then Continue For
            Dialogs.Add(dialog)
            ' With no queued answer, setting DialogResult to OK closes a modal dialog as if OK
            ' were pressed.
            If Answers.Count > 0 Then Answers.Dequeue()(dialog) Else dialog.DialogResult = DialogResult.OK
        Next
    End Sub

    ''' <summary>Answers the next file dialog (Mono's own window) with a file and a file type.</summary>
    Private Sub ChooseFile(fileName As String, Optional filterIndex As Integer = 1)
        ' The dialog shown is a form whose private "owner" field is the FileDialog; its private
        ' combo boxes and button are set by field name. The filter index is 1-based, as in
        ' FileDialog.FilterIndex, while the combo's index starts at 0.
        Answers.Enqueue(Sub(dialog)
                            Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
                            Dim owner As Object = dialog.GetType().GetField("owner", Flags).GetValue(dialog)
                            Dim Part = Function(name As String) GetType(FileDialog).GetField(name, Flags).GetValue(owner)
                            CType(Part("fileTypeComboBox"), ComboBox).SelectedIndex = filterIndex - 1
                            CType(Part("fileNameComboBox"), ComboBox).Text = fileName
                            CType(Part("openSaveButton"), Button).PerformClick()
                        End Sub)
    End Sub

    Private Function Field(Of T)(name As String) As T
        ' Reads a private field of the window's component editor by name, e.g. "txtName".
        Return CType(GetType(cwPropertiesCtl.ctlComponent).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Window.ctlComponent), T)
    End Function

    Private Function Names() As String()
        ' The names as the list shows them, after search and filters.
        Return Window.ComponentList.Items.Cast(Of ListViewItem)().Select(Function(item) item.Text).ToArray()
    End Function

    Private Sub SelectItem(name As String)
        Window.ComponentList.Items.Cast(Of ListViewItem)().Single(Function(item) item.Text = name).Selected = True
    End Sub

    Private Function Stored() As String()
        ' The names stored in the database, sorted, whatever the list shows.
        Return Library.GetAllComponents(False).Select(Function(comp) comp.Name).OrderBy(Function(name) name).ToArray()
    End Function

    ''' <summary>Adds a custom property, with values for some components (name, value, ...), and shows it as a column through the window.</summary>
    Private Sub AddPropertyColumn(name As String, ParamArray values As String())
        Dim id As Integer = Library.AddNewCustomProperty(name)
        ' Values come in pairs of component name and value.
        For i As Integer = 0 To values.Length - 1 Step 2
            Dim component As String = values(i)
            Library.AddNewCustomPropertyValue(CInt(Library.GetAllComponents(False).Single(Function(comp) comp.Name = component).ID), id, values(i + 1))
        Next
        ' The answer is queued before the click, so the timer finds it when the column dialog
        ' opens.
        Answers.Enqueue(Sub(dialog)
                            CType(dialog, frmAddPropertyColumn).cbAddColumn.SelectedItem = name
                            CType(dialog, frmAddPropertyColumn).btnOK.PerformClick()
                        End Sub)
        Window.btnAddNewPropertyColumn.PerformClick()
    End Sub

    ''' <summary>Opens the filter of a column and gives its box.</summary>
    Private Function FilterBox(header As String) As ComboBox
        ' The filter button and box are found by name, "btnFilter_" or "cbFilter_" followed by the
        ' column's header text; the click makes the box appear.
        CType(Window.SplitContainerMain.Panel1.Controls("btnFilter_" & header), Button).PerformClick()
        Return CType(Window.SplitContainerMain.Panel1.Controls("cbFilter_" & header), ComboBox)
    End Function

    <Fact>
    Public Sub SearchAndColumnFilterNarrowTheList()
        Assert.Equal({"C0603", "R0805", "SOT23"}, Names())

        ' The search matches the name or the part number, after the box's pause.
        Window.componentsSearchBox.Delay = 10
        Window.componentsSearchBox.Text = "847"
        Pump(Function() Window.ComponentList.Items.Count = 1)
        Assert.Equal({"SOT23"}, Names())
        Window.componentsSearchBox.Text = ""
        Pump(Function() Window.ComponentList.Items.Count = 3)

        Dim header As String = Window.ComponentList.Columns(1).Text
        CType(Window.SplitContainerMain.Panel1.Controls("btnFilter_" & header), Button).PerformClick()
        ' Choosing a value filters at once, with no pumping needed.
        CType(Window.SplitContainerMain.Panel1.Controls("cbFilter_" & header), ComboBox).SelectedItem = "RC0805-10K"
        Assert.Equal({"R0805"}, Names())
    End Sub

    <Fact>
    Public Sub ComponentIsAddedEditedAndDeletedThroughTheWindow()
        Window.mnuNew.PerformClick()
        Field(Of TextBox)("txtName").Text = "L0402"
        Field(Of TextBox)("txtPartNumber").Text = "LQG15"
        Field(Of TextBox)("txtHeight").Text = "0.5"
        Field(Of Button)("btnOK").PerformClick()
        Assert.Equal({"C0603", "L0402", "R0805", "SOT23"}, Stored())
        Dim id As Integer = CInt(Library.GetAllComponents(False).Single(Function(comp) comp.Name = "L0402").ID)

        SelectItem("L0402")
        Window.mnuEdit.PerformClick()
        Field(Of TextBox)("txtPartNumber").Text = "LQG15-2"
        Field(Of Button)("btnOK").PerformClick()
        Assert.Equal("LQG15-2", Library.GetComponent(id, False).PartNumber)
        ' Editing L0402 left the other components as they were.
        Assert.Equal("C0603", Library.GetAllComponents(False).Single(Function(comp) comp.PartNumber = "CC0603-100N").Name)

        ' The list is built again after OK: the component is chosen again.
        SelectItem("L0402")
        ' The delete prompt is answered Yes.
        Answers.Enqueue(Sub(dialog) CType(dialog, frmDelete).btnYes.PerformClick())
        Window.mnuDelete.PerformClick()
        Assert.Equal({"C0603", "R0805", "SOT23"}, Stored())
        Assert.Equal({"C0603", "R0805", "SOT23"}, Names())
    End Sub

    <Fact>
    Public Sub DeletingWithNothingSelectedChangesNothing()
        Window.ComponentList.SelectedItems.Clear()
        Window.mnuRHDelete.PerformClick()
        ' Pumps for a second with a condition that never holds, giving the timer time to catch any
        ' dialog that opened.
        Pump(Function() False, 1)
        Assert.Empty(Dialogs)
        Assert.Equal({"C0603", "R0805", "SOT23"}, Stored())
    End Sub

    <Fact>
    Public Sub TextFilesAreImportedAndTheLibraryExported()
        ' A .csv line of name, folder, part file, configuration and height; a .xrf line of name=part|configuration (the part file kept as given).
        Dim csv As String = Path.Combine(Folder, "parts.csv")
        File.WriteAllText(csv, "D1206," & Folder & ",D1206.SLDPRT,Default,2.1" & vbCrLf)
        ' The .csv line gives no part number.
        ChooseFile(csv)
        Window.mnuFromText.PerformClick()
        Dim xrf As String = Path.Combine(Folder, "parts.xrf")
        File.WriteAllText(xrf, "l0402=" & Path.Combine(Folder, "L0402.sldprt") & "|Small" & vbCrLf)
        ' Filter index 5 picks the .xrf file type.
        ChooseFile(xrf, 5)
        Window.mnuFromText.PerformClick()
        Assert.Equal({"C0603", "D1206", "L0402", "R0805", "SOT23"}, Names())
        Dim comp As clsComponent = Library.GetAllComponents(False).Single(Function(c) c.Name = "L0402")
        ' The lowercase name in the file is stored uppercase, and the part number is that name.
        Assert.Equal({"L0402", "Small", Path.Combine(Folder, "L0402.sldprt")}, {comp.PartNumber, comp.CADConfig, comp.CADPath})

        Dim exported As String = Path.Combine(Folder, "export.csv")
        ChooseFile(exported)
        Window.mnuToText.PerformClick()
        Dim lines As String() = File.ReadAllLines(exported)
        ' One line per stored component, five in all; D1206's line repeats the name as its part
        ' number.
        Assert.Equal(5, lines.Length)
        Assert.StartsWith("D1206,D1206,", lines.Single(Function(line) line.StartsWith("D1206,")))
    End Sub

    <Fact>
    Public Sub TheDatabaseFolderTypedInTheSetupWizardServesTheDatabaseExport()
        ' The component path is cleared before the wizard runs.
        clsLocalOptions.Instance.ComponentPath = ""
        ' The wizard's private text box and Finish button are reached by field name.
        Answers.Enqueue(Sub(wizard)
                            Dim Part = Function(name As String) wizard.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(wizard)
                            CType(Part("_txtDatabasePath"), TextBox).Text = Folder
                            CType(Part("_btnFinish"), Button).PerformClick()
                        End Sub)
        Using wizard As New cwSetupWizardGui.wizForm
            wizard.ShowDialog()
        End Using
        Dim copy As String = Path.Combine(Folder, "copy.db")
        ChooseFile(copy)
        Window.mnuToDB.PerformClick()
        ' The export succeeds only if the wizard's folder was kept as the database path.
        Assert.True(File.Exists(copy))
    End Sub

    <Fact>
    Public Sub SecondDatabaseIsImported()
        Dim other As String = Path.Combine(Folder, "other")
        Directory.CreateDirectory(other)
        Dim second As clsLibrary = clsLibrary.CreateInstance(other & Path.DirectorySeparatorChar)
        ' C0603 is in both databases; the result has it once, so the import adds only X1.
        Add(second, "C0603", "CC0603-100N")
        Add(second, "X1", "HC49")
        Library.SetupCWLibrary()
        ChooseFile(Path.Combine(other, clsLibrary.DatabaseFileName))
        Window.mnuFromDB.PerformClick()
        Assert.Equal({"C0603", "R0805", "SOT23", "X1"}, Stored())
        Assert.Equal({"C0603", "R0805", "SOT23", "X1"}, Names())
    End Sub

    <Fact>
    Public Sub RemoveUnreferencedDropsTheComponentWhosePartIsMissing()
        ' No answers are queued, so any prompt is confirmed with OK; SOT23, whose part file is
        ' missing, is removed.
        Window.mnuRemove.PerformClick()
        Assert.Equal({"C0603", "R0805"}, Stored())
        Assert.Equal({"C0603", "R0805"}, Names())
    End Sub

    <Fact>
    Public Sub RightClickOnAColumnHeaderOpensItsMenuAtTheCursor()
        AddPropertyColumn("Supplier")
        Dim columns As ColumnHeader() = Window.ComponentList.Columns.Cast(Of ColumnHeader)().ToArray()
        ' The added property becomes the sixth column, after the five built-in ones.
        Assert.Equal("Supplier", columns(5).Text)

        ' A right click a few pixels into a header: only the added column may be removed or changed.
        For Each index As Integer In {5, 0}
            ' Ten pixels past the sum of the widths of the columns before it: for index 5 that is
            ' columns 0 to 4 added up, plus 10.
            Dim x As Integer = columns.Take(index).Sum(Function(column) column.Width) + 10
            Dim cursorAt As Drawing.Point = Window.ComponentList.PointToScreen(New Drawing.Point(x, 10))
            Cursor.Position = cursorAt
            Window.mnuRHContext.Show(cursorAt)
            Application.DoEvents()
            Assert.True(Window.mnuColHeaderContext.Visible)
            Assert.Equal(cursorAt, Window.mnuColHeaderContext.Bounds.Location)
            ' Only the added column may be removed or changed; column 0 may not.
            Assert.Equal(index = 5, Window.mnuColHeaderRemove.Enabled)
            Assert.Equal(index = 5, Window.mnuColHeaderChange.Enabled)
            Window.mnuColHeaderContext.Close()
        Next
    End Sub

    <Fact>
    Public Sub FiltersThatNoComponentMeetsLeaveNothingToOpenOrDelete()
        AddPropertyColumn("Supplier", "C0603", "Acme", "R0805", "Bolt")
        Dim byName As ComboBox = FilterBox(Window.ComponentList.Columns(0).Text)
        Dim bySupplier As ComboBox = FilterBox("Supplier")
        bySupplier.SelectedItem = "Acme"
        ' The supplier filter leaves only C0603.
        Assert.Equal({"C0603"}, Names())

        byName.SelectedItem = "R0805"
        ' Filters combine, so a name filter of R0805 on top of that leaves nothing.
        Assert.Empty(Names())
        ' lblCount is a non-public property, read through reflection and late binding.
        Dim count As Object = GetType(frmMain).GetProperty("lblCount", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Window)
        Assert.Equal("0/0", CStr(CallByName(count, "Text", CallType.Get)))
        Assert.False(Window.mnuOpen.Enabled)
        Assert.False(Window.mnuEdit.Enabled)
        Assert.False(Window.mnuDelete.Enabled)
        Assert.False(Window.mnuRHDelete.Enabled)
    End Sub

    <Fact>
    Public Sub ImportedNameStartingWithADigitGetsPrefixN()
        ' .xrf lines of name=part file: the prefix is the name's first character, N for a digit.
        Dim xrf As String = Path.Combine(Folder, "parts.xrf")
        File.WriteAllText(xrf, "1N4148=" & Path.Combine(Folder, "1N4148.sldprt") & vbCrLf & "D2=" & Path.Combine(Folder, "D2.sldprt") & vbCrLf)
        ChooseFile(xrf, 5)
        Window.mnuFromText.PerformClick()
        ' R0805 starts with a letter, so its prefix is R; 1N4148 starts with a digit, so its
        ' prefix is N.
        Assert.Equal({"N", "D"}, {"1N4148", "D2"}.Select(Function(name) Library.GetAllComponents(False).Single(Function(comp) comp.Name = name).RefDesPrefix))
    End Sub

    <Fact>
    Public Sub PlatformRowImportsItsCustomPropertyAfterTheDocumentID()
        ' In platform mode a row holds the 15 component fields, the document ID, five predefined property values, then the custom ones.
        Dim supplier As Integer = Library.AddNewCustomProperty("Supplier")
        Dim csv As String = Path.Combine(Folder, "platform.csv")
        ' Fifteen fields from Q1 to SOT23, then DOC-1, then p1 to p5, then the custom value.
        File.WriteAllText(csv, "Q1,BC857," & Folder & ",Q1.SLDPRT,Default,1,1,Q,0,0,0,0,0,0,SOT23,DOC-1,p1,p2,p3,p4,p5,Acme" & vbCrLf)
        clsOptions.Instance.Is3DEXPConnector = True
        Try
            ChooseFile(csv)
            Window.mnuFromText.PerformClick()
            Dim q1 As cwUDTDEF.clsComponent = Library.GetAllComponents(False).Single(Function(comp) comp.Name = "Q1")
            Assert.Equal("DOC-1", q1.swDocID)
            Assert.Equal("Acme", Library.GetCustomComponentPropertiesValue(CInt(q1.ID), supplier))
        Finally
            ' The options are shared by every test, so platform mode is always switched off again.
            clsOptions.Instance.Is3DEXPConnector = False
        End Try
    End Sub

End Class
