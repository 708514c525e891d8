Imports cwUDTDEF
Imports SolidWorks.Interop.sldworks

Public Class BuildTests
    Implements IDisposable

    Private ReadOnly Bench As New Bench

    Public Sub Dispose() Implements IDisposable.Dispose
        Bench.Dispose()
    End Sub

    ''' <summary>The translation of a placement in mm and its turn about Z in degrees (0 to 360).</summary>
    Private Shared Function Placement(ByVal objComponent As Component2) As Double()
        Dim t() As Double = CType(objComponent.Transform2.ArrayData, Double())
        Return {Math.Round(t(9) * 1000, 3), Math.Round(t(10) * 1000, 3), Math.Round((Math.Atan2(t(1), t(0)) * 180 / Math.PI + 360) Mod 360, 3)}
    End Function

    <Fact>
    Public Sub BuildsTheBoardPartThePackagePartsAndTheAssembly()
        Dim objAssembly As AssemblyDoc = Bench.Build(Bench.NewModel())
        Dim objPlaced As Dictionary(Of String, Component2) = Bench.Placed(objAssembly)

        ' The board and one component per placement.
        Assert.Equal({"", "C1", "R1", "R2"}, objPlaced.Keys.OrderBy(Function(k) k))

        ' The board part: the outline extruded through the board's thickness, the hole cut out.
        Dim objBoardPart As PartDoc = CType(objPlaced("").GetModelDoc2(), PartDoc)
        Dim Box() As Double = CType(objBoardPart.GetPartBox(True), Double())
        Assert.Equal({100, 60, Bench.Thickness}, {Math.Round((Box(3) - Box(0)) * 1000, 6), Math.Round((Box(4) - Box(1)) * 1000, 6), Math.Round((Box(5) - Box(2)) * 1000, 6)})
        Dim Volume As Double = CType(CType(objBoardPart.GetBodies2(0, True), Object())(0), Body2).GetMassProperties(1)(3)
        Assert.Equal((100 * 60 - Math.PI * 1.6 * 1.6) * Bench.Thickness, Volume * 1000000000.0, 0)

        ' One part per package, shared by its placements.
        Assert.Equal(objPlaced("R1").GetPathName(), objPlaced("R2").GetPathName())
        Assert.NotEqual(objPlaced("R1").GetPathName(), objPlaced("C1").GetPathName())
        Assert.True(File.Exists(objPlaced("C1").GetPathName()))

        ' Each placement at its position and rotation; C1, underneath, turned over about the Y axis (X pointing back).
        Assert.Equal({30, 20, 0}, Placement(objPlaced("R1")))
        Assert.Equal({50, 40, 270}, Placement(objPlaced("R2")))
        Assert.Equal({70, 30, 180}, Placement(objPlaced("C1")))
    End Sub

    <Fact>
    Public Sub ExportsTheAssemblyBackToTheModelItWasBuiltFrom()
        Bench.Build(Bench.NewModel())

        Dim Success As Boolean
        Dim objExported As clsECADRevisions = Bench.CAD.ExportAssembly(Success, False)
        Assert.True(Success)
        Dim objBoard As clsBoard = objExported.objECAD.Boards(0)

        ' The outline and the thickness of the board.
        Assert.Equal(Bench.Thickness, objBoard.BoardZMax - objBoard.BoardZMin, 6)
        Dim objOutline As clsExtrusion = objBoard.Shape.Extrusions.Single()
        Assert.Equal({"0,0-100,0", "100,0-100,60", "100,60-0,60", "0,60-0,0"},
                     objOutline.LineSegments.Select(Function(l) $"{l.x1},{l.y1}-{l.x2},{l.y2}"))

        ' The hole, as a circle of its diameter at its position.
        Dim objHole As clsHole = objBoard.NonPlatedHoles.Single()
        Assert.Equal({10, 10, 3.2}, {objHole.Xpos, objHole.Ypos, Math.Round(objHole.Shape.Extrusions(0).LineSegments(0).Diameter, 6)})
        Assert.Equal(0, objBoard.nPlatedHoles)

        ' The packages with their placements, found by their part properties.
        Assert.Equal({"CAP0805", "RES0603"}, objBoard.Components.Select(Function(c) c.Name).OrderBy(Function(n) n))
        Dim Placements As Dictionary(Of String, clsInstance) = objBoard.Components.SelectMany(Function(c) c.Instances).ToDictionary(Function(i) i.RefDes)
        Assert.Equal({"C1", "R1", "R2"}, Placements.Keys.OrderBy(Function(k) k))
        Assert.Equal({30, 20, 0}, {Placements("R1").Xpos, Placements("R1").Ypos, Placements("R1").Rotation})
        Assert.Equal({50, 40, 270}, {Placements("R2").Xpos, Placements("R2").Ypos, Placements("R2").Rotation})
        Assert.Equal({70, 30, 0}, {Placements("C1").Xpos, Placements("C1").Ypos, Placements("C1").Rotation})
        Assert.Equal({True, True, False}, {Placements("R1").OnTop, Placements("R2").OnTop, Placements("C1").OnTop})
        Assert.Equal("RES0603", Placements("R2").PartNumber)
        ' Each package outline comes back unturned about its origin, also from the turned and the bottom
        ' placement, with the package's height.
        Dim objResistor As clsExtrusion = objBoard.Components.Single(Function(c) c.Name = "RES0603").Shape.Extrusions(0)
        Assert.Equal({-1, -0.5, 1, 0.5, 0, 0.8}, {objResistor.LineSegments.Min(Function(l) Math.Round(l.x1, 6)), objResistor.LineSegments.Min(Function(l) Math.Round(l.y1, 6)),
                                                 objResistor.LineSegments.Max(Function(l) Math.Round(l.x1, 6)), objResistor.LineSegments.Max(Function(l) Math.Round(l.y1, 6)),
                                                 objResistor.zMin, objResistor.zMax})
        Dim objCapacitor As clsExtrusion = objBoard.Components.Single(Function(c) c.Name = "CAP0805").Shape.Extrusions(0)
        Assert.Equal({-1.5, -1, 1.5, 1, 0, 1.2}, {objCapacitor.LineSegments.Min(Function(l) Math.Round(l.x1, 6)), objCapacitor.LineSegments.Min(Function(l) Math.Round(l.y1, 6)),
                                                 objCapacitor.LineSegments.Max(Function(l) Math.Round(l.x1, 6)), objCapacitor.LineSegments.Max(Function(l) Math.Round(l.y1, 6)),
                                                 objCapacitor.zMin, objCapacitor.zMax})
    End Sub

    <Fact>
    Public Sub UpdateMovesAnInstanceAndDeletesOneByReferenceDesignator()
        Dim objModel As clsECADRevisions = Bench.NewModel()
        Dim objAssembly As AssemblyDoc = Bench.Build(objModel)
        Dim objResistor As clsComponent = objModel.objECAD.Boards(0).Components(0)

        objResistor.Instances(0).Xpos = 35
        objResistor.Instances(0).Ypos = 45
        Assert.True(Bench.CAD.UpdateComponentPosition2(objResistor, 0, True, ""))
        Assert.True(Bench.CAD.DeleteComponentByRefDes("C1"))

        Dim objPlaced As Dictionary(Of String, Component2) = Bench.Placed(objAssembly)
        Assert.Equal({"", "R1", "R2"}, objPlaced.Keys.OrderBy(Function(k) k))
        Assert.Equal({35, 45, 0}, Placement(objPlaced("R1")))
        Assert.Equal({50, 40, 270}, Placement(objPlaced("R2")))

        ' A reference designator that is not in the assembly is neither moved nor deleted.
        objResistor.Instances(0).RefDes = "R9"
        Assert.False(Bench.CAD.UpdateComponentPosition2(objResistor, 0, True, ""))
        Assert.False(Bench.CAD.DeleteComponentByRefDes("R9"))
    End Sub

    <Fact>
    Public Sub AddingOnlyFilteredOutPlacementsAddsNothingAndRestoresTheUserPreference()
        Dim objModel As clsECADRevisions = Bench.NewModel()
        Dim objAssembly As AssemblyDoc = Bench.Build(objModel)
        Dim objResistor As clsComponent = objModel.objECAD.Boards(0).Components(0)
        objResistor.FilterOut()
        ' The preference the add switches off while it places components.
        Bench.App.SetUserPreferenceToggle(18, True)

        Assert.True(Bench.CAD.AddComponentsToAssembly({objResistor}, "", False, "", False, False))

        Assert.True(Bench.App.GetUserPreferenceToggle(18))
        Assert.Equal({"", "C1", "R1", "R2"}, Bench.Placed(objAssembly).Keys.OrderBy(Function(k) k))
    End Sub

    ''' <summary>
    ''' A package whose part file is missing: setting up or changing its height configuration
    ''' fails, and parts opened after it are still shown.
    ''' </summary>
    <Fact>
    Public Sub APackageWithoutItsPartLeavesPartsShown()
        Dim objMissing As New clsComponent
        objMissing.Name = "MISSING"
        objMissing.CADPath = Path.Combine(Bench.Folder, "MISSING.SLDPRT")
        Dim objPlaced As clsInstance = objMissing.AddInstance()
        objPlaced.RefDes = "U1"
        objPlaced.InstanceHeight = 2.5

        Assert.False(Bench.CAD.CheckAndAddComponentConfigurations(objMissing))
        Assert.True(Bench.App.GetDocumentVisible(SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART))
        Assert.False(Bench.CAD.ChangeConfigurationByRefDes(objMissing, 0, 2.5))
        Assert.True(Bench.App.GetDocumentVisible(SolidWorks.Interop.swconst.swDocumentTypes_e.swDocPART))
    End Sub

    ''' <summary>
    ''' A placement given a height of its own: its part gets a configuration of that height, whose
    ''' height property is in millimetres while the display units are those of the CAD host.
    ''' </summary>
    <Fact>
    Public Sub AChangedPlacementHeightIsStoredInMillimetres()
        Dim objModel As clsECADRevisions = Bench.NewModel()
        Dim objAssembly As AssemblyDoc = Bench.Build(objModel)
        Dim objResistor As clsComponent = objModel.objECAD.Boards(0).Components(0)
        cwOPTDEF.clsOptions.Instance.DisplayUnits = cwOPTDEF.CwLmDisplayUnit.eSameAsCAD

        Assert.True(Bench.CAD.ChangeConfigurationByRefDes(objResistor, 0, 2.5))

        Dim objPart As ModelDoc2 = Bench.Placed(objAssembly)("R1").GetModelDoc2()
        Assert.Equal(2.5, CDbl(objPart.GetCustomInfoValue("2.5", cwOPTDEF.clsOptions.Instance.PropCompHeight)), 6)
    End Sub

    ''' <summary>
    ''' A placement with a height of its own when its part is built: the configuration made for it
    ''' has its height property in millimetres while the display units are those of the CAD host.
    ''' </summary>
    <Fact>
    Public Sub APlacementHeightAtBuildIsStoredInMillimetres()
        Dim objModel As clsECADRevisions = Bench.NewModel()
        objModel.objECAD.Boards(0).Components(0).Instances(0).InstanceHeight = 2.5
        cwOPTDEF.clsOptions.Instance.DisplayUnits = cwOPTDEF.CwLmDisplayUnit.eSameAsCAD

        Dim objPart As ModelDoc2 = Bench.Placed(Bench.Build(objModel))("R1").GetModelDoc2()
        Assert.Equal(2.5, CDbl(objPart.GetCustomInfoValue("2.5", cwOPTDEF.clsOptions.Instance.PropCompHeight)), 6)
    End Sub

    ''' <summary>The export wizard on assemblies built from the bench's model.</summary>
    <Fact>
    Public Sub ExportWizardIsShownForAnAssemblyWithoutABoardAfterOneWithABoard()
        Dim objModel As clsECADRevisions = Bench.NewModel()
        Bench.Build(objModel)
        Dim Success As Boolean
        Assert.NotNull(Bench.CAD.ExportAssembly(Success, False))
        Dim Alignment As Byte = Bench.CAD.GetCurrentAssyAlignment()

        ' A second assembly with the packages only, aligned as the first.
        Assert.True(Bench.CAD.CreateCADAssembly("Packages" & cwOPTDEF.clsOptions.Instance.CADAssyExt))
        Dim objParts As New List(Of clsBaseComponent)(objModel.objECAD.Boards(0).Components)
        Assert.True(Bench.CAD.AddComponentsToAssembly(objParts.ToArray(), "", False, "", False, False))
        Assert.True(Bench.CAD.SetCurrentAssyAlignment(Alignment))

        ' With no board to take the alignment from, the wizard is shown rather than skipped.
        Dim Skipped As Boolean = False
        AddHandler Bench.CAD.WizardCompleted, Sub() Skipped = True
        Bench.CAD.ShowExportWizard(False)
        Assert.False(Skipped)
    End Sub

    ''' <summary>The in-place update of the board of a built assembly.</summary>
    <Fact>
    Public Sub ABoardThatNowHasPadsIsNotUpdatedInPlace()
        Dim objModel As clsECADRevisions = Bench.NewModel()
        Dim objAssembly As AssemblyDoc = Bench.Build(objModel)
        Dim strBoardName As String = Bench.CAD.GetBoardComponentName(Nothing)

        ' The change is a thicker board; the new board also has a pad, which the update cannot draw.
        Dim objChanges As clsBoard = objModel.objECAD.CopyOf().Boards(0)
        objChanges.Height = 2
        Dim objNewBoard As clsBoard = objModel.objECAD.Boards(0)
        objNewBoard.AddPad().Name = "P1"

        Assert.False(Bench.CAD.UpdateBoardEntities(strBoardName, objChanges, objNewBoard, ""))
        Dim Box() As Double = CType(CType(Bench.Placed(objAssembly)("").GetModelDoc2(), PartDoc).GetPartBox(True), Double())
        Assert.Equal(Bench.Thickness, Math.Round((Box(5) - Box(2)) * 1000, 6))
    End Sub

    ''' <summary>
    ''' An upload folder without subfolders: with no document open there is no board to upload, and
    ''' there is no cache folder to empty.
    ''' </summary>
    <Fact>
    Public Sub AnUploadFolderWithoutSubfoldersIsNoError()
        GetType(swCADFunc.clsSWFunc).GetField("uploadedfilePath", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Bench.CAD, Bench.Folder)
        Assert.False(Bench.CAD.UploadModelTo3dExperiecne(Path.Combine(Bench.Folder, "Bench.SLDPRT"), "", True, ""))
        Bench.CAD.DeleteLatestCacheDir()
    End Sub

    ''' <summary>
    ''' The in-place update of a keep-out of a built board: only its own feature is drawn again,
    ''' also where another keep-out's name holds its name.
    ''' </summary>
    <Fact>
    Public Sub UpdatingAKeepoutRedrawsItAndLeavesTheOthers()
        Dim objModel As clsECADRevisions = Bench.NewModel()
        Dim objNewBoard As clsBoard = objModel.objECAD.Boards(0)
        For Each Name As String In {"A1", "A10"}
            Dim objKeepout As clsKeepout = objNewBoard.AddKeepout(clsBaseComponent.ComponentType.RouteKeepOut)
            objKeepout.Name = Name
            Dim objArea As clsExtrusion = objKeepout.Shape.AddExtrusion()
            objArea.zMax = 1
            Dim Corners(,) As Double = {{20, 5}, {40, 5}, {40, 15}, {20, 15}}
            For i As Integer = 0 To 3
                Dim objSide As clsLineSegment = objArea.AddLineSegment()
                objSide.x1 = Corners(i, 0) : objSide.y1 = Corners(i, 1) : objSide.x2 = Corners((i + 1) Mod 4, 0) : objSide.y2 = Corners((i + 1) Mod 4, 1)
            Next
        Next
        Dim objAssembly As AssemblyDoc = Bench.Build(objModel)

        ' A1 alone has changed.
        Dim objChanges As New clsBoard
        objChanges.AddExistingKeepout(objNewBoard.RouteKeepOuts(0))
        Assert.True(Bench.CAD.UpdateBoardEntities(Bench.CAD.GetBoardComponentName(Nothing), objChanges, objNewBoard, "RK"))

        Dim Names As New List(Of String)
        Dim swFeat As Feature = CType(Bench.Placed(objAssembly)("").GetModelDoc2(), ModelDoc2).FirstFeature()
        Do While swFeat IsNot Nothing
            Names.Add(swFeat.Name)
            swFeat = swFeat.GetNextFeature()
        Loop
        ' A10 is left as it was, and A1 is drawn again after it.
        Assert.Equal({"Route Keep-out A10", "Route Keep-out A1"}, Names.Where(Function(n) n.StartsWith("Route")))
    End Sub

    ''' <summary>The CAD functions made without a host given, as the lazy instance is.</summary>
    Private Class Unconnected
        Inherits swCADFunc.clsSWFunc
    End Class

    ''' <summary>
    ''' With no host running and none found to start, connecting gives up instead of waiting for one.
    ''' </summary>
    <Fact>
    Public Sub ConnectingGivesUpWhenNoHostRunsOrCanBeStarted()
        Dim Making As Threading.Tasks.Task(Of Unconnected) = Threading.Tasks.Task.Run(Function() New Unconnected)
        Assert.True(Making.Wait(TimeSpan.FromSeconds(30)))
        Making.Result.DetachEventHandlers()
    End Sub

    ''' <summary>The properties window on a single keep-out of each kind the tree lists.</summary>
    <Fact>
    Public Sub PropertiesShowTheSelectedKeepoutOfItsKind()
        Dim objModel As clsECADRevisions = Bench.NewModel()
        Dim Kinds As New Dictionary(Of String, clsBaseComponent.ComponentType) From {
            {"TK", clsBaseComponent.ComponentType.TraceKeepOut}, {"PK", clsBaseComponent.ComponentType.TestPointKeepOut}, {"SK", clsBaseComponent.ComponentType.SilkKeepOut},
            {"HK", clsBaseComponent.ComponentType.HoleKeepOut}}
        For Each Kind As KeyValuePair(Of String, clsBaseComponent.ComponentType) In Kinds
            objModel.objECAD.Boards(0).AddKeepout(Kind.Value).Name = Kind.Key & "1"
        Next

        Using objForm As New swCADFunc.frmSWProperties
            For Each Kind As String In Kinds.Keys
                objForm.ShowProperties(objModel, Kind, 1, 0)
                Assert.Contains(Kind & "1", Shown(objForm))
            Next
        End Using
    End Sub

    ''' <summary>The Z range of a layer body, which the copper coverage looks up its faces by.</summary>
    <Fact>
    Public Sub FaceZsOfABodyAreItsLowestAndHighestFaces()
        ' A body of three faces along Z, at 0, 1.6 and 0.5 mm in that order, as a board with a pocket cut from underneath.
        Dim swModeler As Modeler = CType(Bench.App.GetModeler(), Modeler)
        Dim Disc As Func(Of Double, Body2) = Function(z) CType(CType(swModeler.CreatePlanarSurface2(New Double() {0, 0, z}, New Double() {0, 0, 1}, New Double() {1, 0, 0}), Surface).CreateTrimmedSheet4(
            New Object() {swModeler.CreateArc(New Double() {0, 0, z}, New Double() {0, 0, 1}, 0.01, New Double() {0.01, 0, z}, New Double() {0.01, 0, z})}, True), Body2)
        Dim objBody As Body2 = Disc(0)
        For Each z As Double In {0.0016, 0.0005}
            objBody = CType(CType(objBody.Operations2(SolidWorks.Interop.swconst.swBodyOperationType_e.swBodyOperationUnion, Disc(z), 0), Object())(0), Body2)
        Next

        Dim Zs() As Object = {objBody, 0.0, 0.0, CByte(cwOPTDEF.clsOptions.enmOrientation.Top)}
        GetType(swCADFunc.clsSWFunc).GetMethod("GetFaceZs", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Bench.CAD, Zs)
        Assert.Equal({0, 1.6}, {Math.Round(CDbl(Zs(1)) * 1000, 6), Math.Round(CDbl(Zs(2)) * 1000, 6)})
    End Sub

    ''' <summary>The copper of a layer: a trace is joined to the layer's body.</summary>
    <Fact>
    Public Sub ATraceIsJoinedToItsLayerBody()
        Dim swModeler As Modeler = CType(Bench.App.GetModeler(), Modeler)
        ' A layer of copper 0.035 mm thick, a disc 20 mm across, on top of a 1.6 mm board.
        Dim objLayer As Body2 = CType(swModeler.ThickenSheet(CType(CType(swModeler.CreatePlanarSurface2(New Double() {0, 0, 0.0016}, New Double() {0, 0, 1}, New Double() {1, 0, 0}), Surface).CreateTrimmedSheet4(
            New Object() {swModeler.CreateArc(New Double() {0, 0, 0.0016}, New Double() {0, 0, 1}, 0.01, New Double() {0.01, 0, 0.0016}, New Double() {0.01, 0, 0.0016})}, True), Body2), 0.000035, 1), Body2)
        ' A 10 mm trace 0.2 mm wide on the top layer, beside the layer body.
        Dim objTrace As New clsTrace
        objTrace.Shape.OnTop = True
        Dim objCopper As clsExtrusion = objTrace.Shape.AddExtrusion()
        objCopper.zMinLayer = 1 : objCopper.zMaxLayer = 1 : objCopper.zMin = 1.6 : objCopper.zMax = 1.635 : objCopper.LineWidth = 0.2
        Dim objLine As clsLineSegment = objCopper.AddLineSegment()
        objLine.x1 = 20 : objLine.y1 = 20 : objLine.x2 = 30 : objLine.y2 = 20
        Dim objRevisions As New clsECADRevisions
        ' The stage the trace pass reads as going on.
        objRevisions.BuildStage = CType(1, clsECADRevisions.eBuildStage)

        Dim Args() As Object = {objRevisions, objLayer, New clsTrace() {objTrace}, 0, 0, 0.0, 0, New swCADFunc.clsSWFunc.ShowFeedback(Sub(m, i) Return), New swCADFunc.clsSWFunc.ProgressBarValue(Sub(n, o) Return), False, 0.0, 1, swModeler, Bench.App.GetMathUtility()}
        Dim objCopperBody As Body2 = CType(GetType(swCADFunc.clsSWFunc).GetMethod("AddTracesToBody", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Bench.CAD, Args), Body2)
        ' The copper reaches from the layer's edge at -10 mm to the trace's end at 30 mm.
        Dim Box() As Double = CType(objCopperBody.GetBodyBox(), Double())
        Assert.Equal({-10, 30}, {Math.Round(Box(0) * 1000, 6), Math.Round(Box(3) * 1000, 6)})
    End Sub

    ''' <summary>
    ''' The copper of a board of one layer with a 2 mm square pad on the copper layer above it: a
    ''' plain extrusion, as the pad's, makes a solid, and a layer whose base cannot be made, as a
    ''' board outline without curves, is passed over.
    ''' </summary>
    <Fact>
    Public Sub CopperIsMadeFromPlainExtrusionsAndALayerWithoutABaseIsPassedOver()
        Assert.True(Bench.CAD.CreateCADPart())
        Dim objRevisions As New clsECADRevisions
        Dim objBoard As clsBoard = objRevisions.objECAD.AddBoard()
        objBoard.Height = 1.6
        objBoard.Shape.AddExtrusion().zMax = 1.6
        Dim objPad As clsPad = objBoard.AddPad()
        objPad.Xpos = 10 : objPad.Ypos = 10
        Dim objCopper As clsExtrusion = objPad.Shape.AddExtrusion()
        objCopper.zMinLayer = 1 : objCopper.zMaxLayer = 1 : objCopper.zMin = 1.6 : objCopper.zMax = 1.635
        Dim Corners(,) As Double = {{-1, -1}, {1, -1}, {1, 1}, {-1, 1}}
        For i As Integer = 0 To 3
            Dim objSide As clsLineSegment = objCopper.AddLineSegment()
            objSide.x1 = Corners(i, 0) : objSide.y1 = Corners(i, 1) : objSide.x2 = Corners((i + 1) Mod 4, 0) : objSide.y2 = Corners((i + 1) Mod 4, 1)
        Next
        objRevisions.objECAD.AddLayer().height = 1.6
        objRevisions.objECAD.AddLayer().height = 0.035
        objRevisions.objECAD.Layers(1).Pads = {objPad}

        Dim Args() As Object = {Nothing, objPad.Shape.Extrusions, objPad.Xpos, objPad.Ypos, 0.0, False, True, False, 0.0, 0.0, Nothing, False, Bench.App.GetModeler(), Bench.App.GetMathUtility()}
        GetType(swCADFunc.clsSWFunc).GetMethod("AddExtrusionsToBody", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Bench.CAD, Args)
        Dim Box() As Double = CType(CType(Args(0), Body2).GetBodyBox(), Double())
        Assert.Equal({9, 9, 11, 11}, {Box(0), Box(1), Box(3), Box(4)}.Select(Function(v) Math.Round(v * 1000, 6)))

        Assert.Equal(clsECADRevisions.eBuildStage.noError, CType(Bench.CAD.ModelTracesPads(objRevisions, asOneFeature:=True, feedbackfunc:=Sub(m, i) Return, progbarFunc:=Sub(n, o) Return), clsECADRevisions.eBuildStage))
    End Sub

    Private Shared Function Shown(ByVal Parent As Windows.Forms.Control) As String()
        Return Parent.Controls.Cast(Of Windows.Forms.Control)().Where(Function(c) c.Visible).SelectMany(Function(c) If(TypeOf c Is Windows.Forms.TextBox, {c.Text}, Shown(c))).ToArray()
    End Function

End Class
