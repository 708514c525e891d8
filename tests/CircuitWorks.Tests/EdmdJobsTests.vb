Imports cwOPTDEF
Imports cwUDTDEF
Imports CircuitWorks

''' <summary>
''' The main window's EDMD collaboration jobs on a small IDF board (R1 at (20, 20), J1 at (70, 30)) saved by
''' the program as an IDX baseline; the shared folder is one of the test's own.
''' </summary>
Public Class EdmdJobsTests
    Implements IDisposable

    Private Shared ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "cw-edmd-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Shared_ As String = Path.Combine(Folder, "shared-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Main As frmCWMain
    Private Shared ReadOnly App As Object
    Private ReadOnly SharedLibrary As String = clsLocalOptions.Instance.DatabasePath

    Shared Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Folder)
        Environment.SetEnvironmentVariable("APPDATA", Folder)
        Directory.CreateDirectory(Folder)
        App = CreateObject(clsOptions.OEMProgId)
    End Sub

    Public Sub New()
        Directory.CreateDirectory(Shared_)
        clsOptions.Instance.EDMDSharedFolder = Shared_
        clsOptions.Instance.UseEDMD = True
        ' A library of the test's own: the one in the machine's folder keeps parts and messages from earlier runs.
        clsLocalOptions.Instance.DatabasePath = Directory.CreateDirectory(Path.Combine(Shared_ & "-library")).FullName & Path.DirectorySeparatorChar
        belbeLor.clsLibrary.Instance().SetupCWLibrary()
        swCADFunc.clsSWFunc.CreateInstance(App)
        Main = New frmCWMain()
        Main.Show()
        Application.DoEvents()
        ' Only this window hears the shared folder: windows of other tests that were disposed unclosed still hold handlers.
        Dim ev As Reflection.FieldInfo = Messaging.GetField("MessageCreated", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)
        Dim handlers As [Delegate] = DirectCast(ev.GetValue(Nothing), [Delegate])
        ev.SetValue(Nothing, [Delegate].Combine(handlers.GetInvocationList().Where(Function(h) h.Target Is Main).ToArray()))
    End Sub

    Private Shared ReadOnly Messaging As Type = Type.GetType("cwEDMDUDT.Messaging, EDMD")

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing removes the window's handlers of the shared folder's events.
        CloseDialogs(Sub() Main.Close())
        Main.Dispose()
        Messaging.GetMethod("Stop").Invoke(Nothing, Nothing)
        clsLocalOptions.Instance.DatabasePath = SharedLibrary
        belbeLor.clsLibrary.Instance.SetupCWLibrary()
    End Sub

    Private Function Child() As frmCWChild
        Return Main.MdiChildren.OfType(Of frmCWChild)().Last()
    End Function

    ''' <summary>Opens the board, with the board file's lines given (its drilled holes), saves it as an IDX 2.0 baseline in the shared folder
    ''' (an archive with the IDZ format chosen) and opens that.</summary>
    Private Function OpenBaseline(ByVal Name As String, ParamArray Holes() As String) As clsECADRevisions
        Assert.True(Main.OpenECADFile(WriteIdf(Folder, Name, {
            ".ELECTRICAL", "RES R-10K MM 1", "0 0 0 0", "0 2.5 0 0", "0 2.5 1.3 0", "0 0 1.3 0", "0 0 0 0", ".END_ELECTRICAL",
            ".ELECTRICAL", "CONN J-2 MM 8", "0 0 0 0", "0 5 0 0", "0 5 2.5 0", "0 0 2.5 0", "0 0 0 0", ".END_ELECTRICAL"},
            {".BOARD_OUTLINE MCAD", "1.6", "0 0 0 0", "0 100 0 0", "0 100 50 0", "0 0 50 0", "0 0 0 0", ".END_BOARD_OUTLINE"}.Concat(Holes).Concat({
            ".PLACEMENT", "RES R-10K R1", "20 20 0 0 TOP PLACED", "CONN J-2 J1", "70 30 0 0 TOP PLACED", ".END_PLACEMENT"}))))
        Dim idx As String = Path.Combine(clsOptions.Instance.EDMDSharedFolder, Name & If(clsOptions.Instance.EDMDFileFormat = FileFormatOption.eIDZ, ".idz", ".idx"))
        Child().GetobjRevisions().ECADFilePath = idx
        Child().GetobjRevisions().SourceFormat = clsECADRevisions.eSourceFormat.EDMD_2_0
        Assert.True(Child().SaveECADFile(False))
        Child().ResetDirtyFlag()
        Child().Close()
        Assert.True(Main.OpenECADFile(idx))
        Return Child().GetobjRevisions()
    End Function

    ''' <summary>A new revision of the MCAD side, as Import Model makes it (no change list, review status or board id read
    ''' from a file), in which J1 is moved to (X, 30).</summary>
    Private Shared Sub MoveJ1(ByVal Revs As clsECADRevisions, ByVal X As Double)
        Dim rev As clsRevision = Revs.Revisions(Revs.nRevisions - 1).CopyOf()
        rev.RevisionID = 0
        rev.Owner = clsRevision.RevisionOwner.MCAD
        rev.EDMDChangeObject = Nothing
        rev.synchronised = False
        rev.objECAD.Boards(0).ID = ""
        For Each i As clsInstance In rev.objECAD.Boards(0).Components.SelectMany(Function(c) c.Instances)
            i.Status = clsInstance.RevisionStatus.None
        Next
        Dim j1 As clsInstance = rev.objECAD.Boards(0).Components.SelectMany(Function(c) c.Instances).Single(Function(i) i.RefDes = "J1")
        j1.Xpos = X
        j1.Changed = clsInstance.InstanceChanged.Moved
        Revs.AddExistingRevision(rev)
    End Sub

    ''' <summary>Runs the action, answering each dialog it shows with OK (or Answer), in the platform components' list
    ''' with the row whose description is Pick; returns their captions.</summary>
    Private Shared Function CloseDialogs(ByVal Action As Action, Optional ByVal SaveAs As String = Nothing, Optional ByVal Answer As DialogResult = DialogResult.OK, Optional ByVal Pick As String = Nothing, Optional ByVal Comment As String = "Board for review") As List(Of String)
        Dim captions As New List(Of String)
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                                              For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                       captions.Add(f.Text)
                                       If TypeOf f Is EDMDPushPull Then
                                           ' The collaborator is looked up by the start of the name.
                                           f.Controls.Find("txtUserName", True)(0).Text = "ECA"
                                           If f.Controls.Find("txtComments", True)(0).Enabled Then f.Controls.Find("txtComments", True)(0).Text = Comment
                                           DirectCast(f.Controls.Find("btnSearchUser", True)(0), Button).PerformClick()
                                           DirectCast(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                           Continue For
                                       End If
                                       If TypeOf f Is frmCreateNewPCBAssembly Then
                                           f.Controls.Find("txtERReleaseAssembly", True)(0).Text = "Board assembly"
                                           f.Controls.Find("txtEnterpriseItemNumber", True)(0).Text = "EIN-0001"
                                           DirectCast(f.Controls.Find("btnCreate", True)(0), Button).PerformClick()
                                           Continue For
                                       End If
                                       If TypeOf f Is frmSaveTo3DExperience Then
                                           DirectCast(f.Controls.Find("btnSaveTo3dexperince", True)(0), Button).PerformClick()
                                           Continue For
                                       End If
                                       ' The change report: saved as CSV (once), then closed.
                                       If TypeOf f Is frmEDMDReport AndAlso SaveAs IsNot Nothing Then
                                           Dim report As Form = f
                                           ' Clicked from the report's own loop, so that this timer goes on answering the dialogs it opens.
                                           If captions.Where(Function(c) c = f.Text).Count() = 1 Then
                                               report.BeginInvoke(Sub()
                                                                      DirectCast(report.Controls.Find("btnSaveAsCSV", True)(0), Button).PerformClick()
                                                                      report.DialogResult = Answer
                                                                  End Sub)
                                           End If
                                           Continue For
                                       End If
                                       If TypeOf f Is frmElectronicComponents AndAlso Pick IsNot Nothing Then
                                           Dim rows As ListView = DirectCast(f.Controls.Find("electronicCompsLstView", True)(0), ListView)
                                           rows.SelectedItems.Clear()
                                           rows.Items.Cast(Of ListViewItem)().Single(Function(i) i.SubItems(7).Text = Pick).Selected = True
                                       End If
                                       ' A file dialog: the path is typed and its Save button pressed.
                                       If SaveAs IsNot Nothing AndAlso SaveInFileDialog(f, SaveAs) Then Continue For
                                       f.DialogResult = Answer
                                   Next
                               End Sub
            t.Start()
            Action()
        End Using
        Return captions
    End Function

    Private Function SharedFiles() As String()
        Return Directory.GetFiles(Shared_, "*.idx", SearchOption.AllDirectories)
    End Function

    ''' <summary>The shared folder's rows in the Inbox (0) or Sent items (1) as their lists read them: file name and description.</summary>
    Private Function Mailbox(ByVal Box As Integer) As String()
        ' The shared folder's watcher has seen the files written by now.
        Threading.Thread.Sleep(2000)
        Dim rows As belbeLor.clsDatabase.Message() = belbeLor.clsDatabase.Message.FromDatabase(Shared_, True, Box = 1, Box)
        Return If(rows, {}).Select(Function(m) Path.GetFileName(m.Filename) & " " & m.Description).OrderBy(Function(r) r, StringComparer.Ordinal).ToArray()
    End Function

    <Fact>
    Public Sub SyncWritesTheMovedComponentToAChangeFileInTheSharedFolder()
        Dim revs As clsECADRevisions = OpenBaseline("moved")
        ' Two changes in a row, each synced before the ECAD side answers: each in a change file of its own, J1 where it put it.
        For Each x As Integer In {60, 50}
            MoveJ1(revs, x)
            CloseDialogs(Sub() Main.SyncToECAD(False))
            Assert.Equal("MCAD_response" & (revs.nRevisions - 1) & ".idx", revs.latest.EDMDChangeFile)
            Dim text As String = File.ReadAllText(Path.Combine(Shared_, revs.latest.EDMDChangeFile))
            Dim j1 As Integer = text.IndexOf("<foundation:Name>J1</foundation:Name>")
            Assert.True(j1 > 0)
            Assert.Contains("<property:Value>" & x & "</property:Value>", text.Substring(j1, 400))
        Next
        Assert.True(revs.Revisions.All(Function(r) r.synchronised))
        ' The saved baseline and the change files are the program's own: under Sent items with their files' descriptions,
        ' none in the Inbox; so again after the program is started anew.
        Dim sent As String() = {"MCAD_response1.idx PCB Design", "MCAD_response2.idx PCB Design", "moved.idx PCB Design"}
        Assert.Equal(sent, Mailbox(1))
        Assert.Empty(Mailbox(0))
        Dim Restart = Sub() CloseDialogs(Sub()
                                             Using again As New frmCWMain()
                                                 again.Show()
                                                 again.Close()
                                             End Using
                                         End Sub)
        Restart()
        Assert.Equal(sent, Mailbox(1))
        Assert.Empty(Mailbox(0))
        ' With the IDZ format chosen and the baseline an archive, built, with J1 moved in the host, imported and synced, the
        ' change goes into an archive of its own, or into the baseline's when changes are added to a file (the baseline is
        ' not written again), is the program's own and is mailed; opened anew, J1 is where it was moved.
        CloseDialogs(Sub() Child().Close(), Nothing, DialogResult.Yes)
        clsOptions.Instance.EDMDFileFormat = FileFormatOption.eIDZ
        clsOptions.Instance.EDMDCommunication = clsOptions.enumEDMDCommunication.ecMail
        Dim Assembly = Function() CType(CType(App.ActiveDoc, SolidWorks.Interop.sldworks.AssemblyDoc).GetComponents(True), Object())
        ' J1 moved by DX (m) in the host, then Import Model (its parts keep the package's ids) and Sync.
        Dim MoveJ1InHost = Sub(DX As Double)
                               Dim part As Object = Assembly().Single(Function(c) c.ComponentReference = "J1")
                               Dim d As Double() = CType(part.Transform2.ArrayData, Double())
                               d(9) += DX
                               part.Transform2 = App.GetMathUtility().CreateTransform(d)
                               ImportModel()
                               Dim imported As clsECADRevisions = Child().GetobjRevisions()
                               Assert.Equal(imported.Revisions(0).objECAD.Boards(0).GetAllInstances(False).Select(Function(i) i.ID), imported.latest.objECAD.Boards(0).GetAllInstances(False).Select(Function(i) i.ID))
                               Assert.Single(CloseDialogs(Sub() Main.SyncToECAD(False)))
                           End Sub
        ' The shared folder's archives, each with its .idx entries.
        Dim Archives = Function() Directory.GetFiles(clsOptions.Instance.EDMDSharedFolder).Select(Function(f) Path.GetFileName(f) & ":" & String.Join("+", EDMD.Zip.GetFilesInZip(f, "*.idx").OrderBy(Function(e) e))).OrderBy(Function(f) f).ToArray()
        Try
            For Each mode As HandleChangeOption In {HandleChangeOption.eCreateNew, HandleChangeOption.eUpdate}
                clsOptions.Instance.EDMDChangeFiles = mode
                clsOptions.Instance.EDMDSharedFolder = Directory.CreateDirectory(Path.Combine(Shared_, mode.ToString())).FullName
                Dim outbox As String = Directory.CreateDirectory(Path.Combine(Folder, "outbox-" & Guid.NewGuid().ToString("N"))).FullName
                Environment.SetEnvironmentVariable("MAPI_OUTBOX", outbox)
                For Each p As String In {"BoardPath", "OutlinePath", "ComponentPath", "AssyModelsPath"}
                    GetType(clsLocalOptions).GetProperty(p).SetValue(clsLocalOptions.Instance, Directory.CreateDirectory(Path.Combine(Folder, "models-" & mode.ToString())).FullName & Path.DirectorySeparatorChar)
                Next
                ' No ECAD partner yet, as on a fresh install: the archive tells it.
                clsOptions.Instance.NewIDX3ECADPARTNER = Nothing
                Dim Started As DateTime = DateTime.Now
                revs = OpenBaseline("zipped")
                App.CloseAllDocuments(True)
                CloseDialogs(Sub() Click("btnToCAD"))
                ' The change is stamped (to the second) later than the baseline.
                Threading.Thread.Sleep(1000)
                MoveJ1InHost(-0.01)
                revs = Child().GetobjRevisions()
                Assert.Equal("zipped.idx", revs.Revisions(0).EDMDChangeFile)
                Assert.Equal(If(mode = HandleChangeOption.eCreateNew, {"MCAD_response1.idz:MCAD_response1.idx", "zipped.idz:zipped.idx"}, {"zipped.idz:MCAD_response1.idx+zipped.idx"}), Archives())
                ' The ECAD side's answer (J1 at 55; an archive, or a plain file when changes are added to a file) waits for
                ' Accept; then Build Model moves J1 and keeps R1 and the board, and the next change (J1 5 mm more) is synced.
                Dim n As Integer = DropEcadChange(revs, mode = HandleChangeOption.eCreateNew)
                Dim tree As TreeView = Child().ctlUDTTree2.GetECADTreeView()
                tree.SelectedNode = AllNodes(tree.Nodes).Single(Function(x) Convert.ToString(x.Tag) = (n + 2) & ",RV,0,0")
                tree.ContextMenuStrip.Show(tree, Point.Empty)
                Assert.True(tree.ContextMenuStrip.Items("mnuAcceptChange").Enabled)
                tree.ContextMenuStrip.Items("mnuAcceptChange").PerformClick()
                tree.ContextMenuStrip.Close()
                CloseDialogs(Sub() Click("btnToCAD"))
                Assert.Equal({"", "J1", "R1"}, Assembly().Select(Function(c) CStr(c.ComponentReference)).OrderBy(Function(r) r))
                Assert.Equal(0.055, CType(Assembly().Single(Function(c) c.ComponentReference = "J1").Transform2.ArrayData, Double())(9), 6)
                ' Stamped (to the second) later than the answer.
                Threading.Thread.Sleep(1000)
                MoveJ1InHost(-0.005)
                ' And one more before the ECAD side answers (J1 5 mm more again), into an archive of its own, or the board's,
                ' stamped later than that one (an archive's entry's time is to 2 s).
                Threading.Thread.Sleep(2000)
                MoveJ1InHost(-0.005)
                ' Each revision's change date is the time of the file that holds it on disk (an archive's entry's, to 2 s).
                Assert.All(Child().GetobjRevisions().Revisions, Sub(r) Assert.InRange(r.EDMDChangedDate, Started.AddSeconds(-2), DateTime.Now))
                Dim written As String = Path.Combine(clsOptions.Instance.EDMDSharedFolder, If(mode = HandleChangeOption.eCreateNew, "MCAD_response4.idz", "zipped.idz"))
                Assert.Equal(File.GetLastWriteTime(written), Child().GetobjRevisions().latest.EDMDChangedDate)
                ' Its row under Sent items bears the time of that write, also when the change is added to the board's archive.
                Assert.Equal(File.GetLastWriteTime(written).Ticks.ToString(), belbeLor.clsDatabase.Message.FromDatabase(written, True, True, 1).Single(Function(m) m.Filename = written).Timestamp)
                Assert.Equal(If(mode = HandleChangeOption.eCreateNew, {"MCAD_response1.idz", "MCAD_response3.idz", "MCAD_response4.idz"}, {"zipped.idz", "zipped.idz", "zipped.idz"}), Directory.GetFiles(outbox, "*.idz", SearchOption.AllDirectories).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
                CloseDialogs(Sub() Child().Close(), Nothing, DialogResult.Yes)
                CloseDialogs(Sub() Assert.True(Main.OpenECADFile(Path.Combine(clsOptions.Instance.EDMDSharedFolder, "zipped.idz"))))
                Assert.Equal(60.0, Child().GetobjRevisions().Revisions(1).objECAD.Boards(0).Components.SelectMany(Function(c) c.Instances).Single(Function(i) i.RefDes = "J1").Xpos)
                ' Each revision is named after its own entry: J1 where that one put it.
                Dim j1s As New Dictionary(Of String, Double) From {{"zipped.idx", 70}, {"MCAD_response1.idx", 60}, {"ECAD_change2.idx", 55}, {"MCAD_response3.idx", 50}, {"MCAD_response4.idx", 45}}
                Assert.All(Child().GetobjRevisions().Revisions, Sub(r) Assert.Equal(j1s(r.EDMDChangeFile), r.objECAD.Boards(0).Components.SelectMany(Function(c) c.Instances).Single(Function(i) i.RefDes = "J1").Xpos))
                Assert.Equal("MCAD_response4.idx", Child().GetobjRevisions().latest.EDMDChangeFile)
                ' Then J1 moved 5 mm more and synced: only that change is written and mailed, the archives of the earlier ones
                ' stay as they were.
                Dim alone As String = If(mode = HandleChangeOption.eCreateNew, "MCAD_response5.idz", "zipped.idz")
                Dim Times = Function() Directory.GetFiles(clsOptions.Instance.EDMDSharedFolder, "*.idz").Where(Function(f) Path.GetFileName(f) <> alone).Select(Function(f) f & File.GetLastWriteTime(f).Ticks).OrderBy(Function(f) f).ToArray()
                Dim kept As String() = Times()
                Environment.SetEnvironmentVariable("MAPI_OUTBOX", Directory.CreateDirectory(outbox & "-again").FullName)
                MoveJ1(Child().GetobjRevisions(), 40)
                CloseDialogs(Sub() Main.SyncToECAD(False))
                Assert.Equal({alone}, Directory.GetFiles(outbox & "-again", "*.idz", SearchOption.AllDirectories).Select(Function(f) Path.GetFileName(f)))
                Assert.Equal(kept, Times())
                CloseDialogs(Sub() Child().Close(), Nothing, DialogResult.Yes)
            Next
            Assert.Contains("MCAD_response1.idz PCB Design", Mailbox(1))
            Assert.Equal({"ECAD_change2.idx PCB Design", "ECAD_change2.idz PCB Design"}, Mailbox(0))
            ' Started anew on the folder of both, the table is rebuilt: the program's own archives under Sent items, the answers in the Inbox.
            sent = Mailbox(1)
            clsOptions.Instance.EDMDSharedFolder = Shared_
            Restart()
            Assert.Equal(sent, Mailbox(1))
            Assert.Equal({"ECAD_change2.idx PCB Design", "ECAD_change2.idz PCB Design"}, Mailbox(0))
            ' A MENTOR partner's archive (3.0, one .idx entry; a trace on the board's layer), opened: its layer and trace are
            ' read; built, J1 moved in the host, imported and synced with changes added to a file: the change goes into that
            ' archive, and each revision is dated by its archive's entry, as again when the board is opened anew.
            clsOptions.Instance.EDMDChangeFiles = HandleChangeOption.eUpdate
            clsOptions.Instance.EDMDFileFormat = FileFormatOption.eIDX
            clsOptions.Instance.EDMDSharedFolder = Directory.CreateDirectory(Path.Combine(Folder, "mentor-" & Guid.NewGuid().ToString("N"))).FullName
            OpenBaseline("mentor", ".PLACEMENT", "RES R-10K R2", "30 20 0 0 TOP PLACED", ".END_PLACEMENT")
            Dim trace As clsTrace = Child().GetobjRevisions().objECAD.Boards(0).AddTrace()
            trace.Name = "GND"
            With trace.Shape.AddExtrusion()
                .ExtrudeType = clsExtrusion.enmExtrudeType.ePadstackVertical
                With .AddLineSegment()
                    .x1 = 10 : .y1 = 10 : .x2 = 40 : .y2 = 10
                End With
            End With
            Child().GetobjRevisions().objECAD.Layers(0).AddExistingTrace(trace)
            clsOptions.Instance.NewIDX3ECADPARTNER = "MENTOR"
            Child().GetobjRevisions().SourceFormat = clsECADRevisions.eSourceFormat.EDMD_3_0
            Assert.True(Child().SaveECADFile(False))
            Dim mentor As String = Child().GetobjRevisions().ECADFilePath
            Child().ResetDirtyFlag()
            Child().Close()
            clsOptions.Instance.EDMDFileFormat = FileFormatOption.eIDZ
            clsOptions.Instance.EDMDSharedFolder = Directory.CreateDirectory(Path.Combine(Shared_, "mentor")).FullName
            clsOptions.Instance.NewIDX3ECADPARTNER = Nothing
            Dim opened As DateTime = DateTime.Now
            ' The board's archive, arriving in the shared folder, written by the creator system given.
            Dim Arrives = Sub(Creator As String) EDMD.Zip.CreateZipFromStream("Mentor Board.idx", Path.Combine(clsOptions.Instance.EDMDSharedFolder, "Mentor Board.idz"), True, New MemoryStream(System.Text.Encoding.UTF8.GetBytes(System.Text.RegularExpressions.Regex.Replace(File.ReadAllText(mentor), "<foundation:CreatorSystem>[^<]*<", "<foundation:CreatorSystem>" & Creator & "<"))))
            Arrives("Mentor Graphics Xpedition Enterprise")
            Dim OpenMentor = Function() CloseDialogs(Sub() Assert.True(Main.OpenECADFile(Path.Combine(clsOptions.Instance.EDMDSharedFolder, "Mentor Board.idz"))))
            ' It opens with no message box, its revision tree showing the trace and the Components node (Import Model and Sync show none either).
            Assert.Empty(OpenMentor())
            Child().ShowSplitTree()
            Dim nodes As TreeNode() = AllNodes(Child().ctlUDTTree2.GetECADTreeView().Nodes).ToArray()
            Assert.Equal("GND", nodes.Single(Function(n) CStr(n.Tag).EndsWith(",TR,1,0")).Text)
            Assert.Single(nodes, Function(n) CStr(n.Tag).EndsWith(",CO,0,0"))
            Assert.Equal("MENTOR", clsOptions.Instance.NewIDX3ECADPARTNER)
            Dim read As clsUDTDEF = Child().GetobjRevisions().objECAD
            Assert.Equal(1.6, read.Layers.Single().height, 6)
            Assert.Equal({40.0}, read.Layers(0).Traces.Select(Function(t) t.Shape.Extrusions(0).LineSegments(0).x2))
            App.CloseAllDocuments(True)
            CloseDialogs(Sub() Click("btnToCAD"))
            ' The change is stamped (to the second) later than the baseline.
            Threading.Thread.Sleep(1000)
            MoveJ1InHost(-0.01)
            Assert.Equal({"Mentor Board.idz:MCAD_response1.idx+Mentor Board.idx"}, Archives())
            For Each again As Boolean In {False, True}
                Assert.Equal({"Mentor Board.idx", "MCAD_response1.idx"}, Child().GetobjRevisions().Revisions.Select(Function(r) r.EDMDChangeFile))
                Assert.All(Child().GetobjRevisions().Revisions, Sub(r) Assert.InRange(r.EDMDChangedDate, opened.AddSeconds(-2), DateTime.Now))
                ' The change holds what it was sent with: every part (R2, a second of R1's package) with its package's height, the
                ' layer and the board outline's extrusion.
                With Child().GetobjRevisions().Revisions(1).objECAD
                    Assert.Equal({"J1 8", "R1 1", "R2 1", "1.6", "1.6"}, .Boards(0).Components.SelectMany(Function(c) c.Instances.Select(Function(i) i.RefDes & " " & c.Height)).OrderBy(Function(r) r).Concat(.Layers.Select(Function(l) l.height).Concat({.Boards(0).Shape.Extrusions(0).Height()}).Select(Function(h) CStr(Math.Round(h, 6)))))
                End With
                CloseDialogs(Sub() Child().Close(), Nothing, DialogResult.Yes)
                If Not again Then OpenMentor()
            Next
            ' With a new file for each change and either partner (the MENTOR partner's archive, or the program's own, read as
            ' CADENCE's): each change synced after the board is opened anew is the only one written and mailed, and opened
            ' anew, the board reads every revision back.
            clsOptions.Instance.EDMDChangeFiles = HandleChangeOption.eCreateNew
            For Each creator As String In {"Mentor Graphics Xpedition Enterprise", "SOLIDWORKS"}
                clsOptions.Instance.EDMDSharedFolder = Directory.CreateDirectory(Path.Combine(Shared_, creator)).FullName
                clsOptions.Instance.NewIDX3ECADPARTNER = Nothing
                Arrives(creator)
                For Each x As Integer In {60, 50}
                    ' Each change is stamped later than the archive before it (an archive's entry's time is to 2 s).
                    Threading.Thread.Sleep(2000)
                    OpenMentor()
                    Dim outbox As String = Directory.CreateDirectory(Path.Combine(clsOptions.Instance.EDMDSharedFolder & "-outbox", CStr(x))).FullName
                    Environment.SetEnvironmentVariable("MAPI_OUTBOX", outbox)
                    MoveJ1(Child().GetobjRevisions(), x)
                    CloseDialogs(Sub() Main.SyncToECAD(False))
                    Assert.Equal({"MCAD_response" & (Child().GetobjRevisions().nRevisions - 1) & ".idz"}, Directory.GetFiles(outbox, "*.idz", SearchOption.AllDirectories).Select(Function(f) Path.GetFileName(f)))
                    CloseDialogs(Sub() Child().Close(), Nothing, DialogResult.Yes)
                Next
                OpenMentor()
                Assert.Equal({70.0, 60.0, 50.0}, Child().GetobjRevisions().Revisions.Select(Function(r) r.objECAD.Boards(0).Components.SelectMany(Function(c) c.Instances).Single(Function(i) i.RefDes = "J1").Xpos))
                CloseDialogs(Sub() Child().Close(), Nothing, DialogResult.Yes)
            Next
        Finally
            clsOptions.Instance.EDMDFileFormat = FileFormatOption.eIDX
            clsOptions.Instance.EDMDChangeFiles = HandleChangeOption.eCreateNew
            ' The host as it was, with no assembly open.
            App.CloseAllDocuments(True)
        End Try
    End Sub

    <Fact>
    Public Sub SyncAddsEachChangeToOneFileWhenChangesAreAddedToAFile()
        clsOptions.Instance.EDMDChangeFiles = HandleChangeOption.eUpdate
        Try
            Dim revs As clsECADRevisions = OpenBaseline("onefile")
            ' The changes are stamped (to the second) later than the baseline.
            Threading.Thread.Sleep(1000)
            clsOptions.Instance.EDMDCommunication = clsOptions.enumEDMDCommunication.ecMail
            Dim outbox As String = Directory.CreateDirectory(Path.Combine(Folder, "outbox-" & Guid.NewGuid().ToString("N"))).FullName
            Environment.SetEnvironmentVariable("MAPI_OUTBOX", outbox)
            MoveJ1(revs, 60)
            CloseDialogs(Sub() Main.SyncToECAD(False))
            ' The ECAD side answers with a change of its own, which is accepted; its file is left as it is.
            DropEcadChange(revs)
            revs = Child().GetobjRevisions()
            revs.latest.SetRevisionStatus(clsRevision.RevisionStatus.Accepted, True)
            Dim answer As String = File.ReadAllText(Path.Combine(Shared_, "ECAD_change2.idx"))
            MoveJ1(revs, 50)
            CloseDialogs(Sub() Main.SyncToECAD(False))
            Assert.Equal({"ECAD_change2.idx", "MCAD_change.idx", "onefile.idx"}, SharedFiles().Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal))
            Assert.Equal(answer, File.ReadAllText(Path.Combine(Shared_, "ECAD_change2.idx")))
            ' Both changes are in its list, each once, and each Sync mailed it.
            Dim text As String = File.ReadAllText(Path.Combine(Shared_, "MCAD_change.idx"))
            For Each change As String In {"MCAD_response1.idx", "MCAD_response3.idx"}
                Assert.Single(System.Text.RegularExpressions.Regex.Matches(text, "id=""" & change & "::TRANSACTION1"""))
            Next
            Dim mailed As String() = Directory.GetFiles(outbox, "MCAD_change.idx", SearchOption.AllDirectories)
            Assert.Equal(2, mailed.Length)
            Assert.Equal(text, File.ReadAllText(mailed.Max()))
            Assert.Equal({"MCAD_change.idx PCB Design", "onefile.idx PCB Design"}, Mailbox(1))
            Assert.Equal({"ECAD_change2.idx PCB Design"}, Mailbox(0))
            ' Opened anew, as after a restart (no IDX file read yet), the file gives a revision for each change, with
            ' the board's outline and each part once, J1 where that change put it.
            Child().ResetDirtyFlag()
            CloseDialogs(Sub() Child().Close())
            EDMD.EDMDMain.HasIDXFile = False
            CloseDialogs(Sub() Assert.True(Main.OpenECADFile(Path.Combine(Shared_, "onefile.idx"))))
            Dim changes As List(Of clsBoard) = Child().GetobjRevisions().Revisions.Where(Function(r) r.EDMDChangeFile = "MCAD_change.idx").Select(Function(r) r.objECAD.Boards(0)).ToList()
            Assert.Equal({60.0, 50.0}, changes.Select(Function(b) b.Components.SelectMany(Function(c) c.Instances).Single(Function(i) i.RefDes = "J1").Xpos))
            For Each b As clsBoard In changes
                Assert.Equal({"J1", "R1"}, b.Components.SelectMany(Function(c) c.Instances).Select(Function(i) i.RefDes).OrderBy(Function(r) r))
                Assert.Equal(1, b.Shape.nExtrusions)
            Next
        Finally
            clsOptions.Instance.EDMDChangeFiles = HandleChangeOption.eCreateNew
        End Try
    End Sub

    <Fact>
    Public Sub EachChangeSyncedAtOnceSendsAndHoldsBackOnlyItsOwnItems()
        ' Two changes synced at once, OK in the list of changes with the items given unticked in each.
        Dim Sync = Sub(Unticked As String())
                       MoveJ1(Child().GetobjRevisions(), 60)
                       MoveJ1(Child().GetobjRevisions(), 50)
                       Using ok As New Timer With {.Interval = 100}
                           AddHandler ok.Tick, Sub()
                                                   For Each f As frmEDMDChanges In Application.OpenForms.OfType(Of frmEDMDChanges)().ToList()
                                                       Dim changes = f.tvChanges.Nodes.Cast(Of DevComponents.AdvTree.Node)().Where(Function(n) n.Nodes.Count > 0).ToList()
                                                       For i As Integer = 0 To Unticked.Length - 1
                                                           changes(i).Nodes.Cast(Of DevComponents.AdvTree.Node)().Single(Function(n) n.Text = Unticked(i)).Cells(0).Checked = False
                                                       Next
                                                       f.btnOK.PerformClick()
                                                   Next
                                               End Sub
                           ok.Start()
                           Main.SyncToECAD(False)
                       End Using
                   End Sub
        ' J1 unticked in the first, R1 in the second: the items held back from the second make the new revision, the
        ' board and its R1 alone.
        Dim revs As clsECADRevisions = OpenBaseline("unticked")
        Sync({"J1", "R1"})
        Assert.Equal(4, revs.nRevisions)
        Assert.Equal({"", "R1"}, revs.latest.objECAD.Boards(0).Instances.Select(Function(i) i.RefDes))
        Assert.Equal({"J1"}, revs.Revisions(2).objECAD.Boards(0).GetAllInstances(False).Select(Function(i) i.RefDes))
        ' The board read from its IDF files and synced to a MENTOR partner: each change file holds its own two parts' changes.
        CloseDialogs(Sub() Child().Close(), Nothing, DialogResult.Yes)
        clsOptions.Instance.NewIDX3ECADPARTNER = "MENTOR"
        Try
            Assert.True(Main.OpenECADFile(Path.Combine(Folder, "unticked.emn")))
            Sync({})
            For Each change As String In {"MCAD_change1.idx", "MCAD_change2.idx"}
                Dim text As String = File.ReadAllText(Directory.GetFiles(Shared_, change, SearchOption.AllDirectories).Single())
                Assert.Equal(2, System.Text.RegularExpressions.Regex.Matches(text, "<computational:Changes ").Count)
            Next
        Finally
            clsOptions.Instance.NewIDX3ECADPARTNER = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub SyncWithNoChangeWritesNothing()
        OpenBaseline("same")
        Dim before As String() = SharedFiles()
        Dim captions As List(Of String) = CloseDialogs(Sub() Main.SyncToECAD(False))
        Assert.Empty(captions)
        Assert.Equal(before, SharedFiles())
    End Sub

    <Fact>
    Public Sub AFileThatIsNotIdxOpenedWhileABoardIsOpenIsReportedAndTheBoardKeepsItsFile()
        Dim revs As clsECADRevisions = OpenBaseline("kept")
        Dim dir As String = Directory.CreateDirectory(Path.Combine(Folder, "Other")).FullName
        EDMD.Zip.CreateZipFromStream("readme.txt", Path.Combine(dir, "No Answer.idz"), True, New MemoryStream())
        ' A text named .idx or .idz, or an archive with no .idx, read first for its partner (none stored): the load-errors
        ' window names the file as a bad EDMD file; no window opens and the board's file stays its own.
        For Each other As String In {"Not An Answer.idx", "Not An Answer.idz", "No Answer.idz"}.Select(Function(n) Path.Combine(dir, n))
            If Not File.Exists(other) Then File.WriteAllText(other, "this is not an IDX file")
            clsOptions.Instance.NewIDX3ECADPARTNER = Nothing
            Dim shown As New List(Of String)
            Using t As New Timer With {.Interval = 50}
                AddHandler t.Tick, Sub() Application.OpenForms.OfType(Of frmLoadErrors)().ToList().ForEach(Sub(f) shown.AddRange(Descendants(f).OfType(Of ListView)().Single().Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(2).Text)))
                t.Start()
                Assert.Single(CloseDialogs(Sub() Assert.False(Main.OpenECADFile(other))))
            End Using
            Assert.Equal({"FATAL: BadEDMDFile " & other}, shown.Distinct())
            Assert.Single(Main.MdiChildren)
            Assert.Equal(Path.Combine(Shared_, "kept.idx"), revs.ECADFilePath)
        Next
    End Sub

    <Fact>
    Public Sub ThePushedBaselineIsPulledByTheCollaboratorFromThePlatform()
        Dim users As New Dictionary(Of String, String) From {{"mcad", "ticket-m"}, {"ecad", "ticket-e"}}
        Using server As New PlatformServer.PlatformServer(PlatformServer.PlatformServer.FreePort(), users)
            server.Start()
            Environment.SetEnvironmentVariable("CW_PLATFORM_PORT", server.Port.ToString())
            ' With the IDZ format chosen (no IDX file read yet), the board is pushed as an archive.
            clsOptions.Instance.EDMDFileFormat = FileFormatOption.eIDZ
            EDMD.EDMDMain.HasIDXFile = False
            Try
                ' The board's assembly, open in the host, is on the platform.
                Dim asm As String = Path.Combine(Folder, "board.sldasm")
                File.WriteAllText(asm, "# CAD document" & vbLf & "TYPE" & vbTab & "2" & vbLf & "PLMID" & vbTab & "ASM-0001" & vbLf)
                App.OpenDoc6(asm, 2, 0, "", 0, 0)
                OpenBaseline("pushed")
                Dim pushed As String = Path.Combine(Shared_, "pushed.idz")
                SignIn("mcad", "ticket-m")
                CloseDialogs(Sub() Main.TriggerBtnPushClick())
                Dim received As String = Path.Combine(Folder, "received-" & Guid.NewGuid().ToString("N"))
                Directory.CreateDirectory(received)
                clsOptions.Instance.EDMDSharedFolder = received
                SignIn("ecad", "ticket-e")
                CloseDialogs(Sub() Main.TriggerBtnPullClick())
                Assert.Equal(File.ReadAllBytes(pushed), File.ReadAllBytes(Path.Combine(received, "pushed.idz")))
                CloseDialogs(Sub() Assert.True(Main.OpenECADFile(Path.Combine(received, "pushed.idz"))))
                ' A new PCB assembly gets a shared folder of its own, named after its item number, where the next Push writes the board.
                clsOptions.Instance.EDMDSharedBaseFolder = Folder
                CloseDialogs(Sub() Main.CreateAndOpenNewPCBAssembly())
                CloseDialogs(Sub() Main.TriggerBtnPushClick())
                Assert.True(File.Exists(Path.Combine(Folder, "EIN-0001", "pushed.idz")))
                ' Push records the board it writes in the sent box before writing it, so the folder's watcher, which runs, leaves it
                ' alone; the row shows the comment the board was pushed with.
                Dim sent As belbeLor.clsDatabase.Message = belbeLor.clsDatabase.Message.FromDatabase(Path.Combine(Folder, "EIN-0001"), True, True, 1).Single()
                Assert.Equal(Path.Combine(Folder, "EIN-0001", "pushed.idz"), sent.Filename)
                Assert.Equal("Board for review", sent.Description)
            Finally
                clsOptions.Instance.EDMDFileFormat = FileFormatOption.eIDX
                Environment.SetEnvironmentVariable("CW_PLATFORM_PORT", Nothing)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ABaselinePulledFromThePlatformOpensWhenNoBoardIsOpenAndThePickedComponentIsTheOneFound()
        Dim users As New Dictionary(Of String, String) From {{"mcad", "ticket-m"}, {"ecad", "ticket-e"}}
        Using server As New PlatformServer.PlatformServer(PlatformServer.PlatformServer.FreePort(), users)
            server.Start()
            Environment.SetEnvironmentVariable("CW_PLATFORM_PORT", server.Port.ToString())
            Try
                Dim asm As String = Path.Combine(Folder, "delivered.sldasm")
                File.WriteAllText(asm, "# CAD document" & vbLf & "TYPE" & vbTab & "2" & vbLf & "PLMID" & vbTab & "ASM-0002" & vbLf)
                App.OpenDoc6(asm, 2, 0, "", 0, 0)
                OpenBaseline("delivered")
                SignIn("mcad", "ticket-m")
                CloseDialogs(Sub() Main.TriggerBtnPushClick())
                ' The user closes the active window each time.
                CloseDialogs(Sub()
                                 While Main.MdiChildren.Length > 0
                                     Child().Activate()
                                     Child().Close()
                                 End While
                             End Sub, Nothing, DialogResult.Yes)
                Dim received As String = Path.Combine(Folder, "received-" & Guid.NewGuid().ToString("N"))
                Directory.CreateDirectory(received)
                clsOptions.Instance.EDMDSharedFolder = received
                Messaging.GetMethod("Reset").Invoke(Nothing, New Object() {received, False})
                ' Only this window hears a baseline arrive, as in New for the other event.
                Dim ev As Reflection.FieldInfo = Messaging.GetField("OpenBaseline", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)
                ev.SetValue(Nothing, [Delegate].Combine(DirectCast(ev.GetValue(Nothing), [Delegate]).GetInvocationList().Where(Function(h) h.Target Is Main).ToArray()))
                SignIn("ecad", "ticket-e")
                CloseDialogs(Sub()
                                 Main.TriggerBtnPullClick()
                                 Dim t As DateTime = DateTime.Now
                                 While DateTime.Now < t.AddSeconds(10) AndAlso Main.MdiChildren.Length = 0
                                     Application.DoEvents()
                                 End While
                             End Sub)
                Assert.Equal(Path.Combine(received, "delivered.idx"), Child().GetobjRevisions().ECADFilePath)
                ' Two electronic components of the part number on the platform: the one picked is the one whose id comes back.
                Dim client As Object = GetType(frmCWMain).GetField("platformClient", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Main)
                Dim ids As List(Of String) = Enumerable.ToList(Of String)(client.CreateNewPLMPCBComponents(New List(Of Tuple(Of String, String, String)) From {Tuple.Create("R-10K", "", "1"), Tuple.Create("R-10K", "", "2")}))
                Dim args As Object() = {"R-10K", "", ""}
                CloseDialogs(Sub() GetType(frmCWMain).GetMethod("GetElectronicPhysicalComponent", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Main, args))
                Assert.Equal(ids(0), args(2))
            Finally
                Environment.SetEnvironmentVariable("CW_PLATFORM_PORT", Nothing)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub BuiltModelsSavedOnThePlatformOpenFromTheLibraryAsTheDocumentsTheHostDownloads()
        Dim users As New Dictionary(Of String, String) From {{"mcad", "ticket-m"}}
        Using server As New PlatformServer.PlatformServer(PlatformServer.PlatformServer.FreePort(), users)
            server.Start()
            Environment.SetEnvironmentVariable("CW_PLATFORM_PORT", server.Port.ToString())
            Try
                ' Model folders of the test's own (its library is, as for every test here).
                Dim models As String = Directory.CreateDirectory(Path.Combine(Folder, "models-" & Guid.NewGuid().ToString("N"))).FullName & Path.DirectorySeparatorChar
                For Each p As String In {"BoardPath", "OutlinePath", "ComponentPath", "AssyModelsPath"}
                    GetType(clsLocalOptions).GetProperty(p).SetValue(clsLocalOptions.Instance, models)
                Next
                SignIn("mcad", "ticket-m")
                OpenBaseline("saved")
                ' Build Model, then Save in the save-to-platform dialog.
                CloseDialogs(Sub() Click("btnToCAD"))
                Dim part As String = Path.Combine(models, "RES" & clsOptions.Instance.CADPartExt)
                Dim res As clsComponent = belbeLor.clsLibrary.Instance().GetAllComponents(False).Single(Function(c) c.Name = "RES")
                Assert.NotEqual("", res.swDocID)
                Assert.NotEqual("Temp", belbeLor.clsLibrary.Instance().GetAllComponents(False).Single(Function(c) c.Type = clsBaseComponent.ComponentType.BOARD).swDocID)
                ' Opened from the library, the models closed in the host: the host downloads the document of that id into its cache and opens it.
                Dim OpenFromLibrary = Function() As String
                                          App.CloseAllDocuments(True)
                                          Using library As New cwLibrary.frmMain()
                                              library.Show()
                                              Application.DoEvents()
                                              Dim list As ListView = GetType(cwLibrary.frmMain).GetProperty("ComponentList", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(library)
                                              list.SelectedItems.Clear()
                                              list.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "RES").Selected = True
                                              CloseDialogs(Sub() GetType(cwLibrary.frmMain).GetMethod("OpenComponent", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(library, Nothing))
                                          End Using
                                          Return CType(App.ActiveDoc, SolidWorks.Interop.sldworks.ModelDoc2).GetPathName()
                                      End Function
                Dim opened As String = OpenFromLibrary()
                Assert.NotEqual(part, opened)
                Assert.Equal(res.swDocID, App.GetFilePLMID(opened))
                Assert.Equal(File.ReadAllText(part), File.ReadAllText(opened))
                ' Tree > Associate on RES with the platform's component of its part number, which holds another part: the
                ' library row holds that part and the component's id, and Open opens that part.
                Dim other As String = Path.Combine(models, "RES_bob" & clsOptions.Instance.CADPartExt)
                File.WriteAllText(other, "# CAD document" & vbLf & "TYPE" & vbTab & "1" & vbLf)
                Assert.True(swCADFunc.clsSWFunc.Instance().SaveFilesOnPlatformWithoutOpen({other}))
                Dim client As Object = GetType(frmCWMain).GetField("platformClient", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Main)
                Dim item As String = Enumerable.Single(Of String)(client.CreateNewPLMPCBComponents(New List(Of Tuple(Of String, String, String)) From {Tuple.Create("R-10K", "Bob's", "3")}))
                client.AddPartsReferenceToElectronicComponent(item, New List(Of Tuple(Of String, String, String)) From {Tuple.Create("RES package", "", "4")}, New List(Of String) From {App.GetFilePLMID(other)})
                Dim tree As TreeView = Descendants(Child().ctlUDTTree).OfType(Of TreeView)().First(Function(t) t.Visible)
                tree.SelectedNode = AllNodes(tree.Nodes).First(Function(n) n.Text = "RES")
                tree.ContextMenuStrip.Show(tree, Point.Empty)
                tree.ContextMenuStrip.Close()
                CloseDialogs(Sub() tree.ContextMenuStrip.Items("mnuAssociate").PerformClick(), Nothing, DialogResult.OK, "Bob's")
                res = belbeLor.clsLibrary.Instance().GetAllComponents(False).Single(Function(c) c.Name = "RES")
                Assert.Equal(item, res.swDocID)
                Assert.Equal(Path.GetFileName(other), Path.GetFileName(res.CADPath))
                Assert.Equal(File.ReadAllText(other), File.ReadAllText(OpenFromLibrary()))
            Finally
                Environment.SetEnvironmentVariable("CW_PLATFORM_PORT", Nothing)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TheRoundFromTheMcadSideBuildsImportsSyncsRevertsAndReviewsAChange()
        ' The host as started, with no document open; model folders, a receiver and mail as set in the options.
        App.CloseAllDocuments(True)
        For Each p As String In {"BoardPath", "OutlinePath", "ComponentPath", "AssyModelsPath"}
            GetType(clsLocalOptions).GetProperty(p).SetValue(clsLocalOptions.Instance, Directory.CreateDirectory(Path.Combine(Folder, "models")).FullName & Path.DirectorySeparatorChar)
        Next
        clsOptions.Instance.EDMDReceiverEmail = "ecad@example.com"
        clsOptions.Instance.EDMDCommunication = clsOptions.enumEDMDCommunication.ecMail
        Dim outbox As String = Directory.CreateDirectory(Path.Combine(Folder, "outbox")).FullName
        Environment.SetEnvironmentVariable("MAPI_OUTBOX", outbox)
        Dim revs As clsECADRevisions = OpenBaseline("round", ".DRILLED_HOLES", "3 5 5 NPTH BOARD MTG MCAD", "3 95 45 NPTH BOARD MTG MCAD", ".END_DRILLED_HOLES")
        ' 1. Build Model: the board part and both components.
        CloseDialogs(Sub() Click("btnToCAD"))
        Dim asm As SolidWorks.Interop.sldworks.AssemblyDoc = CType(App.ActiveDoc, SolidWorks.Interop.sldworks.AssemblyDoc)
        Dim comps As Object() = CType(asm.GetComponents(True), Object())
        Assert.Equal(3, comps.Length)
        ' The board part as saved, but for its save history.
        Dim boardPart = Function()
                            Dim part As Object = CType(CType(App.ActiveDoc, SolidWorks.Interop.sldworks.AssemblyDoc).GetComponents(True), Object()).Single(Function(c) c.ComponentReference = "").GetModelDoc2()
                            part.Save3(0, 0, 0)
                            Return File.ReadAllLines(part.GetPathName()).Where(Function(l) Not l.StartsWith("HISTORY")).ToArray()
                        End Function
        Dim built As String() = boardPart()
        ' 2. J1 moved in the host, then Import Model.
        Dim j1 As Object = comps.Single(Function(c) c.ComponentReference = "J1")
        Dim d As Double() = CType(j1.Transform2.ArrayData, Double())
        d(9) -= 0.01
        j1.Transform2 = App.GetMathUtility().CreateTransform(d)
        ImportModel()
        revs = Child().GetobjRevisions()
        Assert.Equal(2, revs.nRevisions)
        Assert.Equal(clsRevision.RevisionOwner.MCAD, revs.Revisions(1).Owner)
        AssertJ1Moved(revs.Revisions(1), 10, clsInstance.InstanceChanged.MOVED)
        ' Its parts keep the package's ids, which the change file names.
        Assert.Equal(revs.Revisions(0).objECAD.Boards(0).GetAllInstances(False).Select(Function(i) i.ID), revs.Revisions(1).objECAD.Boards(0).GetAllInstances(False).Select(Function(i) i.ID))
        Assert.True(RibbonItem(Main.RibbonMain, "btnSync").Enabled)
        Assert.Contains(AllNodes(Child().ctlUDTTree2.GetECADTreeView().Nodes), Function(n) n.Text.StartsWith(cwLanguage.clsLanguage.langStr(1313) & " 1"))
        ' Build Model builds that change anew: the board part named, extruded and cut as built first.
        CloseDialogs(Sub() Click("btnToCAD"))
        Assert.Equal(built, boardPart())
        ' 3. Sync, OK in its list of changes: the change file in the shared folder, under Sent items and mailed.
        Using ok As New Timer With {.Interval = 100}
            AddHandler ok.Tick, Sub() Application.OpenForms.OfType(Of frmEDMDChanges)().ToList().ForEach(Sub(f) f.btnOK.PerformClick())
            ok.Start()
            Click("btnSync")
        End Using
        Dim change As String = revs.Revisions(1).EDMDChangeFile
        Assert.True(File.Exists(Path.Combine(Shared_, change)))
        Assert.True(revs.Revisions.All(Function(r) r.synchronised))
        Assert.Single(Directory.GetFiles(outbox, change, SearchOption.AllDirectories))
        ' The shared folder's watcher has seen the file by now.
        Threading.Thread.Sleep(2000)
        Click("btnSentItems")
        Dim sent As DevComponents.AdvTree.AdvTree = GetType(frmCWMain).GetField("_tvProgress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Main)
        Assert.Contains(sent.Nodes.Cast(Of DevComponents.AdvTree.Node)(), Function(n) n.Cells.Cast(Of DevComponents.AdvTree.Cell)().Any(Function(c) c.Text.EndsWith(change)))
        ' Closed and opened again from its files, the board reads the synchronised change as the MCAD side's: J1 moved,
        ' both holes where they were, through the board, under the revision in the tree.
        CloseDialogs(Sub() Child().Close(), Nothing, DialogResult.Yes)
        CloseDialogs(Sub() Assert.True(Main.OpenECADFile(Path.Combine(Shared_, "round.idx"))))
        AssertJ1Moved(Child().GetobjRevisions().Revisions(1), 10, clsInstance.InstanceChanged.MOVED)
        Assert.Equal({"5,5,1.6", "95,45,1.6"}, Child().GetobjRevisions().Revisions(1).objECAD.Boards(0).NonPlatedHoles.Select(Function(h) h.Xpos & "," & h.Ypos & "," & Math.Round(h.Shape.Extrusions(0).Height(), 6)))
        Assert.Contains(AllNodes(Child().ctlUDTTree2.GetECADTreeView().Nodes).Single(Function(n) n.Text.StartsWith(cwLanguage.clsLanguage.langStr(1313) & " 1")).Nodes.Cast(Of TreeNode)(), Function(n) Convert.ToString(n.Tag).EndsWith(",NH,0,0"))
        ' 4. Build Model marks the synchronised change modelled, leaves the board part, its holes with it, as it was and offers Revert MCAD Changes.
        CloseDialogs(Sub() Click("btnToCAD"))
        Dim J1X = Function() CType(CType(CType(App.ActiveDoc, SolidWorks.Interop.sldworks.AssemblyDoc).GetComponents(True), Object()).Single(Function(c) c.ComponentReference = "J1").Transform2.ArrayData, Double())(9)
        Assert.Equal(0.06, J1X(), 6)
        Assert.Equal(built, boardPart())
        Assert.True(RibbonItem(Main.RibbonMain, "btnRevertMCADChanges").Enabled)
        ' 5. A change of the other side after that build: reloaded, reviewed in the tree, reported and rejected. Build Model leaves it out: J1 and
        ' the board part, both holes cut, as they were. Undone, the change waits again; accepted, Build Model builds it: J1 moved, the board
        ' outline extruded 1.6 mm and the hole at (5, 5) alone cut through it.
        ReviewsAnEcadChange(Child().GetobjRevisions())
        Assert.True(RibbonItem(Main.RibbonMain, "btnToCAD").Enabled)
        CloseDialogs(Sub() Click("btnToCAD"))
        Assert.Equal(0.06, J1X(), 6)
        Assert.Equal(built, boardPart())
        RevisionMenu(2, "mnuUndoChange")
        Assert.False(RibbonItem(Main.RibbonMain, "btnToCAD").Enabled)
        RevisionMenu(2, "mnuAcceptChange")
        Dim buildsTheChange = Sub()
                                  Assert.True(RibbonItem(Main.RibbonMain, "btnToCAD").Enabled)
                                  CloseDialogs(Sub() Click("btnToCAD"))
                                  Assert.Equal(0.055, J1X(), 6)
                                  Dim records As String()() = boardPart().Select(Function(l) l.Split(vbTab(0))).ToArray()
                                  Assert.Equal({"0 0.0016", "1 0.0016"}, records.Where(Function(r) r(0) = "EXTRUDE").Select(Function(r) r(6) & " " & r(2)))
                                  Assert.Equal({"C;0.005,0.005,0"}, records.Where(Function(r) r(0) = "SEG" AndAlso r(5).StartsWith("C;")).Select(Function(r) String.Join(";", r(5).Split(";"c).Take(2))))
                              End Sub
        buildsTheChange()
        ' Opened again from its files, the board shows the change as received, its decision not yet sent, and the hole
        ' it deleted as deleted.
        CloseDialogs(Sub() Child().Close(), Nothing, DialogResult.Yes)
        CloseDialogs(Sub() Assert.True(Main.OpenECADFile(Path.Combine(Shared_, "round.idx"))))
        AssertJ1Moved(Child().GetobjRevisions().Revisions(2), 5, clsInstance.InstanceChanged.MOVED)
        Assert.Contains(AllNodes(Child().ctlUDTTree2.GetECADTreeView().Nodes), Function(n) n.Text = cwLanguage.clsLanguage.langStr(1313) & " 2 (" & cwLanguage.clsLanguage.langStr(1350) & ")")
        Assert.Equal({"5,5,False", "95,45,True"}, Child().GetobjRevisions().Revisions(2).objECAD.Boards(0).NonPlatedHoles.Select(Function(h) h.Xpos & "," & h.Ypos & "," & (h.Instances(0).Changed = clsInstance.InstanceChanged.Deleted)))
        ' 6. Accepted in the tree, Build Model builds the change so again; Import Model then reads the one hole left, and no deleted one.
        RevisionMenu(2, "mnuAcceptChange")
        buildsTheChange()
        ImportModel()
        Assert.Equal({"5,5,False"}, Child().GetobjRevisions().latest.objECAD.Boards(0).NonPlatedHoles.Select(Function(h) h.Xpos & "," & h.Ypos & "," & (h.Instances(0).Changed = clsInstance.InstanceChanged.Deleted)))
        ' 7. Sync and Build Model; Revert MCAD Changes, asked, deletes that change's file, opens the board from the rest and builds it.
        Assert.True(RibbonItem(Main.RibbonMain, "btnSync").Enabled)
        CloseDialogs(Sub() Click("btnSync"))
        CloseDialogs(Sub() Click("btnToCAD"))
        Assert.True(RibbonItem(Main.RibbonMain, "btnRevertMCADChanges").Enabled)
        Assert.Single(CloseDialogs(Sub() Click("btnRevertMCADChanges"), Nothing, DialogResult.Yes))
        Assert.Equal({"ECAD_change2.idx", "MCAD_response1.idx", "round.idx"}, SharedFiles().Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal))
        Assert.Equal(3, Child().GetobjRevisions().nRevisions)
        Assert.Equal(0.055, J1X(), 6)
    End Sub

    ''' <summary>
    ''' The electrical side moves J1 in a second copy of the board and the program writes that change file; dropped
    ''' in the shared folder (as an archive with AsArchive), Yes at the reload prompt adds its revision to the open
    ''' board. Returns the number of revisions before it.
    ''' </summary>
    Private Function DropEcadChange(ByVal Revs As clsECADRevisions, Optional ByVal AsArchive As Boolean = False) As Integer
        Dim other As String = Directory.CreateDirectory(Path.Combine(Folder, "ecad-" & Guid.NewGuid().ToString("N"))).FullName
        Dim copy As String = Path.Combine(other, Path.GetFileName(Revs.Revisions(0).ECADFilePath))
        File.Copy(Revs.Revisions(0).ECADFilePath, copy)
        Assert.True(Main.OpenECADFile(copy))
        Dim ecad As clsECADRevisions = Child().GetobjRevisions()
        MoveJ1(ecad, 55)
        ' A new revision of the other side, stamped (to the second) later than the baseline.
        With ecad.Revisions(ecad.nRevisions - 1)
            .Owner = clsRevision.RevisionOwner.ECAD
            .ECADFilePath = ""
            .objECAD.Boards(0).ID = ""
            ' It also deletes the board's hole at (95, 45), where it has one.
            For Each h As clsHole In .objECAD.Boards(0).NonPlatedHoles.Where(Function(x) x.Xpos = 95)
                h.Instances(0).Changed = clsInstance.InstanceChanged.Deleted
            Next
        End With
        Threading.Thread.Sleep(1000)
        Dim version As EDMD.Namespaces.EDMDSchemaVersion = CType(clsOptions.Instance.EDMDExportVersion, EDMD.Namespaces.EDMDSchemaVersion)
        Dim written As EDMD.EDMDMain() = Nothing
        ' Written as a plain file of its own, whichever format and change-file mode are chosen.
        Dim format As FileFormatOption = clsOptions.Instance.EDMDFileFormat
        Dim mode As HandleChangeOption = clsOptions.Instance.EDMDChangeFiles
        clsOptions.Instance.EDMDFileFormat = FileFormatOption.eIDX
        clsOptions.Instance.EDMDChangeFiles = HandleChangeOption.eCreateNew
        EDMD.EDMDMain.GetRevisionsToBeSaved(other, ".idx", ecad, EDMD.EDMDBase.UnitsEnumFromExportUnits(clsOptions.Instance.EDMDExportUnits), EDMD.EDMDBase.AngularUnitsEnum.euDegrees,
                                            version, clsOptions.Instance.GetEDMDDecimalDelimiter(), clsOptions.Instance.EDMDRotate, written)
        written.Last().Save(written.Last().fileName, False, False, version, clsOptions.Instance.GetEDMDDecimalDelimiter(), False)
        clsOptions.Instance.EDMDFileFormat = format
        clsOptions.Instance.EDMDChangeFiles = mode
        Child().ResetDirtyFlag()
        Child().Close()
        Dim text As String = System.Text.RegularExpressions.Regex.Replace(File.ReadAllText(written.Last().fileName), "<foundation:CreatorSystem>[^<]*<", "<foundation:CreatorSystem>ECAD<")
        Dim n As Integer = Revs.nRevisions
        Dim archive As String = Path.Combine(other, "ECAD_change" & n & ".idz")
        If AsArchive Then EDMD.Zip.CreateZipFromStream("ECAD_change" & n & ".idx", archive, True, New MemoryStream(System.Text.Encoding.UTF8.GetBytes(text)))
        Dim captions As List(Of String) = CloseDialogs(Sub()
                                                           If AsArchive Then File.Copy(archive, Path.Combine(clsOptions.Instance.EDMDSharedFolder, Path.GetFileName(archive))) Else File.WriteAllText(Path.Combine(clsOptions.Instance.EDMDSharedFolder, "ECAD_change" & n & ".idx"), text)
                                                           Dim t As DateTime = DateTime.Now
                                                           While DateTime.Now < t.AddSeconds(10) AndAlso Child().GetobjRevisions().nRevisions = n
                                                               Application.DoEvents()
                                                           End While
                                                       End Sub, Nothing, DialogResult.Yes)
        ' The reload prompt, once (the reader's own load error boxes have no caption).
        Assert.Single(captions, Function(c) c <> "")
        Return n
    End Function

    ''' <summary>
    ''' A change of the electrical side (DropEcadChange) keeps Build Model off while it waits and shows its revision in the board's tree, where it is accepted,
    ''' undone and rejected; the report saved as CSV gives the revision's status and date, and J1's status, as the tree does.
    ''' </summary>
    Private Sub ReviewsAnEcadChange(ByVal Revs As clsECADRevisions)
        Dim n As Integer = DropEcadChange(Revs)
        ' The new revision's node in the board window's revision tree.
        Dim tree As TreeView = Child().ctlUDTTree2.GetECADTreeView()
        Dim node = Function() AllNodes(tree.Nodes).Single(Function(x) Convert.ToString(x.Tag) = (n + 2) & ",RV,0,0")
        ' The 3.0 reader marks a part it found in the earlier revision Changed.
        AssertJ1Moved(Child().GetobjRevisions().Revisions(n), 5, clsInstance.InstanceChanged.Changed)
        ' Build Model stays off while the change waits for review.
        Assert.False(RibbonItem(Main.RibbonMain, "btnToCAD").Enabled)
        RevisionMenu(n, "mnuAcceptChange")
        Assert.Equal(cwLanguage.clsLanguage.langStr(1313) & " " & n & " (" & cwLanguage.clsLanguage.langStr(1372) & ")", node().Text)
        RevisionMenu(n, "mnuUndoChange")
        Assert.Equal(cwLanguage.clsLanguage.langStr(1313) & " " & n & " (" & cwLanguage.clsLanguage.langStr(1350) & ")", node().Text)
        RevisionMenu(n, "mnuRejectChange")
        Assert.Equal(cwLanguage.clsLanguage.langStr(1313) & " " & n & " (" & cwLanguage.clsLanguage.langStr(1338) & ")", node().Text)
        Dim csv As String = Path.Combine(Folder, "review-" & Guid.NewGuid().ToString("N") & ".csv")
        CloseDialogs(Sub() RevisionMenu(n, "mnuShowReport"), csv)
        Dim changed As DateTime = DateTime.Parse(node().ToolTipText.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Single(Function(l) l.StartsWith("Change Date: ")).Substring(13))
        Dim line As String = File.ReadAllLines(csv).Single(Function(l) l.StartsWith(""""",""Change" & n & """"))
        Assert.Contains("""" & changed.ToShortDateString() & " " & changed.ToShortTimeString() & """", line)
        Assert.Contains("""Rejected""", line)
        Assert.Contains("""Rejected""", File.ReadAllLines(csv).Last(Function(l) l.StartsWith(""""",""J1""")))
    End Sub

    ''' <summary>Clicks an item of the context menu of revision N's node in the board window's revision tree.</summary>
    Private Sub RevisionMenu(ByVal N As Integer, ByVal Item As String)
        Dim tree As TreeView = Child().ctlUDTTree2.GetECADTreeView()
        tree.SelectedNode = AllNodes(tree.Nodes).Single(Function(x) Convert.ToString(x.Tag) = (N + 2) & ",RV,0,0")
        tree.ContextMenuStrip.Show(tree, Point.Empty)
        tree.ContextMenuStrip.Items(Item).PerformClick()
        tree.ContextMenuStrip.Close()
    End Sub

    ''' <summary>In the revision J1 reads as moved by DX in X (previous less current), no other part moved, and no part
    ''' as added.</summary>
    Private Shared Sub AssertJ1Moved(ByVal Rev As clsRevision, ByVal DX As Double, ByVal ParamArray Moved() As clsInstance.InstanceChanged)
        Dim instances As List(Of clsInstance) = Rev.objECAD.Boards(0).Components.SelectMany(Function(c) c.Instances).ToList()
        Assert.Contains(instances.Single(Function(i) i.RefDes = "J1").Changed, Moved)
        Assert.DoesNotContain(instances, Function(i) i.Changed = clsInstance.InstanceChanged.ADDED)
        For Each i As clsInstance In instances
            Assert.Equal(If(i.RefDes = "J1", DX, 0), i.dLocation.Xpos, 6)
            Assert.Equal(0, i.dLocation.Ypos, 6)
        Next
    End Sub

    Private Sub Click(ByVal Name As String)
        RibbonItem(Main.RibbonMain, Name).RaiseClick()
    End Sub

    ''' <summary>Import Model, which brings up no dialog; the export wizard, where the host's task pane shows it (not for an assembly built here, set up
    ''' as it was built): Next, Next, Finish.</summary>
    Private Sub ImportModel()
        Assert.Empty(CloseDialogs(Sub() Click("btnFromCAD")))
        Dim pane = Function(f As String) GetType(swCADFunc.clsSWFunc).GetField(f, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(swCADFunc.clsSWFunc.Instance())
        If pane("swTaskPane") Is Nothing Then Return
        Dim press = Sub(Id As Integer) Descendants(pane("_objExpWizard")).OfType(Of Button)().Single(Function(b) b.Text = cwLanguage.clsLanguage.langStr(Id)).PerformClick()
        press(1258)
        press(1258)
        CloseDialogs(Sub() press(1763))
    End Sub

    ''' <summary>The host's platform session becomes this user's; the window signs in again.</summary>
    Private Sub SignIn(ByVal User As String, ByVal Ticket As String)
        Environment.SetEnvironmentVariable("CW_PLATFORM_USER", User)
        Environment.SetEnvironmentVariable("CW_PLATFORM_TICKET", Ticket)
        CloseDialogs(Sub() Main.TriggerBtnRefreshConnectionClick())
    End Sub

    ''' <summary>A change with a board cut-out added on the MCAD side, which has no name yet, lists the cut-out under its identifier.</summary>
    <Fact>
    Public Sub TheChangeListShowsANewBoardCutoutByItsIdentifier()
        Dim rev As clsRevision = New clsECADRevisions().AddRevision()
        Dim cutout As clsExtrusion = rev.objECAD.AddBoard().Shape.AddExtrusion()
        cutout.Identifier = "CUTOUT_7"
        cutout.SingleInstance = New clsInstance With {.Changed = clsInstance.InstanceChanged.ADDED}
        Dim change As New LORRELIO.EDMDMain With {.MessageType = "Change", .changes = New LORRELIO.EDMDChanges With {.AbstractChanges = {New LORRELIO.EDMDAbstractChange()}}}
        Using f As New frmEDMDChanges({change}, {rev})
            Assert.Equal({"CUTOUT_7"}, f.tvChanges.Nodes(0).Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) n.Text))
        End Using
    End Sub

    <Fact>
    Public Sub PushRefusesACollaboratorNameTypedOverTheOneFound()
        Dim users As New Dictionary(Of String, String) From {{"mcad", "ticket-m"}, {"ecad", "ticket-e"}}
        Using server As New PlatformServer.PlatformServer(PlatformServer.PlatformServer.FreePort(), users)
            server.Start()
            Environment.SetEnvironmentVariable("CW_PLATFORM_PORT", server.Port.ToString())
            Try
                Dim asm As String = Path.Combine(Folder, "retyped.sldasm")
                File.WriteAllText(asm, "# CAD document" & vbLf & "TYPE" & vbTab & "2" & vbLf & "PLMID" & vbTab & "ASM-0003" & vbLf)
                App.OpenDoc6(asm, 2, 0, "", 0, 0)
                OpenBaseline("retyped")
                SignIn("mcad", "ticket-m")
                ' The collaborator is found, then another name is typed over it and OK pressed; the push dialog, seen again, is
                ' cancelled, and every other dialog closed with OK.
                Dim seen As Boolean = False
                Using t As New Timer With {.Interval = 100}
                    AddHandler t.Tick, Sub()
                                           For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                               If TypeOf f Is EDMDPushPull AndAlso Not seen Then
                                                   seen = True
                                                   f.Controls.Find("txtUserName", True)(0).Text = "ECA"
                                                   DirectCast(f.Controls.Find("btnSearchUser", True)(0), Button).PerformClick()
                                                   f.Controls.Find("txtUserName", True)(0).Text = "Someone else"
                                                   ' Pressed from the dialog's own loop, so that this timer goes on answering the dialogs it opens.
                                                   Dim push As Form = f
                                                   push.BeginInvoke(Sub() DirectCast(push.Controls.Find("btnOK", True)(0), Button).PerformClick())
                                               Else
                                                   f.DialogResult = If(TypeOf f Is EDMDPushPull, DialogResult.Cancel, DialogResult.OK)
                                               End If
                                           Next
                                       End Sub
                    t.Start()
                    Main.TriggerBtnPushClick()
                End Using
                Assert.True(seen)
                ' Nothing reached the collaborator found.
                Dim received As String = Path.Combine(Folder, "received-" & Guid.NewGuid().ToString("N"))
                Directory.CreateDirectory(received)
                clsOptions.Instance.EDMDSharedFolder = received
                SignIn("ecad", "ticket-e")
                CloseDialogs(Sub() Main.TriggerBtnPullClick())
                Assert.Empty(Directory.GetFiles(received, "retyped.*"))
            Finally
                Environment.SetEnvironmentVariable("CW_PLATFORM_PORT", Nothing)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ACommentWithAnAmpersandIsPushedInAFileThatReadsAsXml()
        Dim users As New Dictionary(Of String, String) From {{"mcad", "ticket-m"}, {"ecad", "ticket-e"}}
        Using server As New PlatformServer.PlatformServer(PlatformServer.PlatformServer.FreePort(), users)
            server.Start()
            Environment.SetEnvironmentVariable("CW_PLATFORM_PORT", server.Port.ToString())
            Try
                Dim asm As String = Path.Combine(Folder, "ampersand.sldasm")
                File.WriteAllText(asm, "# CAD document" & vbLf & "TYPE" & vbTab & "2" & vbLf & "PLMID" & vbTab & "ASM-0003" & vbLf)
                App.OpenDoc6(asm, 2, 0, "", 0, 0)
                OpenBaseline("ampersand")
                SignIn("mcad", "ticket-m")
                ' Push, with the comment "Fit & finish" typed in its dialog.
                CloseDialogs(Sub() Main.TriggerBtnPushClick(), Comment:="Fit & finish")
                Dim pushed As Xml.Linq.XDocument = Xml.Linq.XDocument.Load(Path.Combine(Shared_, "ampersand.idx"))
                Assert.Equal("Fit & finish", pushed.Descendants().First(Function(e) e.Name.LocalName = "Description").Value)
            Finally
                Environment.SetEnvironmentVariable("CW_PLATFORM_PORT", Nothing)
            End Try
        End Using
    End Sub

End Class
