Imports cwOPTDEF
Imports cwUDTDEF
Imports CircuitWorks
Imports SolidWorks.Interop.sldworks

''' <summary>
''' The main window's jobs that work through the CAD host stand-in, on IDF boards written by the
''' test: a 100 x 50 mm board 1.6 mm thick with a 3 mm hole at (10, 10), R1 at (20, 20) and R2 at
''' (40, 20) turned 90 degrees on top, J1 at (70, 30) on the bottom; and a 120 x 80 mm board with a
''' cut-out, holes and parts turned on both sides.
''' </summary>
Public Class HostJobsTests
    Implements IDisposable

    Private Shared ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "cw-host-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Main As frmCWMain
    Private ReadOnly ComponentParts As String = Directory.CreateDirectory(Path.Combine(Folder, Guid.NewGuid().ToString("N"))).FullName
    Private ReadOnly SharedLibrary As String = clsLocalOptions.Instance.DatabasePath

    Shared Sub New()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Folder)
        Environment.SetEnvironmentVariable("APPDATA", Folder)
        Directory.CreateDirectory(Folder)
    End Sub

    Public Sub New()
        swCADFunc.clsSWFunc.CreateInstance(Host)
        ' The parts go to the test's folder.
        Dim Parts As String = Folder & Path.DirectorySeparatorChar
        clsLocalOptions.Instance.BoardPath = Parts
        clsLocalOptions.Instance.OutlinePath = Parts
        ' Electrical components' parts are named by their part alone: each test has a folder of its own for them.
        clsLocalOptions.Instance.ComponentPath = ComponentParts & Path.DirectorySeparatorChar
        clsLocalOptions.Instance.AssyModelsPath = Parts
        ' So is a library: the one in the machine's folder keeps parts from earlier runs.
        clsLocalOptions.Instance.DatabasePath = Directory.CreateDirectory(Path.Combine(ComponentParts, "library")).FullName & Path.DirectorySeparatorChar
        belbeLor.clsLibrary.Instance().SetupCWLibrary()
        Main = New frmCWMain()
        Main.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Main.Dispose()
        Host.CloseAllDocuments(True)
        ' The machine's component library again, where a test took one of its own.
        clsLocalOptions.Instance.DatabasePath = SharedLibrary
        belbeLor.clsLibrary.Instance.SetupCWLibrary()
    End Sub

    Private Shared ReadOnly Host As SldWorks = CType(CreateObject(clsOptions.OEMProgId), SldWorks)

    ''' <summary>Writes the IDF pair; R1 gives R1's placement line, and R2 is left out unless WithR2.</summary>
    Private Shared Function WriteBoard(ByVal Name As String, Optional ByVal R1 As String = "20 20 0 0 TOP PLACED", Optional ByVal WithR2 As Boolean = True) As String
        Dim Placed As New List(Of String) From {"RES R-10K R1", R1}
        If WithR2 Then Placed.AddRange({"RES R-10K R2", "40 20 0 90 TOP PLACED"})
        Placed.AddRange({"CONN J-2 J1", "70 30 0 0 BOTTOM PLACED"})
        Return WriteIdf(Folder, Name, {
            ".ELECTRICAL", "RES R-10K MM 1", "0 -1 -0.5 0", "0 1 -0.5 0", "0 1 0.5 0", "0 -1 0.5 0", "0 -1 -0.5 0", ".END_ELECTRICAL",
            ".MECHANICAL", "CONN J-2 MM 8", "0 -2 -1 0", "0 2 -1 0", "0 2 1 0", "0 -2 1 0", "0 -2 -1 0", ".END_MECHANICAL"},
            {".BOARD_OUTLINE MCAD", "1.6", "0 0 0 0", "0 100 0 0", "0 100 50 0", "0 0 50 0", "0 0 0 0", ".END_BOARD_OUTLINE",
            ".DRILLED_HOLES", "3 10 10 NPTH BOARD OTHER UNOWNED", ".END_DRILLED_HOLES",
            ".PLACEMENT"}.Concat(Placed).Concat({".END_PLACEMENT"}))
    End Function

    ''' <summary>
    ''' Writes the IDF pair of a 120 x 80 mm board 1.6 mm thick with a 20 x 15 mm cut-out at (50, 30), 3.2 mm
    ''' NPTH holes at (5, 5) and (115, 75) and a PTH at (100, 10): U1 at (20, 20) and U2 at (20, 60) turned 90
    ''' degrees on top, C1 at (80, 20) turned 45 and J1 at (90, 60) turned 180 underneath. Revised, U1 is at
    ''' (30, 25), C1 is gone and R1, of a package only the revised library has, is at (70, 60) on top. Wider, the
    ''' board is 130 mm wide and its cut-out 10 mm further on.
    ''' </summary>
    Private Shared Function WriteCutoutBoard(ByVal Name As String, Optional ByVal Revised As Boolean = False, Optional ByVal Wider As Boolean = False) As String
        Dim W As Integer = If(Wider, 130, 120), X As Integer = If(Wider, 60, 50)
        Return WriteIdf(Folder, Name, {
            ".ELECTRICAL", "SOIC8 SO8-PN MM 1.5", "0 -2.5 -2 0", "0 2.5 -2 0", "0 2.5 2 0", "0 -2.5 2 0", "0 -2.5 -2 0", ".END_ELECTRICAL",
            ".ELECTRICAL", "CAP0805 C-100N MM 1.2", "0 -1 -0.6 0", "0 1 -0.6 0", "0 1 0.6 0", "0 -1 0.6 0", "0 -1 -0.6 0", ".END_ELECTRICAL",
            ".MECHANICAL", "HDR HDR-4 MM 8", "0 -5 -1.3 0", "0 5 -1.3 0", "0 5 1.3 0", "0 -5 1.3 0", "0 -5 -1.3 0", ".END_MECHANICAL"}.Concat(
            If(Revised, {".ELECTRICAL", "RES R-10K MM 1", "0 -1 -0.5 0", "0 1 -0.5 0", "0 1 0.5 0", "0 -1 0.5 0", "0 -1 -0.5 0", ".END_ELECTRICAL"}, New String() {})),
            {".BOARD_OUTLINE MCAD", "1.6", "0 0 0 0", $"0 {W} 0 0", $"0 {W} 80 0", "0 0 80 0", "0 0 0 0",
            $"1 {X} 30 0", $"1 {X + 20} 30 0", $"1 {X + 20} 45 0", $"1 {X} 45 0", $"1 {X} 30 0", ".END_BOARD_OUTLINE",
            ".DRILLED_HOLES", "3.2 5 5 NPTH BOARD OTHER UNOWNED", "3.2 115 75 NPTH BOARD OTHER UNOWNED", "1 100 10 PTH BOARD VIA ECAD", ".END_DRILLED_HOLES",
            ".PLACEMENT", "SOIC8 SO8-PN U1", If(Revised, "30 25 0 0 TOP PLACED", "20 20 0 0 TOP PLACED"), "SOIC8 SO8-PN U2", "20 60 0 90 TOP PLACED",
            If(Revised, "RES R-10K R1", "CAP0805 C-100N C1"), If(Revised, "70 60 0 0 TOP PLACED", "80 20 0 45 BOTTOM PLACED"),
            "HDR HDR-4 J1", "90 60 0 180 BOTTOM PLACED", ".END_PLACEMENT"})
    End Function

    ''' <summary>
    ''' Writes the IDF pair of a 120 x 70 mm board 1.6 mm thick with a 20 x 10 mm cut-out at (50, 30), 3 mm NPTH holes at (5, 5), (115, 65) and (60, 5),
    ''' 1.2 mm PTH at (100, 20) and (30, 60), R1 and C1. Revised, the NPTH at (60, 5), the PTH at (30, 60) and C1 are gone
    ''' and an NPTH is at (20, 60).
    ''' </summary>
    Private Shared Function WriteHolesBoard(ByVal Name As String, Optional ByVal Revised As Boolean = False) As String
        Return WriteIdf(Folder, Name, {
            ".ELECTRICAL", "RES R-10K MM 1", "0 -1 -0.5 0", "0 1 -0.5 0", "0 1 0.5 0", "0 -1 0.5 0", "0 -1 -0.5 0", ".END_ELECTRICAL"},
            {".BOARD_OUTLINE MCAD", "1.6", "0 0 0 0", "0 120 0 0", "0 120 70 0", "0 0 70 0", "0 0 0 0",
            "1 50 30 0", "1 70 30 0", "1 70 40 0", "1 50 40 0", "1 50 30 0", ".END_BOARD_OUTLINE",
            ".DRILLED_HOLES", "3 5 5 NPTH BOARD MTG MCAD", "3 115 65 NPTH BOARD MTG MCAD", If(Revised, "3 20 60 NPTH BOARD MTG MCAD", "3 60 5 NPTH BOARD MTG MCAD"),
            "1.2 100 20 PTH BOARD VIA ECAD"}.Concat(If(Revised, {".END_DRILLED_HOLES", ".PLACEMENT"}, {"1.2 30 60 PTH BOARD VIA ECAD", ".END_DRILLED_HOLES", ".PLACEMENT", "RES R-10K C1", "30 20 0 0 TOP PLACED"})).Concat(
            {"RES R-10K R1", "20 20 0 0 TOP PLACED", ".END_PLACEMENT"}))
    End Function

    ''' <summary>Runs the action, answering each dialog it shows with Yes or OK (a file dialog with FileName); returns their captions.</summary>
    Private Function CloseDialogs(ByVal Action As Action, Optional ByVal FileName As String = Nothing) As List(Of String)
        Dim captions As New List(Of String)
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                       captions.Add(f.Text)
                                       If FileName IsNot Nothing AndAlso SaveInFileDialog(f, FileName) Then Continue For
                                       Dim Yes As Button = Descendants(f).OfType(Of Button)().FirstOrDefault(Function(b) {"Yes", "OK"}.Contains(b.Text.Replace("&", "")))
                                       If Yes Is Nothing Then f.DialogResult = DialogResult.OK Else Yes.PerformClick()
                                   Next
                               End Sub
            t.Start()
            Action()
        End Using
        Return captions
    End Function

    ''' <summary>Clicks the ribbon button of that name, closing the dialogs it shows; returns their captions.</summary>
    Private Function Click(ByVal Name As String) As List(Of String)
        Return CloseDialogs(Sub() RibbonItem(Main.RibbonMain, Name).RaiseClick())
    End Function

    ''' <summary>The records of a saved document's listing, by their first field.</summary>
    Private Shared Function Records(ByVal FilePath As String, ByVal Kind As String) As List(Of String())
        Return File.ReadAllLines(FilePath).Select(Function(l) l.Split(ControlChars.Tab)).Where(Function(r) r(0) = Kind).ToList()
    End Function

    ''' <summary>The assembly's placed components saved in its listing: reference, then x, y (mm), turn (degrees) and z (mm).</summary>
    Private Shared Function SavedPlacements(ByVal Assembly As String) As Dictionary(Of String, Double())
        Return Records(Assembly, "COMPONENT").ToDictionary(Function(r) r(4), Function(r)
                                                                                  Dim t() As Double = r(7).Split(","c).Select(Function(x) Double.Parse(x, Globalization.CultureInfo.InvariantCulture)).ToArray()
                                                                                  Return {Math.Round(t(9) * 1000, 3), Math.Round(t(10) * 1000, 3), Math.Round((Math.Atan2(t(1), t(0)) * 180 / Math.PI + 360) Mod 360, 3), Math.Round(t(11) * 1000, 3)}
                                                                              End Function)
    End Function

    ''' <summary>Saves the board part of the host's active assembly (saving the assembly leaves it unsaved); returns its listing but for its save history.</summary>
    Private Shared Function SavedBoardPart() As List(Of String)
        Dim BoardPart As ModelDoc2 = CType(CType(Host.ActiveDoc, AssemblyDoc).GetComponents(True), Object()).Cast(Of Component2)().Single(Function(c) c.ComponentReference = "").GetModelDoc2()
        BoardPart.Save3(0, 0, 0)
        Return File.ReadAllLines(BoardPart.GetPathName()).Where(Function(l) Not l.StartsWith("HISTORY")).ToList()
    End Function

    ''' <summary>Saves the host's active assembly into the test folder (as the user does after a build); returns its path.</summary>
    Private Shared Function SaveAssembly(ByVal Name As String) As String
        Dim Assembly As String = Path.Combine(Folder, Name & clsOptions.Instance.CADAssyExt)
        Assert.True(CType(Host.ActiveDoc, AssemblyDoc).SaveAs4(Assembly, 0, 0, 0, 0))
        Return Assembly
    End Function

    <Fact>
    Public Sub BuildModelMakesTheAssemblyOfTheOpenedBoard()
        Dim Board As String = WriteBoard("built")
        File.AppendAllText(Board, vbLf & String.Join(vbLf, ".NOTES", "50 45 2 20 ""REV A""", ".END_NOTES"))
        Assert.True(Main.OpenECADFile(Board))
        Click("btnToCAD")
        Dim Assembly As String = SaveAssembly("built")
        Dim Placed As Dictionary(Of String, Double()) = SavedPlacements(Assembly)
        Assert.Equal({"", "J1", "R1", "R2"}, Placed.Keys.OrderBy(Function(k) k))
        ' On top on the board's surface, underneath turned over about the Y axis (X pointing back) at its underside.
        Assert.Equal({20, 20, 0, 1.6}, Placed("R1"))
        Assert.Equal({40, 20, 90, 1.6}, Placed("R2"))
        Assert.Equal({70, 30, 180, 0}, Placed("J1"))
        Assert.Equal({"REV A"}, Records(Assembly, "NOTE").Select(Function(r) r(1)))
        ' The board part: the 100 x 50 mm outline extruded 1.6 mm, the 3 mm hole cut at (10, 10).
        Dim BoardPart As String = Records(Assembly, "COMPONENT").Single(Function(r) r(4) = "")(1)
        Assert.Equal({"1 0.0016 0", "1 0.0016 1"}, Records(BoardPart, "EXTRUDE").Select(Function(r) $"{r(1)} {r(2)} {r(6)}"))
        Dim Segments As List(Of String()) = Records(BoardPart, "SEG")
        Assert.Equal({"L;0,0,0;1,0,0", "L;0.1,0,0;0,1,0", "L;0.1,0.05,0;-1,0,0", "L;0,0.05,0;0,-1,0", "C;0.01,0.01,0;0,0,1;0.0015"},
                     Segments.Select(Function(r) String.Join(";", r(5).Split(";"c).Take(If(r(1) = "A", 4, 3)))))
    End Sub

    <Fact>
    Public Sub BuildModelCutsTheBoardCutoutThroughTheBoard()
        Main.OpenECADFile(WriteCutoutBoard("cutout"))
        Click("btnToCAD")
        Dim BoardPart As String = Records(SaveAssembly("cutout"), "COMPONENT").Single(Function(r) r(4) = "")(1)
        ' The outline extruded 1.6 mm, then the cut-out (its sketch's second four lines) and both kinds of hole cut through it.
        Assert.Equal({"0 0.0016", "1 0.0016", "1 0.0016", "1 0.0016"}, Records(BoardPart, "EXTRUDE").Select(Function(r) $"{r(6)} {r(2)}"))
        Assert.Equal({"L;0.05,0.03,0", "L;0.07,0.03,0", "L;0.07,0.045,0", "L;0.05,0.045,0"}, Records(BoardPart, "SEG").Skip(4).Take(4).Select(Function(r) String.Join(";", r(5).Split(";"c).Take(2))))
    End Sub

    <Fact>
    Public Sub BuildModelExtrudesAPadsBoardToItsThickness()
        ' A 100 x 50 mm PADS board 62.5 mil thick, in mils.
        Dim Board As String = Path.Combine(Folder, "pads.asc")
        File.WriteAllText(Board, String.Join(vbLf, "!PADS-POWERPCB-V2007.0-MILS! DESIGN DATABASE ASCII FILE 1.0", "*PCB*", "UNITS 0", "BOARD_THICKNESS 62.5",
                                             "*LINES*", "BOARD BOARD 0 0 1 0", "CLOSED 5 10 0 0", "0 0", "4000 0", "4000 2000", "0 2000", "0 0", "*END*"))
        Assert.True(Main.OpenECADFile(Board))
        Click("btnToCAD")
        Dim BoardPart As String = Records(SaveAssembly("pads"), "COMPONENT").Single(Function(r) r(4) = "")(1)
        Assert.Equal({"1 0.0015875"}, Records(BoardPart, "EXTRUDE").Select(Function(r) $"{r(1)} {r(2)}"))
    End Sub

    <Fact>
    Public Sub BuildModelRecordsEachComponentsPackageAndPartNumberInItsAttribute()
        Main.OpenECADFile(WriteCutoutBoard("attributes"))
        Click("btnToCAD")
        Assert.Equal({"C1 C-100N CAP0805", "J1 HDR-4 HDR", "U1 SO8-PN SOIC8", "U2 SO8-PN SOIC8"},
                     Records(SaveAssembly("attributes"), "ATTR").Select(Function(r) String.Join(" ", r.Skip(3).Take(3).Select(Function(p) p.Split("="c)(1)))).Where(Function(a) Not a.StartsWith(" ")).OrderBy(Function(a) a))
    End Sub

    <Fact>
    Public Sub UpdateMovesRemovesAndAddsTheInstancesThatChangedInTheBoardFile()
        ' No IDX 3.0 ECAD partner, as on a fresh install: the update changes the board part in place.
        clsOptions.Instance.NewIDX3ECADPARTNER = Nothing
        Main.OpenECADFile(WriteCutoutBoard("revised"))
        Click("btnToCAD")
        ' The electrical parts built go into the library.
        Assert.Equal({"CAP0805 C-100N", "SOIC8 SO8-PN"}, belbeLor.clsLibrary.Instance().GetAllComponents(False).Select(Function(c) $"{c.Name} {c.PartNumber}").OrderBy(Function(c) c))
        ' The assembly saved under the board's name, then built again with the revised board: R1's part, not in the library, is built while the assembly is saved and closed.
        SaveAssembly("revised")
        Main.OpenECADFile(WriteCutoutBoard("revised", True))
        Click("btnToCAD")
        Dim Placed As Dictionary(Of String, Double()) = SavedPlacements(SaveAssembly("revised"))
        Assert.Equal({"", "J1", "R1", "U1", "U2"}, Placed.Keys.OrderBy(Function(k) k))
        Assert.Equal({30, 25, 0, 1.6}, Placed("U1"))
        Assert.Equal({70, 60, 0, 1.6}, Placed("R1"))
        Assert.Equal({20, 60, 90, 1.6}, Placed("U2"))
        ' The revised board again, with a placement keep-out, which the build leaves out of the model: the board part is left as it was, its cut-out with it.
        Dim Before As List(Of String) = SavedBoardPart()
        File.AppendAllText(WriteCutoutBoard("revised", True), vbLf & String.Join(vbLf, ".PLACE_KEEPOUT MCAD", "BOTH 0", "0 10 50 0", "0 30 50 0", "0 30 70 0", "0 10 70 0", "0 10 50 0", ".END_PLACE_KEEPOUT"))
        Main.OpenECADFile(Path.Combine(Folder, "revised.emn"))
        Click("btnToCAD")
        Assert.Equal(Before, SavedBoardPart())
        ' The revised board 10 mm wider, its cut-out 10 mm further on, updated straight after that build: the board part is
        ' extruded from the new outline with the cut-out in it and its holes are cut through it again; the assembly gains no feature.
        Dim Assembly As String = SaveAssembly("revised")
        Main.OpenECADFile(WriteCutoutBoard("revised", True, True))
        Click("btnToCAD")
        Dim Listed As List(Of String()) = SavedBoardPart().Select(Function(l) l.Split(ControlChars.Tab)).ToList()
        Assert.Equal({"0,0,0", "0.13,0,0", "0.13,0.08,0", "0,0.08,0", "0.06,0.03,0", "0.08,0.03,0", "0.08,0.045,0", "0.06,0.045,0"},
                     Listed.Where(Function(r) r(0) = "SEG" AndAlso r(5).StartsWith("L;")).Select(Function(r) r(5).Split(";"c)(1)))
        Assert.Equal(3, Listed.Where(Function(r) r(0) = "SEG" AndAlso r(5).StartsWith("C;")).Count())
        Assert.Equal({"0 0.0016", "1 0.0016", "1 0.0016"}, Listed.Where(Function(r) r(0) = "EXTRUDE").Select(Function(r) $"{r(6)} {r(2)}"))
        Assert.Equal(Records(Assembly, "FEATURE").Select(Function(r) r(1)), Records(SaveAssembly("revised"), "FEATURE").Select(Function(r) r(1)))
        ' Import Model, straight after the build, reads the board back 1.6 mm thick with the outline and the cut-out as loops of their own, each closed.
        Click("btnFromCAD")
        Dim Board As clsBoard = Main.MdiChildren.OfType(Of frmCWChild)().Last().GetobjRevisions().objECAD.Boards(0)
        Assert.Equal(1.6, Board.BoardZMax - Board.BoardZMin, 6)
        Assert.Equal({"0,0 130,0 130,80 0,80 0,0", "60,30 80,30 80,45 60,45 60,30"}, Board.Shape.Extrusions.Select(Function(e) String.Join(" ", {$"{Math.Round(e.LineSegments(0).x1, 6)},{Math.Round(e.LineSegments(0).y1, 6)}"}.Concat(e.LineSegments.Select(Function(l) $"{Math.Round(l.x2, 6)},{Math.Round(l.y2, 6)}")))))
    End Sub

    <Fact>
    Public Sub UpdateOfAnIdxBoardCutsTheHolesThatChangedAndLeavesTheModelAloneWhenNothingDid()
        clsOptions.Instance.NewIDX3ECADPARTNER = Nothing
        clsOptions.Instance.UseNewIDX3Project = True
        ' Each board saved as IDX 2.0 over the same file, which the open board window, opened again, reads as a new revision.
        Dim Idx As String = Directory.CreateDirectory(Path.Combine(Folder, "holes")).FullName
        Dim Revise = Sub(Name As String, Revised As Boolean)
                         Main.OpenECADFile(WriteHolesBoard(Name, Revised))
                         Dim Child As frmCWChild = Main.MdiChildren.OfType(Of frmCWChild)().Last()
                         Child.GetobjRevisions().ECADFilePath = Path.Combine(Idx, "HolesBoard.idx")
                         Child.GetobjRevisions().SourceFormat = clsECADRevisions.eSourceFormat.EDMD_2_0
                         ' A saved board's version is the second of its save: each save gets one of its own.
                         Threading.Thread.Sleep(1000)
                         Assert.True(Child.SaveECADFile(False))
                         Child.ResetDirtyFlag()
                         Child.Close()
                         Main.OpenECADFile(Path.Combine(Idx, "HolesBoard.idx"))
                     End Sub
        Revise("HolesBoard", False)
        Click("btnToCAD")
        SaveAssembly("HolesModel")
        ' The update's list as it shows it before applying the changes: its rows naming a difference.
        Dim Rows As New List(Of String)
        AddHandler Main.CursorChanged, Sub() If Main.lvResults.Items.Count > 0 Then Rows = ListedDifferences()
        Revise("HolesBoardB", True)
        Click("btnToCAD")
        ' Each row names the side that has the hole or part, or lacks it: one NPTH removed and one added, one PTH removed.
        Assert.Equal({"Non-plated holes 1 added in HolesBoard", "Non-plated holes 1 deleted in HolesBoard", "Plated holes 1 deleted in HolesBoard", "C1 added in HolesModel"}, Rows)
        Main.mnuRes2.PerformClick()
        Assert.Equal({"Non-plated holes 1 deleted in HolesModel", "Non-plated holes 1 added in HolesModel", "Plated holes 1 added in HolesModel", "C1 deleted in HolesBoard"}, ListedDifferences())
        Main.mnuRes1.PerformClick()
        ' The board part has the revised board's holes, and its outline and cut-out: an extrusion and three cuts.
        Dim Before As List(Of String) = SavedBoardPart()
        Dim Listed = Function(Kind As String) Before.Select(Function(l) l.Split(ControlChars.Tab)).Where(Function(r) r(0) = Kind)
        Assert.Equal({"0.005,0.005,0", "0.02,0.06,0", "0.1,0.02,0", "0.115,0.065,0"}, Listed("SEG").Where(Function(r) r(5).StartsWith("C;")).Select(Function(r) r(5).Split(";"c)(1)).OrderBy(Function(c) c))
        Assert.Equal({"0", "1", "1", "1"}, Listed("EXTRUDE").Select(Function(r) r(6)))
        ' The same board again: nothing listed, and the board part is left as it was.
        Revise("HolesBoardC", True)
        Click("btnToCAD")
        Assert.Empty(Rows)
        Assert.Equal(Before, SavedBoardPart())
        ' Import Model, of the assembly saved under the board's name, stores the model as the board's revision, its holes with it:
        ' Build Model then lists nothing and leaves the part as it was.
        SaveAssembly("HolesBoard")
        clsOptions.Instance.EDMDSharedFolder = Idx & Path.DirectorySeparatorChar
        Click("btnFromCAD")
        Click("btnSync")
        Click("btnToCAD")
        Assert.Empty(Rows)
        Assert.Equal(Before, SavedBoardPart())
    End Sub

    ''' <summary>The compare list's rows that name a difference: their second and third columns.</summary>
    Private Function ListedDifferences() As List(Of String)
        Return Main.lvResults.Items.Cast(Of ListViewItem)().Where(Function(r) r.SubItems(1).Text <> "").Select(Function(r) (r.SubItems(1).Text & " " & r.SubItems(2).Text).Trim()).ToList()
    End Function

    <Fact>
    Public Sub ImportModelReadsTheAssemblyBackIntoANewBoardWindow()
        ' No IDX 3.0 ECAD partner, as on a fresh install (an IDX 3.0 save in another test picks one).
        clsOptions.Instance.NewIDX3ECADPARTNER = Nothing
        ' The board with a circular cut-out too, 8 mm across at (35, 40).
        Dim Emn As String = WriteCutoutBoard("imported")
        File.WriteAllText(Emn, File.ReadAllText(Emn).Replace(".END_BOARD_OUTLINE", "2 35 40 0" & vbLf & "2 39 40 360" & vbLf & ".END_BOARD_OUTLINE"))
        Main.OpenECADFile(Emn)
        Click("btnToCAD")
        ' With nothing selected in the host: the active assembly is read, through the export wizard when the
        ' options ask for the board face; its holes page lists the board's holes (built with the default feature
        ' names), each to be exported, under its kind.
        CType(Host.ActiveDoc, ModelDoc2).ClearSelection2(True)
        clsOptions.Instance.SelectBoardFace = 1
        Try
            Click("btnFromCAD")
            Dim Wizard As Control = GetType(swCADFunc.clsSWFunc).GetField("_objExpWizard", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(swCADFunc.clsSWFunc.Instance())
            Dim Press = Sub(Id As Integer) Descendants(Wizard).OfType(Of Button)().Single(Function(b) b.Text = cwLanguage.clsLanguage.langStr(Id)).PerformClick()
            Press(1258)
            Dim Holes As ListView = Descendants(Wizard).OfType(Of ListView)().Single(Function(l) l.Visible)
            Dim Rows As List(Of ListViewItem) = Holes.Items.Cast(Of ListViewItem)().ToList()
            ' Each kind numbered from 1 past the cut-out, as the read-back numbers them.
            Assert.Equal({"Non-plated holes Hole 1", "Non-plated holes Hole 2", "Plated holes Hole 1"}, Rows.Where(Function(i) i.Checked).Select(Function(i) $"{i.Group.Header} {i.Text}"))
            ' The first non-plated and the plated hole renamed in the name editor, the second non-plated hole left out.
            For Each Row In {Rows(0), Rows(2)}
                Holes.SelectedItems.Clear()
                Row.Selected = True
                GetType(ListView).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Holes, {EventArgs.Empty})
                Descendants(Wizard).OfType(Of TextBox)().Single(Function(t) t.Visible).Text = If(Row Is Rows(0), "MountNP", "ViaP")
            Next
            Rows(1).Checked = False
            Press(1258)
            CloseDialogs(Sub() Press(1763))
        Finally
            clsOptions.Instance.SelectBoardFace = 0
        End Try
        Assert.Equal(2, Main.MdiChildren.Length)
        Dim Boards As List(Of clsBoard) = Main.MdiChildren.OfType(Of frmCWChild)().Select(Function(c) c.GetobjRevisions().objECAD.Boards(0)).ToList()
        ' The same names, part numbers, heights and placements (turns underneath too), thickness, cut-out and hole as the board it was built from.
        Dim Placements = Function(b As clsBoard) b.Components.SelectMany(Function(c) c.Instances.Select(Function(i) $"{i.RefDes} {c.Name} {c.PartNumber} {c.Height} {i.Xpos} {i.Ypos} {i.Rotation} {i.OnTop}")).OrderBy(Function(x) x)
        Assert.Equal(Placements(Boards(0)), Placements(Boards(1)))
        ' Each part read back is on the board, as an IDF file saves it (PLACED).
        Assert.All(Boards(1).Components.SelectMany(Function(c) c.Instances), Sub(i) Assert.Equal(clsInstance.InstancePlacement.Placed, i.Placement))
        Assert.Equal(1.6, Boards(1).BoardZMax - Boards(1).BoardZMin, 6)
        Assert.Equal(3, Boards(1).Shape.nExtrusions)
        Assert.Equal({5.0, 5.0, 3.2}, {Boards(1).NonPlatedHoles(0).Xpos, Boards(1).NonPlatedHoles(0).Ypos, Math.Round(Boards(1).NonPlatedHoles(0).Shape.Extrusions(0).LineSegments(0).Diameter, 6)})
        Assert.Equal({"MountNP 5 5", "ViaP 100 10"}, Boards(1).NonPlatedHoles.Concat(Boards(1).PlatedHoles).Select(Function(h) $"{h.customName} {Math.Round(h.Xpos, 6)} {Math.Round(h.Ypos, 6)}"))
        ' Saved as IDF 3.0, the circle is its centre and a point on its edge.
        Dim Imported As frmCWChild = Main.MdiChildren.OfType(Of frmCWChild)().Last()
        Dim SaveAs = Function(Name As String, Format As clsECADRevisions.eSourceFormat)
                         Imported.GetobjRevisions().ECADFilePath = Path.Combine(Directory.CreateDirectory(Path.Combine(Folder, Name)).FullName, "imported." & Name)
                         Imported.GetobjRevisions().SourceFormat = Format
                         Assert.True(Imported.SaveECADFile(False))
                         Return Imported.GetobjRevisions().ECADFilePath
                     End Function
        Assert.Equal({"2 35.0 40.0 0.0", "2 39.0 40.0 360.0"}, File.ReadAllLines(SaveAs("emn", clsECADRevisions.eSourceFormat.IDF3)).Where(Function(l) l.StartsWith("2 ")))
        ' Saved as IDX 3.0 for either partner, each hole is its centre and diameter, as the file opened again reads it.
        Dim Saved As List(Of String) = {"CADENCE", "MENTOR"}.Select(Function(Partner)
                                                                    clsOptions.Instance.NewIDX3ECADPARTNER = Partner
                                                                    Return SaveAs(Partner & ".idx", clsECADRevisions.eSourceFormat.EDMD_3_0)
                                                                End Function).ToList()
        Imported.ResetDirtyFlag()
        Imported.Close()
        For Each Idx As String In Saved
            Assert.True(Main.OpenECADFile(Idx))
            Dim Reopened As clsBoard = Main.MdiChildren.OfType(Of frmCWChild)().Last().GetobjRevisions().objECAD.Boards(0)
            Assert.Equal({"5 5 3.2", "100 10 1"}, Reopened.NonPlatedHoles.Concat(Reopened.PlatedHoles).Select(Function(h) $"{Math.Round(h.Xpos, 6)} {Math.Round(h.Ypos, 6)} {Math.Round(h.Shape.Extrusions(0).LineSegments(0).Diameter, 6)}"))
        Next
    End Sub

    <Fact>
    Public Sub EscapeDuringTheBuildCancelsItBeforeTheComponentParts()
        ' Sketch snapping (inference) is off in the host; the build turns it on for the board outline alone.
        Const SketchInference As Integer = SolidWorks.Interop.swconst.swUserPreferenceToggle_e.swSketchInference
        Host.SetUserPreferenceToggle(SketchInference, False)
        Main.OpenECADFile(WriteBoard("cancelled"))
        Dim Revisions As clsECADRevisions = Main.MdiChildren.OfType(Of frmCWChild)().Single().GetobjRevisions()
        Dim Pressed As Boolean = False
        ' Esc is pressed as the board part opens in the host (and the question it asks answered Yes).
        Dim Esc As AppNotifyHandler = Function()
                                          If Pressed OrElse Revisions.BuildStage = clsECADRevisions.eBuildStage.None Then Return 0
                                          Pressed = True
                                          GetType(Form).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main, {New KeyEventArgs(Keys.Escape)})
                                          Return 0
                                      End Function
        AddHandler Host.ActiveDocChangeNotify, Esc
        Click("btnToCAD")
        RemoveHandler Host.ActiveDocChangeNotify, Esc
        Assert.True(Pressed)
        Assert.Empty(Directory.GetFiles(ComponentParts))
        ' No assembly is made.
        Assert.True(Host.ActiveDoc Is Nothing OrElse CType(Host.ActiveDoc, ModelDoc2).GetType() <> 2)
        ' Snapping is as it was before the build.
        Assert.False(Host.GetUserPreferenceToggle(SketchInference))
    End Sub

    <Fact>
    Public Sub CompareListsAMovedAndARemovedInstanceAndAppliesOneToTheFirstBoard()
        Main.OpenECADFile(WriteBoard("before"))
        Main.OpenECADFile(WriteBoard("after", "25 22 0 0 TOP PLACED", False))
        Click("btnCompare")
        Dim Rows As List(Of ListViewItem) = Main.lvResults.Items.Cast(Of ListViewItem)().Where(Function(r) r.SubItems(1).Text <> "").ToList()
        Assert.Equal({"R1", "R2"}, Rows.Select(Function(r) r.Text).OrderBy(Function(t) t))
        ' Each row names the difference where it is, a move by its offset, in the second board's view.
        Assert.Equal("R2 deleted in after", Rows.Single(Function(r) r.Text = "R2").SubItems(1).Text)
        Assert.Equal("X: 5mm. , Y: 2mm. ", Rows.Single(Function(r) r.Text = "R1").SubItems(2).Text)
        ' The move is merged into the first board; the removal stays listed.
        Rows.Single(Function(r) r.Text = "R1").Selected = True
        CloseDialogs(Sub() Main.mnuUpdate1.PerformClick())
        Dim First As clsBoard = Main.MdiChildren.OfType(Of frmCWChild)().First().GetobjRevisions().objECAD.Boards(0)
        Assert.Equal({25.0, 22.0}, {First.GetInstanceByRefDes("R1").Xpos, First.GetInstanceByRefDes("R1").Ypos})
        Assert.NotNull(First.GetInstanceByRefDes("R2"))
        Assert.Equal({"R2"}, Main.lvResults.Items.Cast(Of ListViewItem)().Where(Function(r) r.SubItems(1).Text <> "").Select(Function(r) r.Text))
    End Sub

    <Fact>
    Public Sub TheAddInOpensABoardBuildsItSavesTheAssemblyAndAnnotatesIt()
        Using Api As New frmCWMain(False, True)
            Assert.True(Api.OpenECADFileFromAPI(WriteBoard("api")))
            Dim Assembly As String = Path.Combine(Folder, "api-built" & clsOptions.Instance.CADAssyExt)
            Assert.True(Api.BuildFromAPI(True, Assembly))
            Assert.Null(Host.GetOpenDocumentByName(Assembly))
            Dim Placed As Dictionary(Of String, Double()) = SavedPlacements(Assembly)
            Assert.Equal({"", "J1", "R1", "R2"}, Placed.Keys.OrderBy(Function(k) k))
            Assert.Equal({40, 20, 90, 1.6}, Placed("R2"))

            ' A note on each named part of the top side (the board, R1, R2); a cancelled scan adds none.
            Host.OpenDoc6(Assembly, 2, 0, "", 0, 0)
            Dim Notes = Function() Records(SaveAssembly("api-notes"), "NOTE").Count
            Api.CancelAnnotations()
            Api.AddAnnotations("1", "0", 0, True)
            Assert.Equal(0, Notes())
            Assert.True(Api.AddAnnotations("1", "0", 0, True))
            Assert.Equal(3, Notes())
            Assert.True(Api.DeleteAnnotations())
            Assert.Equal(0, Notes())
        End Using
    End Sub

    <Fact>
    Public Sub BuildInCadFromTheTreeBuildsThePartOfTheSelectedComponentAndDisassociateUndoesAnAssociation()
        Dim Board As String = WriteBoard("one")
        Main.OpenECADFile(Board)
        Dim Tree As TreeView = Descendants(Main.MdiChildren.OfType(Of frmCWChild)().Single().ctlUDTTree).OfType(Of TreeView)().First(Function(t) t.Visible)
        Tree.SelectedNode = AllNodes(Tree.Nodes).First(Function(n) n.Text.Contains("R1"))
        Dim Menu As ToolStripItem = Tree.ContextMenuStrip.Items("mnuBuildinCAD")
        CloseDialogs(Sub() Menu.PerformClick())
        ' The resistor's part, 1 mm high, and nothing else.
        Dim Part As String = Directory.GetFiles(ComponentParts, "RES.SLDPRT").Single()
        Assert.Equal({"1 0.001 0"}, Records(Part, "EXTRUDE").Select(Function(r) $"{r(1)} {r(2)} {r(6)}"))
        Assert.Empty(Directory.GetFiles(Folder, "*one_CONN.SLDPRT"))
        ' Nothing is left being built (closing the window would ask to stop the build).
        Dim Revisions As clsECADRevisions = Main.MdiChildren.OfType(Of frmCWChild)().Single().GetobjRevisions()
        Assert.Equal(clsECADRevisions.eBuildStage.None, Revisions.BuildStage)
        Dim MenuItem = Function(Name As String) As ToolStripItem
                           Tree.ContextMenuStrip.Show(Tree, Point.Empty)
                           Tree.ContextMenuStrip.Close()
                           Return Tree.ContextMenuStrip.Items(Name)
                       End Function
        ' The built resistor, whose part went into the library, can be disassociated too.
        Tree.SelectedNode = AllNodes(Tree.Nodes).First(Function(n) n.Text = "RES")
        Assert.True(MenuItem("mnuDisassociate").Enabled)

        ' The connector associated with that part can be disassociated: out of the library, no part, not built.
        Dim Conn As clsBaseComponent = Revisions.latest.objECAD.Boards(0).Components.Single(Function(c) c.Name = "CONN")
        Tree.SelectedNode = AllNodes(Tree.Nodes).First(Function(n) n.Text = "CONN")
        CloseDialogs(Sub() MenuItem("mnuAssociate").PerformClick(), Part)
        Assert.Equal(Part, Conn.CADPath)
        Dim Disassociate As ToolStripItem = MenuItem("mnuDisassociate")
        Assert.True(Disassociate.Enabled)
        CloseDialogs(Sub() Disassociate.PerformClick())
        Assert.Equal("", Conn.CADPath)
        Assert.False(MenuItem("mnuDisassociate").Enabled)

        ' Opened again, the board's resistor is found in the library: it can be disassociated, which takes it out.
        Main.MdiChildren.OfType(Of frmCWChild)().Single().ResetDirtyFlag()
        CloseDialogs(Sub() Main.MdiChildren.OfType(Of frmCWChild)().Single().Close())
        Main.OpenECADFile(Board)
        Tree = Descendants(Main.MdiChildren.OfType(Of frmCWChild)().Single().ctlUDTTree).OfType(Of TreeView)().First(Function(t) t.Visible)
        Dim Res As clsBaseComponent = Main.MdiChildren.OfType(Of frmCWChild)().Single().GetobjRevisions().latest.objECAD.Boards(0).Components.Single(Function(c) c.Name = "RES")
        Tree.SelectedNode = AllNodes(Tree.Nodes).First(Function(n) n.Text = "RES")
        Disassociate = MenuItem("mnuDisassociate")
        Assert.True(Disassociate.Enabled)
        CloseDialogs(Sub() Disassociate.PerformClick())
        Assert.Equal("", Res.CADPath)
        Assert.False(belbeLor.clsLibrary.Instance.IsComponentInLibrary(Res))
    End Sub

    <Fact>
    Public Sub ImportAsPartHandsTemporaryIdfFilesToTheHostAndRemovesThem()
        Main.OpenECADFile(WriteBoard("aspart"))
        Click("btnToBMPart")
        Dim Part As ModelDoc2 = CType(Host.ActiveDoc, ModelDoc2)
        Assert.Equal(1, Part.GetType())  ' a part, of the temporary board file
        Assert.Equal("aspart_temp$", Part.GetTitle())
        Assert.Empty(Directory.GetFiles(Folder, "*temp$*"))
    End Sub

    <Fact>
    Public Sub BuildWithNoBoardOpenDoesNothingAndSaysSo()
        Assert.False(RibbonItem(Main.RibbonMain, "btnToCAD").Enabled)
        Assert.Equal(0, Main.Build(False, ""))
        Assert.Null(Host.GetFirstDocument())
    End Sub

End Class
