Imports cwFilterCtl
Imports cwUDTDEF
Imports Xunit

Public Class FilterCtlTests

    ''' <summary>
    ''' One folder is shared by every test in the class. The static constructor points both config
    ''' variables at it before any test reads options.
    ''' </summary>
    Private Shared ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "cw-filter-" & Guid.NewGuid().ToString("N"))

    Shared Sub New()
        ' The options the IDF reader reads come from the user's folder: give it an empty one.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Folder)
        Environment.SetEnvironmentVariable("APPDATA", Folder)
        Directory.CreateDirectory(Folder)
    End Sub

    ''' <summary>Writes an IDF board with four parts 1.0, 1.6, 2.5 and 8.5 mm high, placed once each, and reads it.</summary>
    Private Shared Function ReadBoard() As clsUDTDEF
        ' Worked row for i = 2: part "P2 PN2 MM 2.5" with a 2 by 1 outline, placed as "P2 PN2 U2"
        ' at "25 10 0 0 TOP PLACED". Parts sit at x 5, 15, 25 and 35.
        Dim heights As String() = {"1.0", "1.6", "2.5", "8.5"}
        File.WriteAllLines(Path.Combine(Folder, "four.emp"), {".HEADER", "LIBRARY_FILE 3.0 ""Tester 1"" 2026/12/15.01:00:00 1", ".END_HEADER"}.Concat(
            heights.SelectMany(Function(h, i) {".ELECTRICAL", "P" & i & " PN" & i & " MM " & h, "0 0 0 0", "0 2 0 0", "0 2 1 0", "0 0 0 0", ".END_ELECTRICAL"})))
        File.WriteAllLines(Path.Combine(Folder, "four.emn"), {".HEADER", "BOARD_FILE 3.0 ""Tester 1"" 2026/12/15.01:00:00 1", "four MM", ".END_HEADER",
            ".BOARD_OUTLINE MCAD", "1.6", "0 0 0 0", "0 50 0 0", "0 50 20 0", "0 0 20 0", "0 0 0 0", ".END_BOARD_OUTLINE", ".PLACEMENT"}.Concat(
            heights.SelectMany(Function(h, i) {"P" & i & " PN" & i & " U" & i, (5 + 10 * i) & " 10 0 0 TOP PLACED"})).Concat({".END_PLACEMENT"}))
        Dim errorsFound As Boolean
        Dim errors As clsImportError() = Nothing
        ' Import errors are not checked.
        Return New cwIDFUDT.clsIDFUDT().IDFFiletoUDT(Path.Combine(Folder, "four.emn"), Path.Combine(Folder, "four.emp"), errorsFound, errors).objECAD
    End Function

    ''' <summary>Whether each component and its instance, lowest first, are filtered out.</summary>
    Private Shared Sub AssertOut(ByVal ECAD As clsUDTDEF, ByVal ParamArray Expected As Boolean())
        ' Sorting by height fixes the order of Expected as 1.0, 1.6, 2.5, 8.5. Each component is
        ' placed once, so Instances(0) is its only instance.
        Dim components As clsComponent() = ECAD.Boards(0).Components.OrderBy(Function(c) c.Height).ToArray()
        Assert.Equal(Expected, components.Select(Function(c) c.IsFilteredOut()))
        Assert.Equal(Expected, components.Select(Function(c) c.Instances(0).IsFilteredOut()))
    End Sub

    Private Shared Sub AddHole(ByVal Board As clsBoard, ByVal Plated As Boolean, ByVal Diameter As Double)
        Board.AddHole(Plated).Shape.AddExtrusion().AddLineSegment(clsLineSegment.enumsegType.Circle).Diameter = Diameter
    End Sub

    ''' <summary>Fills the rule fields of a panel and clicks one of its buttons.</summary>
    Private Shared Sub Enter(ByVal Panel As ctlFilterBase, ByVal PropertyName As String, ByVal Condition As String, ByVal Value As String, ByVal ButtonIn As Button)
        ' The condition must equal one of the combo's items, since it is set through SelectedItem.
        Panel.cboProperty.Text = PropertyName
        Panel.cboCondition.SelectedItem = Condition
        Panel.txtValue.Text = Value
        ButtonIn.PerformClick()
    End Sub

    ''' <summary>Adds the rule ("Property Condition Value") through the panel to a new rule set; it is
    ''' to filter out the first item and keep the second.</summary>
    Private Shared Sub AssertRuleFiltersTheFirst(ByVal Panel As ctlFilterBase, ByVal ECAD As clsUDTDEF, ByVal Rule As String, ByVal Items As clsBaseComponent())
        ' The panel is a child of the form, so disposing the form also disposes the panel.
        Using frm As New Form
            frm.Controls.Add(Panel)
            frm.Show()
            Panel.LoadData(ECAD, New clsRules)
            ' Fields are split on spaces, so a rule value passed here cannot contain a space.
            Dim fields As String() = Rule.Split(" "c)
            Enter(Panel, fields(0), fields(1), fields(2), Panel.btnAdd)
            Assert.Equal({True, False}, Items.Select(Function(i) i.IsFilteredOut()))
        End Using
    End Sub

    <Fact>
    Public Sub ComponentHeightRuleFiltersTheLowPartsAlsoThroughACwfFileAndItsRemovalBringsThemBack()
        Dim objECAD As clsUDTDEF = ReadBoard()
        Dim objRules As New clsRules
        Using frm As New Form, panel As New AdvComponentFilter
            frm.Controls.Add(panel)
            frm.Show()
            Dim recalculated As Integer = 0
            AddHandler panel.Recalculated, Sub() recalculated += 1
            panel.LoadData(objECAD, objRules)

            ' Worked case: "Height LessThan 2" filters out the 1.0 and 1.6 parts and keeps 2.5 and
            ' 8.5. It raises Recalculated once.
            Enter(panel, "Height", "LessThan", "2", panel.btnAdd)
            Assert.Equal(1, recalculated)
            Assert.Equal("Component: Height LessThan 2", panel.lstRules.Items(0).Text)
            AssertOut(objECAD, True, True, False, False)
            ' A property the parts don't have matches nothing.
            Enter(panel, "Weight", "LessThan", "2", panel.btnAdd)
            ' The Weight rule is still stored, as the later count of one rule after removal shows.
            AssertOut(objECAD, True, True, False, False)

            ' Exported and imported into another board as the main window does.
            Dim objSerializer As New clsRulesSerializer
            ' Saving and loading the .cwf must give rules that filter a freshly read board in the
            ' same way.
            Assert.True(objSerializer.SaveRules(Path.Combine(Folder, "four.cwf"), objRules))
            Dim objOther As clsUDTDEF = ReadBoard()
            Dim objLoaded As clsRules = objSerializer.LoadRules(Path.Combine(Folder, "four.cwf"), True)
            objOther.Boards(0).ApplyRules(objLoaded)
            AssertOut(objOther, True, True, False, False)
            ' The import dialog lists each rule's whole text.
            Using dlg As New CircuitWorks.frmImportFilters
                dlg.SetRules(objLoaded)
                dlg.Show()
                Dim lv As ListView = dlg.Controls.OfType(Of GroupBox)().Single().Controls.OfType(Of ListView)().Single()
                Assert.Equal("Component: Height LessThan 2", lv.Items(0).Text)
                ' The first column is at least as wide as its text, so the rule is shown in full.
                Assert.True(lv.Columns(0).Width >= TextRenderer.MeasureText(lv.Items(0).Text, lv.Font).Width)
            End Using

            ' Removing the height rule raises the third Recalculated, after one for each added
            ' rule. Only the Weight rule remains, and every part comes back.
            panel.lstRules.Items(0).Selected = True
            panel.btnRemove.PerformClick()
            Assert.Equal(3, recalculated)
            Assert.Equal(1, objRules.nRules)
            AssertOut(objECAD, False, False, False, False)
        End Using
    End Sub

    <Fact>
    Public Sub HoleRuleOnDiameterFiltersOnlyMatchingHolesAndAnEmptyValueIsRefused()
        Dim objECAD As New clsUDTDEF
        Dim objBoard As clsBoard = objECAD.AddBoard()
        ' Holes: non-plated 1 mm, non-plated 3 mm, plated 3 mm.
        AddHole(objBoard, False, 1)
        AddHole(objBoard, False, 3)
        AddHole(objBoard, True, 3)
        Dim objRules As New clsRules
        Using frm As New Form, panel As New clsHoleFilter
            frm.Controls.Add(panel)
            frm.Show()
            Dim messages As Integer = 0
            AddHandler panel.SendMessage, Sub(text, type) messages += 1
            panel.LoadData(objECAD, objRules, False)

            ' Only the non-plated 3 mm hole is filtered out. The plated 3 mm hole stays in, so the
            ' rule added through this panel reaches the non-plated holes only.
            Enter(panel, "Diameter", "GreaterThan", "2", panel.btnAdd)
            Assert.False(objBoard.NonPlatedHoles(0).IsFilteredOut())
            Assert.True(objBoard.NonPlatedHoles(1).IsFilteredOut())
            Assert.False(objBoard.PlatedHoles(0).IsFilteredOut())

            ' A blank value triggers exactly one SendMessage and adds no rule, so the single
            ' rule's value is still "2".
            Enter(panel, "Diameter", "LessThan", " ", panel.btnAdd)
            Assert.Equal(1, messages)
            Assert.Equal(1, objRules.nRules)
            Assert.Equal("2", objRules.Rules(0).Value)
        End Using
    End Sub

    <Fact>
    Public Sub HoleRulesMatchTheNameTheUserSeesAndTheOwnerAndTypeInAnySpelling()
        Dim objECAD As New clsUDTDEF
        Dim b As clsBoard = objECAD.AddBoard()
        Dim holes As clsHole() = {b.AddHole(True), b.AddHole(True)}
        ' Hole 0 carries "Fixing" only as its custom name, and hole 1 only as its Name. A name
        ' rule therefore filters hole 0 alone, matching the name the user sees.
        holes(0).customName = "Fixing"
        holes(1).Name = "Fixing"
        holes(0).HoleOwner = clsHole.enmHoleOwner.ECAD
        holes(1).HoleOwner = clsHole.enmHoleOwner.MCAD
        holes(0).HoleType = clsHole.enmHoleType.ElectricalPin
        holes(1).HoleType = clsHole.enmHoleType.Tooling

        AssertRuleFiltersTheFirst(New clsHoleFilter, objECAD, "Name Equals Fixing", holes)
        AssertRuleFiltersTheFirst(New clsHoleFilter, objECAD, "HoleOwner Equals ECAD", holes)
        ' The value "enmPinHole" matches the ElectricalPin hole and not the Tooling one.
        AssertRuleFiltersTheFirst(New clsHoleFilter, objECAD, "HoleType Equals enmPinHole", holes)
    End Sub

    <Fact>
    Public Sub EachOtherPanelsRuleFiltersTheItemThatHoldsTheValue()
        Dim objECAD As New clsUDTDEF
        Dim b As clsBoard = objECAD.AddBoard()
        ' In each pair only the first item is given the value; the second keeps its default.
        Dim traces As clsTrace() = {b.AddTrace(), b.AddTrace()}
        traces(0).Height = 0.07
        Dim pads As clsPad() = {b.AddPad(), b.AddPad()}
        pads(0).AssPinID = "U1.3"
        ' A via's height is its shape's, as its property panel shows it.
        Dim vias As clsVia() = {b.AddVia(), b.AddVia()}
        ' Via heights are 0.8 and 1.6, so "LessThan 1" filters out the first via only.
        vias(0).Shape.AddExtrusion().zMax = 0.8
        vias(1).Shape.AddExtrusion().zMax = 1.6
        Dim areas As clsFilledArea() = {b.AddFilledArea(), b.AddFilledArea()}
        areas(0).ID = "GND"
        Dim outlines As clsKeepout() = {b.AddKeepout(clsBaseComponent.ComponentType.OtherOutline), b.AddKeepout(clsBaseComponent.ComponentType.OtherOutline)}
        outlines(0).Owner = clsKeepout.KeepoutOwner.MCAD
        Dim notes As clsNote() = {b.AddNote(), b.AddNote()}
        notes(0).Font = "Arial"
        Dim holes As clsHole() = {b.AddHole(True), b.AddHole(True)}
        holes(0).AssociatedPart = "J1"

        AssertRuleFiltersTheFirst(New ctlTraceFilter, objECAD, "Height GreaterThan 0.05", traces)
        AssertRuleFiltersTheFirst(New ctlPadFilter, objECAD, "AssPinID Equals U1.3", pads)
        AssertRuleFiltersTheFirst(New ctlViaFilterCtl, objECAD, "Height LessThan 1", vias)
        AssertRuleFiltersTheFirst(New ctlFilledAreaFilter, objECAD, "ID Equals GND", areas)
        AssertRuleFiltersTheFirst(New ctlOutlines, objECAD, "Owner Equals MCAD", outlines)
        AssertRuleFiltersTheFirst(New ctlTextFilter, objECAD, "Font Equals Arial", notes)
        AssertRuleFiltersTheFirst(New clsHoleFilter, objECAD, "AssociatedPart Equals J1", holes)
    End Sub

End Class
