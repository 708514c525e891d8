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

    Private Shared ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "cwlibrary-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Folder As String = Path.Combine(Root, Guid.NewGuid().ToString("N"))
    Private ReadOnly Library As clsLibrary
    Private ReadOnly Window As frmMain
    Private ReadOnly Answers As New Queue(Of Action(Of Form))
    Private ReadOnly Dialogs As New List(Of Form)
    Private WithEvents Driver As New Timer With {.Interval = 50}

    Shared Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Root, "config"))
        cwLanguage.clsLanguage.CurrentLanguage = "english"
        clsOptions.Instance.ComponentLibrayIntegrity = True
        swCADFunc.clsSWFunc.CreateInstance(New SolidWorks.Interop.sldworks.SldWorks)
    End Sub

    Public Sub New()
        Directory.CreateDirectory(Folder)
        clsLocalOptions.Instance.DatabasePath = Folder & Path.DirectorySeparatorChar
        Library = clsLibrary.Instance()
        Library.SetupCWLibrary()
        Add(Library, "R0805", "RC0805-10K")
        Add(Library, "C0603", "CC0603-100N")
        Add(Library, "SOT23", "BC847", False)
        Window = New frmMain
        Window.Show()
        Driver.Start()
        Pump(Function() Window.ComponentList.Items.Count = 3)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Driver.Dispose()
        Window.Dispose()
    End Sub

    Private Sub Add(library As clsLibrary, name As String, partNumber As String, Optional partExists As Boolean = True)
        Dim part As String = Path.Combine(Folder, name & ".SLDPRT")
        If partExists Then File.WriteAllText(part, "")
        Assert.True(library.AddComponent(New clsComponent With {.Name = name, .PartNumber = partNumber, .CADPath = part, .Height = 1}))
    End Sub

    Private Shared Sub Pump(done As Func(Of Boolean), Optional seconds As Integer = 10)
        Dim until As Date = Date.Now.AddSeconds(seconds)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop Until done() OrElse Date.Now > until
    End Sub

    Private Sub Driver_Tick(sender As Object, e As EventArgs) Handles Driver.Tick
        For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If dialog Is Window OrElse Not dialog.Visible OrElse Dialogs.Contains(dialog) Then Continue For
            Dialogs.Add(dialog)
            If Answers.Count > 0 Then Answers.Dequeue()(dialog) Else dialog.DialogResult = DialogResult.OK
        Next
    End Sub

    ''' <summary>Answers the next file dialog (Mono's own window) with a file and a file type.</summary>
    Private Sub ChooseFile(fileName As String, Optional filterIndex As Integer = 1)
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
        Return CType(GetType(cwPropertiesCtl.ctlComponent).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Window.ctlComponent), T)
    End Function

    Private Function Names() As String()
        Return Window.ComponentList.Items.Cast(Of ListViewItem)().Select(Function(item) item.Text).ToArray()
    End Function

    Private Sub SelectItem(name As String)
        Window.ComponentList.Items.Cast(Of ListViewItem)().Single(Function(item) item.Text = name).Selected = True
    End Sub

    Private Function Stored() As String()
        Return Library.GetAllComponents(False).Select(Function(comp) comp.Name).OrderBy(Function(name) name).ToArray()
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
        Assert.Equal("C0603", Library.GetAllComponents(False).Single(Function(comp) comp.PartNumber = "CC0603-100N").Name)

        ' The list is built again after OK: the component is chosen again.
        SelectItem("L0402")
        Answers.Enqueue(Sub(dialog) CType(dialog, frmDelete).btnYes.PerformClick())
        Window.mnuDelete.PerformClick()
        Assert.Equal({"C0603", "R0805", "SOT23"}, Stored())
        Assert.Equal({"C0603", "R0805", "SOT23"}, Names())
    End Sub

    <Fact>
    Public Sub DeletingWithNothingSelectedChangesNothing()
        Window.ComponentList.SelectedItems.Clear()
        Window.mnuRHDelete.PerformClick()
        Pump(Function() False, 1)
        Assert.Empty(Dialogs)
        Assert.Equal({"C0603", "R0805", "SOT23"}, Stored())
    End Sub

    <Fact>
    Public Sub TextFilesAreImportedAndTheLibraryExported()
        ' A .csv line of name, folder, part file, configuration and height; a .xrf line of name=part|configuration (the part file kept as given).
        Dim csv As String = Path.Combine(Folder, "parts.csv")
        File.WriteAllText(csv, "D1206," & Folder & ",D1206.SLDPRT,Default,2.1" & vbCrLf)
        ChooseFile(csv)
        Window.mnuFromText.PerformClick()
        Dim xrf As String = Path.Combine(Folder, "parts.xrf")
        File.WriteAllText(xrf, "l0402=" & Path.Combine(Folder, "L0402.sldprt") & "|Small" & vbCrLf)
        ChooseFile(xrf, 5)
        Window.mnuFromText.PerformClick()
        Assert.Equal({"C0603", "D1206", "L0402", "R0805", "SOT23"}, Names())
        Dim comp As clsComponent = Library.GetAllComponents(False).Single(Function(c) c.Name = "L0402")
        Assert.Equal({"L0402", "Small", Path.Combine(Folder, "L0402.sldprt")}, {comp.PartNumber, comp.CADConfig, comp.CADPath})

        Dim exported As String = Path.Combine(Folder, "export.csv")
        ChooseFile(exported)
        Window.mnuToText.PerformClick()
        Dim lines As String() = File.ReadAllLines(exported)
        Assert.Equal(5, lines.Length)
        Assert.StartsWith("D1206,D1206,", lines.Single(Function(line) line.StartsWith("D1206,")))
    End Sub

    <Fact>
    Public Sub TheDatabaseFolderTypedInTheSetupWizardServesTheDatabaseExport()
        clsLocalOptions.Instance.ComponentPath = ""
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
        Assert.True(File.Exists(copy))
    End Sub

    <Fact>
    Public Sub SecondDatabaseIsImported()
        Dim other As String = Path.Combine(Folder, "other")
        Directory.CreateDirectory(other)
        Dim second As clsLibrary = clsLibrary.CreateInstance(other & Path.DirectorySeparatorChar)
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
        Window.mnuRemove.PerformClick()
        Assert.Equal({"C0603", "R0805"}, Stored())
        Assert.Equal({"C0603", "R0805"}, Names())
    End Sub

End Class
