Imports cwOPTDEF
Imports cwSWAddIn
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished

''' <summary>
''' The add-in on the host stand-in, whose licence call always refuses. What lies behind the licence
''' is called directly. Boards are small IDF pairs written by the test: R1 and R2 of one resistor
''' package, C1 of a capacitor and J1 of a connector on a 100 x 50 mm board.
''' </summary>
Public Class AddinTests
    Implements IDisposable

    Private Shared ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "cw-addin-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly App As New SldWorks
    Private ReadOnly Addin As New SwAddin

    Shared Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Folder)
        Environment.SetEnvironmentVariable("APPDATA", Folder)
        Directory.CreateDirectory(Folder)
        clsOptions.Instance.ShowSetupWizard = False
        ' Where the host is installed: the main window warns and falls back without it.
        clsOptions.Instance.CADExecPath = GetType(SldWorks).Assembly.Location
        ' A library of the tests' own: the one in the machine's folder keeps parts from earlier runs.
        clsLocalOptions.Instance.DatabasePath = Directory.CreateDirectory(Path.Combine(Folder, "library")).FullName & Path.DirectorySeparatorChar
    End Sub

    Public Sub New()
        Dim connected As Boolean
        Assert.Single(CloseDialogs(Sub() connected = Addin.ConnectToSW(App, 7)))
        Assert.True(connected)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        App.CloseAllDocuments(True)
    End Sub

    ''' <summary>Runs the action, closing each dialog it shows with OK; returns their captions.</summary>
    Private Shared Function CloseDialogs(ByVal Action As Action) As List(Of String)
        Dim captions As New List(Of String)
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                       captions.Add(f.Text)
                                       f.DialogResult = DialogResult.OK
                                   Next
                               End Sub
            t.Start()
            Action()
        End Using
        Return captions
    End Function

    Private Shared Function WriteBoard(ByVal Dir As String, ByVal Name As String) As String
        Directory.CreateDirectory(Dir)
        File.WriteAllText(Path.Combine(Dir, Name & ".emp"), String.Join(vbLf,
            ".HEADER", "LIBRARY_FILE 3.0 ""Tester 1"" 2026/12/15.01:00:00 1", ".END_HEADER",
            ".ELECTRICAL", "RES R-10K MM 1", "0 0 0 0", "0 2.5 0 0", "0 2.5 1.3 0", "0 0 1.3 0", "0 0 0 0", ".END_ELECTRICAL",
            ".ELECTRICAL", "CAP C-1U MM 1", "0 0 0 0", "0 2.5 0 0", "0 2.5 1.3 0", "0 0 1.3 0", "0 0 0 0", ".END_ELECTRICAL",
            ".MECHANICAL", "CONN J-2 MM 8", "0 0 0 0", "0 5 0 0", "0 5 2.5 0", "0 0 2.5 0", "0 0 0 0", ".END_MECHANICAL"))
        File.WriteAllText(Path.Combine(Dir, Name & ".emn"), String.Join(vbLf,
            ".HEADER", "BOARD_FILE 3.0 ""Tester 1"" 2026/12/15.01:00:00 1", Name & " MM", ".END_HEADER",
            ".BOARD_OUTLINE MCAD", "1.6", "0 0 0 0", "0 100 0 0", "0 100 50 0", "0 0 50 0", "0 0 0 0", ".END_BOARD_OUTLINE",
            ".PLACEMENT", "RES R-10K R1", "20 20 0 0 TOP PLACED", "RES R-10K R2", "40 20 0 0 TOP PLACED", "CAP C-1U C1", "50 20 0 0 TOP PLACED",
            "CONN J-2 J1", "70 30 0 0 TOP PLACED", ".END_PLACEMENT"))
        Return Path.Combine(Dir, Name & ".emn")
    End Function

    ''' <summary>Builds the boards of the folder through the batch entry point (of By, else of this add-in) into Out; returns the assemblies saved.</summary>
    Private Function Build(ByVal Boards As String, ByVal Out As String, Optional ByVal By As SwAddin = Nothing) As String()
        Directory.CreateDirectory(Out)
        Dim o As clsLocalOptions = clsLocalOptions.Instance
        o.AssyModelsPath = Out & Path.DirectorySeparatorChar
        o.BoardPath = o.AssyModelsPath
        o.ComponentPath = o.AssyModelsPath
        o.OutlinePath = o.AssyModelsPath
        Assert.True(If(By, Addin).ProcessECADFiles(App, Boards, "", True))
        Return Directory.GetFiles(Out, "*.sldasm").OrderBy(Function(f) f).ToArray()
    End Function

    <Fact>
    Public Sub WithTheLicenceRefusedTheAddinStaysLoadedAndRegistersNothing()
        Assert.Null(Addin.CmdMgr)
        Assert.Null(App.AddinCallback)
        Assert.Empty(App.PopupItems)
        Assert.Empty(App.GetCommandManager(7).Groups)
    End Sub

    <Fact>
    Public Sub AddCommandMgrRegistersTheFiveCommandsAndTheComponentInfoPopup()
        ' What ConnectToSW does when the licence is granted, before it adds the commands.
        GetType(SwAddin).GetField("iCmdMgr", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Addin, App.GetCommandManager(7))
        Addin.AddCommandMgr()
        Dim items = App.GetCommandManager(7).Groups.Single().Items
        Assert.Equal({"OpenIDFFile_Item", "ExportIDF_Item", "Library_Item", "AnnoteComponents_Item", "Options_Item"}, items.Select(Function(i) i.Callback))
        Assert.Equal({"ComponentInfo_Item"}, App.PopupItems.Select(Function(p) p.Split("|"c)(1)))
        ' The host calls each callback and enable method by name on the add-in.
        For Each name As String In items.SelectMany(Function(i) {i.Callback, i.Enable}).Concat({"ComponentInfo_Item", "Tb4_FuncUpdate"})
            Assert.NotNull(GetType(SwAddin).GetMethod(name))
        Next
        Assert.Equal(2, App.GetCommandManager(7).Tabs.Count)
        ' Each tab shows each of the five commands once.
        For Each tab As CommandTab In App.GetCommandManager(7).Tabs
            Assert.Equal(items.Select(Function(i) i.CommandId).OrderBy(Function(c) c), tab.Boxes.SelectMany(Function(b) b.Commands).OrderBy(Function(c) c))
        Next
    End Sub

    <Fact>
    Public Sub ProcessECADFilesBuildsOneAssemblyPerBoardOfTheFolder()
        Dim boards As String = Path.Combine(Folder, "batch")
        WriteBoard(boards, "alpha")
        WriteBoard(Path.Combine(boards, "sub"), "beta")
        Dim saved() As String = Build(boards, Path.Combine(Folder, "batch-out"))
        Assert.Equal({"alpha.sldasm", "beta.sldasm"}, saved.Select(Function(f) Path.GetFileName(f)))
        For Each asm As String In saved
            Dim components = File.ReadAllLines(asm).Where(Function(l) l.StartsWith("COMPONENT")).ToList()
            Assert.Equal(5, components.Count)
        Next
    End Sub

    <Fact>
    Public Sub ASecondBatchInTheSameHostSessionBuildsItsBoardsToo()
        Dim out As String = Path.Combine(Folder, "twice-out")
        Build(WriteBoard(Path.Combine(Folder, "first"), "delta"), out)
        ' The second batch's boards reuse the part files the first built.
        Dim second As String = Path.Combine(Folder, "second")
        WriteBoard(second, "epsilon")
        WriteBoard(second, "zeta")
        Dim saved() As String = Build(second, out)
        Assert.Equal({"delta.sldasm", "epsilon.sldasm", "zeta.sldasm"}, saved.Select(Function(f) Path.GetFileName(f)))
    End Sub

    <Fact>
    Public Sub ThePagesAnnotateButtonAddsANotePerInstanceWithTheChosenLabel()
        Dim asm As String = Build(WriteBoard(Path.Combine(Folder, "anno"), "gamma"), Path.Combine(Folder, "anno-out")).Single()
        App.OpenDoc(asm, 2)
        Addin.AddPMP()
        Assert.Equal(1, Addin.Tb0_FuncUpdate()) ' Open is enabled
        Addin.AnnoteComponents_Item()
        Assert.Equal(0, Addin.Tb0_FuncUpdate()) ' and disabled while the annotate page is shown
        Dim handler As PropertyManagerPage2Handler9 = CType(CType(App.ActivePage, PropertyManagerPage2).Handler, PropertyManagerPage2Handler9)
        handler.OnOptionCheck(4) ' primary label: the reference designator
        handler.OnGroupCheck(1, True) ' a secondary label
        handler.OnOptionCheck(7) ' secondary label: the reference designator again
        handler.OnComboboxSelectionChanged(12, 1) ' joined by "-"
        handler.OnButtonPress(13) ' annotate
        Dim notes As List(Of String) = CType(App.ActiveDoc, ModelDoc2).Notes.Select(Function(n) n.GetText()).ToList()
        Assert.Equal({"C1-C1", "J1-J1", "R1-R1", "R2-R2"}, notes.OrderBy(Function(n) n))
        handler.OnButtonPress(14) ' delete
        Assert.Empty(CType(App.ActiveDoc, ModelDoc2).Notes)
    End Sub

    <Fact>
    Public Sub ComponentInfoShowsTheSelectedComponentOfTheActiveAssembly()
        Dim boards As String = Path.Combine(Folder, "info")
        WriteBoard(boards, "alpha")
        WriteBoard(boards, "beta")
        ' Built earlier, in another session: this add-in has run no other command before Component info.
        Dim saved() As String = Build(boards, Path.Combine(Folder, "info-out"), New SwAddin)
        App.OpenDoc(saved(0), 2)
        App.OpenDoc(saved(1), 2)
        Assert.Contains("R1", ComponentInfo("RES-1"))
        App.ActivateDoc(saved(0))
        Assert.Contains("J1", ComponentInfo("alpha_CONN-1"))
        App.CloseDoc(saved(1))
        Assert.Contains("C1", ComponentInfo("CAP-1"))
    End Sub

    ''' <summary>Closes the Component info window, selects the component of the active assembly and asks for its
    ''' Component info; returns the texts the window shows.</summary>
    Private Function ComponentInfo(ByVal Name As String) As String()
        Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Name = "frmSWProperties").ToList().ForEach(Sub(f) f.Close())
        CType(CType(App.ActiveDoc, AssemblyDoc).GetComponentByName(Name), Component2).Select2(False, 0)
        Addin.ComponentInfo_Item()
        Return Shown(Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Name = "frmSWProperties"))
    End Function

    Private Shared Function Shown(ByVal Parent As Control) As String()
        Return Parent.Controls.Cast(Of Control)().Where(Function(c) c.Visible).SelectMany(Function(c) If(TypeOf c Is TextBox, {c.Text}, Shown(c))).ToArray()
    End Function

End Class
