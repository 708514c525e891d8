Imports cwOPTDEF
Imports cwUDTDEF
Imports CircuitWorks
Imports DevComponents.DotNetBar

''' <summary>
''' The main window as the start creates it (connected to the CAD host stand-in), with a small IDF
''' board written by the test: R1 (2.5 x 1.3 mm, 1 mm high) at (20, 20) and J1 (5 x 2.5 mm, 8 mm
''' high) at (70, 30) on a 100 x 50 mm board.
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    Private Shared ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "cw-main-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Main As frmCWMain

    Shared Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Folder)
        Environment.SetEnvironmentVariable("APPDATA", Folder)
        Directory.CreateDirectory(Folder)
        swCADFunc.clsSWFunc.CreateInstance(CreateObject(clsOptions.OEMProgId))
    End Sub

    Public Sub New()
        Main = New frmCWMain()
        Main.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Main.Dispose()
    End Sub

    Private Shared Function WriteBoard(ByVal Name As String) As String
        Return WriteIdf(Folder, Name, {
            ".ELECTRICAL", "RES R-10K MM 1", "0 0 0 0", "0 2.5 0 0", "0 2.5 1.3 0", "0 0 1.3 0", "0 0 0 0", ".END_ELECTRICAL",
            ".MECHANICAL", "CONN J-2 MM 8", "0 0 0 0", "0 5 0 0", "0 5 2.5 0", "0 0 2.5 0", "0 0 0 0", ".END_MECHANICAL"},
            {".BOARD_OUTLINE MCAD", "1.6", "0 0 0 0", "0 100 0 0", "0 100 50 0", "0 0 50 0", "0 0 0 0", ".END_BOARD_OUTLINE",
            ".PLACEMENT", "RES R-10K R1", "20 20 0 0 TOP PLACED", "CONN J-2 J1", "70 30 0 0 TOP PLACED", ".END_PLACEMENT"})
    End Function

    ''' <summary>The IDF 3.0 pair of the IDX tests: a 120 x 70 mm board 1.6 mm thick with a 20 x 10 mm cut-out and a round one 8 mm across at (90, 55), R1 and
    ''' R2 (RES0805), C1 (CAP0603), U1 (SOIC8) on the bottom, J1 mechanical, two non-plated holes and a plated one, a
    ''' note and a placement keep-out.</summary>
    Private Shared Function WriteIdxBoard(ByVal Name As String) As String
        Return WriteIdf(Folder, Name, {
            ".ELECTRICAL", "RES0805 RC0805-10K MM 0.6", "0 -1 -0.6 0", "0 1 -0.6 0", "0 1 0.6 0", "0 -1 0.6 0", "0 -1 -0.6 0", ".END_ELECTRICAL",
            ".ELECTRICAL", "CAP0603 CC0603-100N MM 0.8", "0 -0.8 -0.4 0", "0 0.8 -0.4 0", "0 0.8 0.4 0", "0 -0.8 0.4 0", "0 -0.8 -0.4 0", ".END_ELECTRICAL",
            ".ELECTRICAL", "SOIC8 LM358 MM 1.75", "0 -2.5 -2 0", "0 2.5 -2 0", "0 2.5 2 0", "0 -2.5 2 0", "0 -2.5 -2 0", ".END_ELECTRICAL",
            ".MECHANICAL", "CONN2 J-2 MM 8", "0 0 0 0", "0 5 0 0", "0 5 2.5 0", "0 0 2.5 0", "0 0 0 0", ".END_MECHANICAL"},
            {".BOARD_OUTLINE MCAD", "1.6", "0 0 0 0", "0 120 0 0", "0 120 70 0", "0 0 70 0", "0 0 0 0",
            "1 50 30 0", "1 70 30 0", "1 70 40 0", "1 50 40 0", "1 50 30 0", "2 90 55 0", "2 94 55 360", ".END_BOARD_OUTLINE",
            ".DRILLED_HOLES", "3 5 5 NPTH BOARD MTG MCAD", "3 115 65 NPTH BOARD MTG MCAD", "1.2 60 60 PTH BOARD VIA ECAD", ".END_DRILLED_HOLES",
            ".NOTES", "10 62 2 20 ""Board note""", ".END_NOTES",
            ".PLACE_KEEPOUT MCAD", "BOTH 0", "0 85 10 0", "0 105 10 0", "0 105 25 0", "0 85 25 0", "0 85 10 0", ".END_PLACE_KEEPOUT",
            ".PLACEMENT", "RES0805 RC0805-10K R1", "20 20 0 0 TOP PLACED", "RES0805 RC0805-10K R2", "20 30 0 90 TOP PLACED",
            "CAP0603 CC0603-100N C1", "30 20 0 0 TOP PLACED", "SOIC8 LM358 U1", "40 50 0 180 BOTTOM PLACED",
            "CONN2 J-2 J1", "100 40 0 0 TOP PLACED", ".END_PLACEMENT"})
    End Function

    ''' <summary>What the IDX tests compare of a board: thickness, keep-outs, outline and cut-out, part heights and placements,
    ''' holes and notes.</summary>
    Private Shared Function Described(ByVal b As clsBoard) As List(Of String)
        Dim d As New List(Of String) From {"thickness " & b.Height, "placement keep-outs " & b.nCompKeepOuts & " of " & b.nKeepouts}
        d.AddRange(b.Shape.Extrusions.Select(Function(e) If(e.ExtrudeType = clsExtrusion.enmExtrudeType.Extrude, "outline " & e.zMin & ".." & e.zMax, "cut-out") &
                                                 String.Concat(e.LineSegments.Select(Function(s) " " & Math.Round(s.x1, 3) & "," & Math.Round(s.y1, 3)))))
        d.AddRange(b.Components.SelectMany(Function(c) c.Instances.Select(Function(i) _
            String.Join(" ", i.RefDes, c.Name, Math.Round(c.Shape.Extrusions(0).zMax, 3), Math.Round(i.Xpos, 3), Math.Round(i.Ypos, 3), Math.Round(i.Rotation, 3), If(i.OnTop, "top", "bottom")))).OrderBy(Function(x) x))
        d.AddRange(b.PlatedHoles.Select(Function(h) "plated " & Hole(h)).Concat(b.NonPlatedHoles.Select(Function(h) "non-plated " & Hole(h))).OrderBy(Function(x) x))
        d.AddRange(b.Notes.Select(Function(n) String.Join(" ", n.Text, n.Xpos, n.Ypos)))
        Return d
    End Function

    ''' <summary>A drilled hole's centre and diameter.</summary>
    Private Shared Function Hole(ByVal h As clsHole) As String
        Dim circle As clsLineSegment = h.Shape.Extrusions(0).LineSegments(0)
        Return String.Join(" ", Math.Round(h.Instances(0).Xpos + circle.x1, 3), Math.Round(h.Instances(0).Ypos + circle.y1, 3), Math.Round(circle.Diameter, 3))
    End Function

    ''' <summary>Saves the IDX board in Format as .idx and as .idz, each in a folder of its own, and opens the file:
    ''' the board comes back as it was saved, with no message.</summary>
    Private Sub SavesAsIdxAndOpensTheSameBoard(ByVal Format As clsECADRevisions.eSourceFormat)
        ' As on a first start: no ECAD partner chosen yet.
        clsOptions.Instance.NewIDX3ECADPARTNER = Nothing
        clsOptions.Instance.UseNewIDX3Project = True
        For Each ext As String In {"idx", "idz"}
            Dim name As String = Format.ToString() & ext
            Assert.True(Main.OpenECADFile(WriteIdxBoard(name)))
            Dim revs As clsECADRevisions = Main.MdiChildren.OfType(Of frmCWChild)().Last().GetobjRevisions()
            Dim saved As List(Of String) = Described(revs.objECAD.Boards(0))
            revs.ECADFilePath = Path.Combine(Directory.CreateDirectory(Path.Combine(Folder, name)).FullName, "board." & ext)
            revs.SourceFormat = Format
            Assert.True(Main.MdiChildren.OfType(Of frmCWChild)().Last().SaveECADFile(False))
            ' Closed as after the save button; open, it would take the file as a new revision of the same board.
            Main.MdiChildren.OfType(Of frmCWChild)().Last().ResetDirtyFlag()
            Main.MdiChildren.OfType(Of frmCWChild)().Last().Close()
            Dim opened As Boolean
            Assert.Empty(CloseDialogs(Sub() opened = Main.OpenECADFile(revs.ECADFilePath)))
            Assert.True(opened)
            Assert.Equal(saved, Described(Main.MdiChildren.OfType(Of frmCWChild)().Last().GetobjRevisions().objECAD.Boards(0)))
        Next
    End Sub

    Private Function Child() As frmCWChild
        Return Main.MdiChildren.OfType(Of frmCWChild)().Single()
    End Function

    ''' <summary>Pixels of the board window's preview drawn neither in the back colour (its corner)
    ''' nor in the board's colour (its middle, where nothing is placed): the components.</summary>
    Private Function ComponentPixels() As Integer
        Dim p As Control = Child().ctlPreview
        Using bmp As New Bitmap(p.Width, p.Height)
            p.DrawToBitmap(bmp, New Rectangle(0, 0, p.Width, p.Height))
            Dim back As Integer = bmp.GetPixel(0, 0).ToArgb(), board As Integer = bmp.GetPixel(p.Width \ 2, p.Height \ 2).ToArgb()
            Dim n As Integer = 0
            For x As Integer = 0 To bmp.Width - 1
                For y As Integer = 0 To bmp.Height - 1
                    Dim c As Integer = bmp.GetPixel(x, y).ToArgb()
                    If c <> back AndAlso c <> board Then n += 1
                Next
            Next
            Return n
        End Using
    End Function

    ''' <summary>
    ''' Runs the action, closing each dialog it shows (OK when it has one); a file dialog saves as SaveAs
    ''' in the file type numbered FilterIndex. Returns their captions.
    ''' </summary>
    Private Function CloseDialogs(ByVal Action As Action, Optional ByVal SaveAs As String = Nothing, Optional ByVal FilterIndex As Integer = 1) As List(Of String)
        Dim captions As New List(Of String)
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                       captions.Add(f.Text)
                                       ' Mono's file dialog: the file type and name are chosen and Save pressed.
                                       If SaveAs IsNot Nothing AndAlso SaveInFileDialog(f, SaveAs, FilterIndex) Then Continue For
                                       f.DialogResult = DialogResult.OK
                                   Next
                               End Sub
            t.Start()
            Action()
        End Using
        Return captions
    End Function

    <Fact>
    Public Sub OpensAnIdfPairIntoABoardWindowWithTreeAndPreview()
        Assert.True(Main.OpenECADFile(WriteBoard("pair")))
        Dim c As frmCWChild = Child()
        Assert.Equal("pair.emn", c.Text)
        Dim nodes As IEnumerable(Of String) = Descendants(c.ctlUDTTree).OfType(Of TreeView)().SelectMany(Function(t) AllNodes(t.Nodes)).Select(Function(n) n.Text)
        Assert.Contains(nodes, Function(n) n.Contains("R1"))
        Assert.Contains(nodes, Function(n) n.Contains("J1"))
        Assert.True(ComponentPixels() > 0)
    End Sub

    <Fact>
    Public Sub SavesTheBoardAsCwxAndOpensItAgain()
        Main.OpenECADFile(WriteBoard("saved"))
        Dim revs As clsECADRevisions = Child().GetobjRevisions()
        Dim cwx As String = Path.Combine(Folder, "saved.cwx")
        revs.ECADFilePath = cwx
        revs.SourceFormat = clsECADRevisions.eSourceFormat.Cwx
        Assert.True(Child().SaveECADFile(False))
        Assert.True(Main.OpenECADFile(cwx))
        Dim reopened As frmCWChild = Main.MdiChildren.OfType(Of frmCWChild)().Last()
        Assert.Equal("saved.cwx", reopened.Text)
        Dim b As clsBoard = reopened.GetobjRevisions().objECAD.Boards(0)
        Assert.Equal({"J1", "R1"}, b.Components.SelectMany(Function(x) x.Instances).Select(Function(x) x.RefDes).OrderBy(Function(x) x))
        Assert.Equal(8, b.Components.Single(Function(x) x.Instances(0).RefDes = "J1").Height, 3)
    End Sub

    ''' <summary>A hole keep-out and a test point keep-out selected in the tree show the outline panel, and a name typed there is kept when the tree's selection moves on.</summary>
    <Fact>
    Public Sub AKeepoutSelectedInTheTreeShowsItsPropertiesAndKeepsANameTypedThere()
        Main.OpenECADFile(WriteBoard("keepoutnames"))
        Dim revs As clsECADRevisions = Child().GetobjRevisions()
        For Each Kind As clsBaseComponent.ComponentType In {clsBaseComponent.ComponentType.TestPointKeepOut, clsBaseComponent.ComponentType.HoleKeepOut}
            Dim k As clsKeepout = revs.objECAD.Boards(0).AddKeepout(Kind)
            k.Name = "Old"
            k.AddInstance()
        Next
        revs.ECADFilePath = Path.Combine(Folder, "keepoutnames.cwx")
        revs.SourceFormat = clsECADRevisions.eSourceFormat.Cwx
        Assert.True(Child().SaveECADFile(False))
        Child().ResetDirtyFlag()
        Child().Close()
        Assert.True(Main.OpenECADFile(revs.ECADFilePath))
        Dim Tree As TreeView = Descendants(Child().ctlUDTTree).OfType(Of TreeView)().First(Function(t) t.Visible)
        Dim Nodes As TreeNode() = AllNodes(Tree.Nodes).ToArray()
        For Each Kind As String In {"HK", "PK", "HK"}
            ' Selecting the next node saves the edit of the one shown.
            Tree.SelectedNode = Nodes.First(Function(n) CStr(n.Tag).EndsWith("," & Kind & ",1,1"))
            RibbonItem(Main.RibbonMain, "btnProperties").RaiseClick()
            Assert.True(Main.ctlOutline.Visible)
            Descendants(Main.ctlOutline).OfType(Of TextBox)().First(Function(t) Not t.ReadOnly).Text = "Renamed " & Kind
        Next
        Dim b As clsBoard = Child().GetobjRevisions().objECAD.Boards(0)
        Assert.Equal({"Renamed PK", "Renamed HK"}, {b.EntitiesOfNode("PK")(0).Name, b.EntitiesOfNode("HK")(0).Name})
    End Sub

    <Fact>
    Public Sub ABoardWithCapitalsInItsNameOpensWithItsLibraryUnderThatName()
        Dim board As String = WriteBoard("CaseBoard")
        Dim opened As Boolean
        Assert.Empty(CloseDialogs(Sub() opened = Main.OpenECADFile(board)))
        Assert.True(opened)
        Assert.Equal(board, Child().GetobjRevisions().ECADFilePath)
    End Sub

    <Fact>
    Public Sub ABoardSavedAsIdbOpensAgain()
        Main.OpenECADFile(WriteBoard("toidb"))
        Dim idb As String = Path.Combine(Folder, "toidb.idb")
        ' IDF 3.0 (*.idb) is the ninth file type.
        CloseDialogs(Sub() Assert.True(Child().SaveECADFile(True)), idb, 9)
        Assert.True(File.Exists(Path.Combine(Folder, "toidb.idl")))
        Dim opened As Boolean
        Assert.Empty(CloseDialogs(Sub() opened = Main.OpenECADFile(idb)))
        Assert.True(opened)
    End Sub

    <Fact>
    Public Sub SavedAsIdx12TheBoardOpensAgain()
        SavesAsIdxAndOpensTheSameBoard(clsECADRevisions.eSourceFormat.EDMD_1_2)
    End Sub

    <Fact>
    Public Sub SavedAsIdx20TheBoardOpensAgain()
        SavesAsIdxAndOpensTheSameBoard(clsECADRevisions.eSourceFormat.EDMD_2_0)
    End Sub

    <Fact>
    Public Sub SavedAsIdx30TheBoardOpensAgain()
        SavesAsIdxAndOpensTheSameBoard(clsECADRevisions.eSourceFormat.EDMD_3_0)
        ' Built, with its parts and a library in a folder of the test's own, the board opened last (the other of its name closed, so that Import Model adds its revision to this one) has the outline extruded 1.6 mm and each cut-out,
        ' the round one too (a circle 8 mm across at (90, 55)), and both kinds of hole cut through it; so again when built after Import Model, whose revision holds the cut-outs as cuts.
        Dim Library As String = clsLocalOptions.Instance.DatabasePath, Models As String = Directory.CreateDirectory(Path.Combine(Folder, "models")).FullName & Path.DirectorySeparatorChar
        clsLocalOptions.Instance.OutlinePath = Models
        clsLocalOptions.Instance.ComponentPath = Models
        clsLocalOptions.Instance.DatabasePath = Models
        belbeLor.clsLibrary.Instance().SetupCWLibrary()
        Main.MdiChildren.First().Close()
        Dim Parts As New List(Of String())
        For Each Job As String In {"btnToCAD", "btnFromCAD", "btnToCAD"}
            CloseDialogs(Sub() RibbonItem(Main.RibbonMain, Job).RaiseClick())
            If Job = "btnToCAD" Then Parts.Add(File.ReadAllLines(Directory.GetFiles(Models, "PCB*").Single()))
        Next
        clsLocalOptions.Instance.DatabasePath = Library
        belbeLor.clsLibrary.Instance().SetupCWLibrary()
        Assert.Equal({True, True}, Child().GetobjRevisions().objECAD.Boards(0).Shape.Extrusions.Skip(1).Select(Function(e) e.ExtrudeType = clsExtrusion.enmExtrudeType.Cut))
        For Each Part As String() In Parts
            Assert.Equal({"0 0.0016", "1 0.0016", "1 0.0016", "1 0.0016", "1 0.0016"}, Part.Where(Function(l) l.StartsWith("EXTRUDE")).Select(Function(l) l.Split(ControlChars.Tab)(6) & " " & l.Split(ControlChars.Tab)(2)))
            Assert.Contains(Part, Function(l) l.Contains(vbTab & "C;0.09,0.055,0;0,0,1;0.004;"))
        Next
    End Sub

    <Fact>
    Public Sub RecentFilesListTheLastOpenedFirst()
        Dim first As String = WriteBoard("first"), second As String = WriteBoard("second")
        Main.OpenECADFile(first)
        Main.OpenECADFile(second)
        Main.OpenECADFile(second)
        Assert.Equal(second, Global.CircuitWorks.My.MySettings.Default.MRU1Path)
        Assert.Equal("second.emn", Global.CircuitWorks.My.MySettings.Default.MRU1Name)
        Assert.Equal(first, Global.CircuitWorks.My.MySettings.Default.MRU2Path)
    End Sub

    <Fact>
    Public Sub AFilterRuleHidesTheMatchingComponentInThePreview()
        ' The board has a placement keep-out too, which the tree shows and refreshes as one.
        Dim Board As String = WriteBoard("filtered")
        File.AppendAllText(Board, vbLf & String.Join(vbLf, ".PLACE_KEEPOUT MCAD", "TOP 0", "0 85 10 0", "0 95 10 0", "0 95 20 0", "0 85 20 0", "0 85 10 0", ".END_PLACE_KEEPOUT"))
        Main.OpenECADFile(Board)
        Dim before As Integer = ComponentPixels()
        Dim btn As BaseItem = RibbonItem(Main.RibbonMain, "btnComponents")
        btn.RaiseClick()
        Dim panel As Control = Main.ctlAdvComponentFilter
        Assert.True(panel.Visible)
        Dim boxes As List(Of ComboBox) = Descendants(panel).OfType(Of ComboBox)().ToList()
        boxes(1).Text = "Height"
        boxes(2).SelectedItem = "GreaterThan"
        Descendants(panel).OfType(Of TextBox)().First().Text = "5"
        Assert.Empty(CloseDialogs(Sub() Descendants(panel).OfType(Of Button)().First().PerformClick()))
        Dim j1 As clsComponent = Child().GetobjRevisions().objECAD.Boards(0).Components.Single(Function(x) x.Instances(0).RefDes = "J1")
        Assert.True(j1.IsFilteredOut())
        Dim after As Integer = ComponentPixels()
        Assert.InRange(after, 1, before \ 2)
    End Sub

    <Fact>
    Public Sub TheStartShowsTheFilterAndPropertyPanelsInTheHostLanguage()
        ' A language whose strings don't ship answers every call with the error text, as no language set does.
        cwLanguage.clsLanguage.CurrentLanguage = "german"
        Dim texts As New List(Of String)
        Dim look As EventHandler = Sub()
                                       Dim started As frmCWMain = Application.OpenForms.OfType(Of frmCWMain)().FirstOrDefault(Function(f) f IsNot Main)
                                       If started Is Nothing OrElse texts.Count > 0 Then Return
                                       texts.Add(Descendants(started.ctlViaFilter).OfType(Of Button)().First().Text)
                                       texts.AddRange(Descendants(started.ctlComponent).OfType(Of Label)().Select(Function(l) l.Text))
                                       started.Close()
                                   End Sub
        AddHandler Application.Idle, look
        Try
            Program.Main()
        Finally
            RemoveHandler Application.Idle, look
        End Try
        Assert.Equal("Add", texts(0))
        Assert.Contains("Reference designator prefix", texts)
        Assert.DoesNotContain(texts, Function(t) t.StartsWith("Language Resource Error"))
    End Sub

    <Fact>
    Public Sub AnEmptyFileIsRefusedWithAMessageAndOpensNoWindow()
        Dim empty As String = Path.Combine(Folder, "empty.emn")
        File.WriteAllText(empty, "")
        Dim opened As Boolean = True
        Dim captions As List(Of String) = CloseDialogs(Sub() opened = Main.OpenECADFile(empty))
        Assert.False(opened)
        Assert.Single(captions)
        Assert.Empty(Main.MdiChildren)
    End Sub

    ''' <summary>Closes the board window, answering Yes to saving and cancelling the file dialog; returns the dialogs' captions.</summary>
    Private Function CloseCancellingTheSave() As List(Of String)
        Dim captions As New List(Of String)
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                       captions.Add(f.Text)
                                       Dim Yes As Button = Descendants(f).OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes")
                                       If Yes Is Nothing Then f.DialogResult = DialogResult.Cancel Else Yes.PerformClick()
                                   Next
                               End Sub
            t.Start()
            Child().Close()
        End Using
        Return captions
    End Function

    <Fact>
    Public Sub ABoardMadeThickerInItsPropertiesAsksToBeSavedOnCloseAndStaysOpenWhenTheSaveIsCancelled()
        Main.OpenECADFile(WriteIdf(Folder, "thicker", {}, {".BOARD_OUTLINE MCAD", "1.5", "0 0 0 0", "0 100 0 0", "0 100 50 0", "0 0 50 0", "0 0 0 0", ".END_BOARD_OUTLINE"}))
        Dim Tree As TreeView = Descendants(Child().ctlUDTTree).OfType(Of TreeView)().First(Function(t) t.Visible)
        Tree.SelectedNode = AllNodes(Tree.Nodes).First(Function(n) n.Text = "Board outline")
        RibbonItem(Main.RibbonMain, "btnProperties").RaiseClick()
        Assert.True(Main.ctlBoard.Visible)
        ' Thickness, the third field, from 1.5 to 1.75 mm.
        Descendants(Main.ctlBoard).OfType(Of TextBox)()(2).Text = "1.75"
        Descendants(Main.ctlBoard).OfType(Of Button)().Single(Function(b) b.Text = "Apply").PerformClick()
        Assert.Equal(1.75, Child().GetobjRevisions().objECAD.Boards(0).Height, 6)
        ' The question whether to save, then the file dialog.
        Assert.Equal(2, CloseCancellingTheSave().Count)
        Assert.Single(Main.MdiChildren)
    End Sub

    <Fact>
    Public Sub SaveAsOfABoardOpenedFromCwxSavesCwxWhenTheFileTypeIsLeftAsShown()
        Main.OpenECADFile(WriteBoard("again"))
        Dim cwx As String = Path.Combine(Folder, "again.cwx")
        Child().GetobjRevisions().ECADFilePath = cwx
        Child().GetobjRevisions().SourceFormat = clsECADRevisions.eSourceFormat.Cwx
        Assert.True(Child().SaveECADFile(False))
        Child().ResetDirtyFlag()
        Child().Close()
        Assert.True(Main.OpenECADFile(cwx))
        CloseDialogs(Sub() Assert.True(Child().SaveECADFile(True)), Path.Combine(Folder, "copy"), 0)
        Assert.True(File.Exists(Path.Combine(Folder, "copy.cwx")))
        Assert.False(File.Exists(Path.Combine(Folder, "copy.emn")))
    End Sub

    <Fact>
    Public Sub EscapeAndAClickOnTheProgressWindowWithNoBoardOpenAskNothing()
        ' With no board open nothing is being built, so neither asks whether to stop a build.
        Dim Progress As Control = CType(GetType(frmCWMain).GetProperty("barProgress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Main), Control)
        Assert.Empty(CloseDialogs(Sub()
                                      GetType(Form).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main, {New KeyEventArgs(Keys.Escape)})
                                      GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Progress, {EventArgs.Empty})
                                  End Sub))
        Assert.Empty(Main.MdiChildren)
    End Sub

    <Fact>
    Public Sub TheLayersListOpensWithNoBoardOpen()
        ' Opening it reads the layers' boxes, which no board has made yet.
        Dim layers As ButtonItem = CType(RibbonItem(Main.RibbonMain, "btnShowLayers"), ButtonItem)
        layers.Expanded = True
        layers.Expanded = False
    End Sub

    <Fact>
    Public Sub FiltersInTheFileOfAnEarlierVersionHideTheirComponentsAsTheBoardOpens()
        ' The earlier versions' filter file: a rule a line, its fields parted by tabs (the components named CONN).
        Dim Filters As String = Path.Combine(Folder, "earlier.filters")
        File.WriteAllText(Filters, String.Join(vbTab, "51", "Name", "Equals", "CONN"))
        clsLocalOptions.Instance.ApplyFilters = True
        clsLocalOptions.Instance.FiltersFile = Filters
        Try
            Assert.True(Main.OpenECADFile(WriteBoard("prefiltered")))
        Finally
            clsLocalOptions.Instance.ApplyFilters = False
            clsLocalOptions.Instance.FiltersFile = ""
        End Try
        Dim b As clsBoard = Child().GetobjRevisions().objECAD.Boards(0)
        Assert.True(b.Components.Single(Function(x) x.Instances(0).RefDes = "J1").IsFilteredOut())
        Assert.False(b.Components.Single(Function(x) x.Instances(0).RefDes = "R1").IsFilteredOut())
    End Sub

End Class
