/*
 * Round-trip tests for the board exchange code: each test builds a board model in memory, saves it
 * through one dialect's FromUDT and Save, reads it back through that dialect's Load and ToUDTAll,
 * and compares the result with what it built. The model is a 100 x 80 mm outline, a dielectric
 * core and part R1, plus keep-outs, drilled holes or more parts as a test needs. The three
 * dialects are the EDMD namespace (2.0, also 1.2), EDMD3X and LORRELIO. Each dialect spells the
 * board and part types its own way, so Board is handed the types to use. Every test writes into a
 * fresh temporary folder, and a few edit the written XML text between save and load to add what
 * the writers leave out.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using cwUDTDEF;
using Xunit;

namespace EDMD.Tests
{
    /// <summary>
    /// xUnit builds a new instance for each test and disposes it afterwards, so each test gets its
    /// own folder and starts with the option the constructor sets.
    /// </summary>
    public class IdxFileTests : IDisposable
    {
        /// <summary>
        /// A unique folder name under the temp path keeps overlapping runs apart; this matters
        /// because the 3.x reader takes other IDX files beside the one it loads.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), "EDMDTests_" + Guid.NewGuid().ToString("N"));

        public IdxFileTests()
        {
            Directory.CreateDirectory(folder);
            // A process-wide option; EachKeepoutKindComesBackInItsOwnList turns it off for one
            // save to reach the newest dialect's other writer. Setting it here gives every test
            // the same start, even when an earlier test stopped while it was off.
            cwOPTDEF.clsOptions.Instance.UseNewIDX3Project = true;
        }

        public void Dispose()
        {
            // Only IOException is caught: a file still held open makes the delete fail and leaves
            // the folder behind without failing the test.
            try { Directory.Delete(folder, true); } catch (IOException) { }
        }

        /// <summary>
        /// Corners in loop order; AssertOutline compares the read segments' start points against
        /// this list in this order, so a reader that starts the loop at another corner or runs it
        /// backwards fails.
        /// </summary>
        private static readonly double[][] Outline = { new[] { 0.0, 0.0 }, new[] { 100.0, 0.0 }, new[] { 100.0, 80.0 }, new[] { 0.0, 80.0 } };

        /// <summary>
        /// Adds one line segment per corner and closes the loop through (i + 1) % n: with four
        /// corners, segment 3 runs from corners[3] back to corners[0]. An empty array adds nothing.
        /// </summary>
        private static void AddRectangle(clsExtrusion ext, double[][] corners)
        {
            for (int i = 0; i < corners.Length; i++)
            {
                clsLineSegment seg = ext.AddLineSegment();
                seg.x1 = corners[i][0];
                seg.y1 = corners[i][1];
                seg.x2 = corners[(i + 1) % corners.Length][0];
                seg.y2 = corners[(i + 1) % corners.Length][1];
            }
        }

        /// <summary>
        /// A 100 x 80 mm board, 1.6 mm thick, with one 2 x 1 mm part R1 at (10, 20) turned 90 degrees on the bottom. The board
        /// and part types are given in the spelling the dialect's writer looks for.
        /// </summary>
        private static clsECADRevisions Board(clsBaseComponent.ComponentType boardType, clsBaseComponent.ComponentType partType)
        {
            clsECADRevisions revs = new clsECADRevisions();
            revs.BoardName = "BRD1";
            // One dielectric layer spanning 0 to 1.6 mm, the same thickness as the outline's zMax
            // set below.
            clsLayer core = revs.objECAD.AddLayer();
            core.type = clsLayer.layerType.Dielectric;
            core.lowerBound = 0;
            core.upperBound = 1.6;

            clsBoard board = revs.objECAD.AddBoard();
            board.Name = "BRD1";
            board.Type = boardType;
            board.AddInstance();
            clsExtrusion outline = board.Shape.AddExtrusion();
            outline.zMax = 1.6;
            AddRectangle(outline, Outline);

            // Package R0603 with part number RES-10K; AssertPart checks both, and that exactly one
            // component with exactly one instance comes back.
            clsComponent part = board.AddComponent();
            part.Name = "R0603";
            part.PartNumber = "RES-10K";
            part.Type = partType;
            part.Height = 0.5;
            clsExtrusion body = part.Shape.AddExtrusion();
            body.zMax = 0.5;
            body.ExtrudeType = clsExtrusion.enmExtrudeType.PROFILE;
            // A 2 x 1 mm body centred on the part's origin, so R1's placement alone decides where
            // the body lies.
            AddRectangle(body, new[] { new[] { -1.0, -0.5 }, new[] { 1.0, -0.5 }, new[] { 1.0, 0.5 }, new[] { -1.0, 0.5 } });
            clsInstance r1 = part.AddInstance();
            r1.RefDes = "R1";
            r1.Xpos = 10;
            r1.Ypos = 20;
            // A 90 degree turn on the bottom side makes the round trip test the angle and the side
            // as well as the position.
            r1.Rotation = 90;
            r1.OnTop = false;
            return revs;
        }

        private static void AssertOutline(clsBoard board)
        {
            // Exactly one outline extrusion; a reader that returns a second one fails here.
            Assert.Equal(1, board.Shape.nExtrusions);
            clsLineSegment[] segs = board.Shape.Extrusions[0].LineSegments;
            // Only start points are compared; the end points follow from the order, because
            // AddRectangle closes the loop.
            Assert.Equal(Outline.Select(p => p[0]), segs.Select(s => s.x1));
            Assert.Equal(Outline.Select(p => p[1]), segs.Select(s => s.y1));
        }

        private static void AssertPart(clsBoard board)
        {
            clsComponent part = board.Components.Single();
            Assert.Equal("R0603", part.Name);
            Assert.Equal("RES-10K", part.PartNumber);
            clsInstance r1 = part.Instances.Single();
            Assert.Equal("R1", r1.RefDes);
            // Compared to six decimal places, so converting to and from the file's units may leave
            // rounding below that.
            Assert.Equal(10, r1.Xpos, 6);
            Assert.Equal(20, r1.Ypos, 6);
            Assert.Equal(90, r1.Rotation, 6);
            Assert.False(r1.OnTop);
        }

        private static clsBoard LoadedBoard(clsECADRevisions revs)
        {
            // Each test file holds one board; Single fails when the latest revision's model has no
            // board or more than one.
            Assert.NotNull(revs);
            return revs.latest.objECAD.Boards.Single();
        }

        /// <summary>
        /// Keep-out rectangle from (60, 10) to (90, 30); AssertKeepout checks its corners the way
        /// AssertOutline checks the board.
        /// </summary>
        private static readonly double[][] KeepoutCorners = { new[] { 60.0, 10.0 }, new[] { 90.0, 10.0 }, new[] { 90.0, 30.0 }, new[] { 60.0, 30.0 } };

        private static void AddKeepout(clsBoard board, clsBaseComponent.ComponentType type)
        {
            // The kind decides which of the board's lists the keep-out comes back in (see the
            // table in EachKeepoutKindComesBackInItsOwnList). Every call uses the name KO1 and the
            // same corners.
            clsKeepout keepout = board.AddKeepout(type);
            keepout.Name = "KO1";
            clsExtrusion area = keepout.Shape.AddExtrusion();
            area.zMax = 2;
            AddRectangle(area, KeepoutCorners);
            keepout.AddInstance();
        }

        private static void AssertKeepout(clsKeepout[] keepouts)
        {
            // Single: the given list must hold exactly one keep-out, so a kind read back into
            // another list fails here.
            clsLineSegment[] segs = keepouts.Single().Shape.Extrusions[0].LineSegments;
            Assert.Equal(KeepoutCorners.Select(p => p[0]), segs.Select(s => s.x1));
            Assert.Equal(KeepoutCorners.Select(p => p[1]), segs.Select(s => s.y1));
        }

        /// <summary>A plated hole of 3 mm at (20, 30) and a non-plated hole of 4 mm at (70, 50), each one circle.</summary>
        private static readonly double[][] DrilledHoles = { new[] { 20.0, 30.0, 3.0 }, new[] { 70.0, 50.0, 4.0 } };

        /// <summary>
        /// Index 0 is added as a plated hole and index 1 as a non-plated one, through AddHole(i ==
        /// 0); AssertDrilledHoles relies on that order.
        /// </summary>
        private static void AddDrilledHoles(clsBoard board)
        {
            for (int i = 0; i < DrilledHoles.Length; i++)
            {
                clsHole hole = board.AddHole(i == 0);
                hole.Name = "H" + i;
                clsExtrusion ext = hole.Shape.AddExtrusion();
                ext.ExtrudeType = clsExtrusion.enmExtrudeType.Cut;
                ext.zMax = 1.6;
                // Each hole is one Circle segment of the given diameter whose own x1 and y1 are
                // not set. The position goes on Instances[0], which is used with no AddInstance
                // call, so AddHole must give the hole its instance.
                clsLineSegment circle = ext.AddLineSegment(clsLineSegment.enumsegType.Circle);
                circle.Diameter = DrilledHoles[i][2];
                hole.Instances[0].Xpos = DrilledHoles[i][0];
                hole.Instances[0].Ypos = DrilledHoles[i][1];
            }
        }

        private static void AssertDrilledHoles(clsBoard board)
        {
            // Plated first, then non-plated, matching the order of DrilledHoles.
            clsHole[] holes = { board.PlatedHoles.Single(), board.NonPlatedHoles.Single() };
            for (int i = 0; i < holes.Length; i++)
            {
                clsLineSegment circle = holes[i].Shape.Extrusions[0].LineSegments.Single();
                Assert.Equal(clsLineSegment.enumsegType.Circle, circle.segType);
                Assert.Equal(DrilledHoles[i][2], circle.Diameter, 6);
                // The centre is the instance position plus the circle's x1/y1, so the check passes
                // whether a reader puts the position on the instance or on the circle. For H0,
                // either 20 + 0 or 0 + 20 gives the expected 20.
                Assert.Equal(DrilledHoles[i][0], holes[i].Instances[0].Xpos + circle.x1, 6);
                Assert.Equal(DrilledHoles[i][1], holes[i].Instances[0].Ypos + circle.y1, 6);
            }
        }

        /// <summary>
        /// Writes the standard board, optionally with a via keep-out, as a 2.0 baseline in the test
        /// folder and returns its path; the IDZ test passes a name ending in .idz and expects a zip
        /// archive.
        /// </summary>
        private string Save2x(string name, bool withViaKeepout = false)
        {
            string file = Path.Combine(folder, name);
            clsECADRevisions revs = Board(clsBaseComponent.ComponentType.Area, clsBaseComponent.ComponentType.Part);
            if (withViaKeepout)
                AddKeepout(revs.objECAD.Boards[0], clsBaseComponent.ComponentType.ViaKeepOut);
            EDMDMain idx = EDMDMain.FromUDT("BRD1", revs, -1,
                EDMDBase.UnitsEnum.Metric, EDMDBase.AngularUnitsEnum.Degs, "ECADSYSTEM", Namespaces.EDMDSchemaVersion.v20, ".", false);
            // Save must report success; its first bool is true for every baseline here and false
            // for the change files written in the change tests.
            Assert.True(idx.Save(file, true, false, Namespaces.EDMDSchemaVersion.v20, ".", true));
            return file;
        }

        private static clsECADRevisions Load2x(string file)
        {
            // errors and current start null and are passed by reference through Load and ToUDTAll.
            clsImportError[] errors = null;
            clsECADRevisions current = null;
            EDMDMain loaded = EDMDMain.Load(file, ".", ref errors, null);
            Assert.NotNull(loaded);
            // A file not read as a baseline message fails here, before it is converted into
            // revisions.
            Assert.Equal(EDMDMain.MessageTypes.Baseline, loaded.MessageType);
            return EDMDMain.ToUDTAll(file, ".", ref errors, loaded, false, ref current);
        }

        [Fact]
        public void Baseline2xLoadsBackTheSameBoard()
        {
            // The via keep-out must come back in ViaKeepOuts and not in another keep-out list.
            clsBoard board = LoadedBoard(Load2x(Save2x("BRD1.idx", true)));

            Assert.Equal("BRD1", board.Name);
            AssertOutline(board);
            AssertPart(board);
            AssertKeepout(board.ViaKeepOuts);
        }

        [Fact]
        public void Baseline20OpensBesideACustomizedLayerFileWithTwoCopperLayers()
        {
            // The baseline is written first; the layer file is then written under another name in
            // the same folder beside it.
            string baseline = Save2x("BRD1.idx");
            clsECADRevisions custom = Board(clsBaseComponent.ComponentType.Area, clsBaseComponent.ComponentType.Part);
            // The core is retyped as conductive with height 1.6 and a 0.035 mm conductive layer is
            // added, giving two copper layers.
            custom.objECAD.Layers[0].type = clsLayer.layerType.CONDUCTIVE;
            custom.objECAD.Layers[0].height = 1.6;
            clsLayer top = custom.objECAD.AddLayer();
            top.type = clsLayer.layerType.CONDUCTIVE;
            top.height = 0.035;
            string layers = Path.Combine(folder, "BRD1_layers.idx");
            Assert.True(EDMDMain.FromUDT("BRD1", custom, -1, EDMDBase.UnitsEnum.Metric, EDMDBase.AngularUnitsEnum.Degs, "ECADSYSTEM",
                Namespaces.EDMDSchemaVersion.v20, ".", false).Save(layers, true, false, Namespaces.EDMDSchemaVersion.v20, ".", true));
            // Inserts an IDX_FILE_TYPE user property with the value CUSTOMIZED_LAYER into the
            // header. Replace finds nothing to change if the writer emits no closing
            // foundation:Header tag, and the file then stays a plain board file.
            File.WriteAllText(layers, File.ReadAllText(layers).Replace("</foundation:Header>", "<foundation:UserProperty xsi:type=\"property:EDMDUserSimpleProperty\"><property:Key>"
                + "<foundation:ObjectName>IDX_FILE_TYPE</foundation:ObjectName></property:Key><property:Value>CUSTOMIZED_LAYER</property:Value></foundation:UserProperty></foundation:Header>"));

            // Only the baseline is loaded; the check is that its part still comes back with the
            // customized layer file lying beside it.
            AssertPart(LoadedBoard(Load2x(baseline)));
        }

        [Fact]
        public void Baseline3xDialectsLoadBackTheBoardItsPartAndKeepout()
        {
            clsImportError[] errors = null;
            clsECADRevisions current = null;
            string file3x = Path.Combine(folder, "BRD1_3x.idx");
            // EDMD3X takes the board and parts as Board_Fill and Component, and the trace keep-out
            // must return in TraceKeepOuts.
            clsECADRevisions revs3x = Board(clsBaseComponent.ComponentType.Board_Fill, clsBaseComponent.ComponentType.Component);
            AddKeepout(revs3x.objECAD.Boards[0], clsBaseComponent.ComponentType.TraceKeepOut);
            Assert.True(EDMD3X.EDMDMain.FromUDT("BRD1", revs3x, -1,
                EDMD3X.EDMDBase.UnitsEnum.Metric, EDMD3X.EDMDBase.AngularUnitsEnum.Degs, "ECADSYSTEM", EDMD3X.Namespaces.EDMDSchemaVersion.v30, ".", false)
                .Save(file3x, true, false, EDMD3X.Namespaces.EDMDSchemaVersion.v30, ".", true));
            EDMD3X.EDMDMain loaded3x = EDMD3X.EDMDMain.Load(file3x, ".", ref errors, null);
            clsBoard board3x = LoadedBoard(EDMD3X.EDMDMain.ToUDTAll(file3x, ".", ref errors, loaded3x, false, ref current));
            AssertOutline(board3x);
            AssertPart(board3x);
            AssertKeepout(board3x.TraceKeepOuts);

            // A subfolder of its own, as in RoundTrip3x, so BRD1_3x.idx written above does not lie
            // beside this file. This half adds drilled holes instead of a keep-out.
            string fileNew = Path.Combine(Directory.CreateDirectory(Path.Combine(folder, "newest")).FullName, "BRD1.idx");
            clsECADRevisions revsNew = Board(clsBaseComponent.ComponentType.enBoard, clsBaseComponent.ComponentType.enComponent);
            AddDrilledHoles(revsNew.objECAD.Boards[0]);
            Assert.True(LORRELIO.EDMDMain.FromUDT("BRD1", revsNew, -1,
                LORRELIO.EDMDBase.UnitsEnum.Metric, LORRELIO.EDMDBase.AngularUnitsEnum.Degs, "ECADSYSTEM", LORRELIO.Namespaces.EDMDSchemaVersion.v30, ".", false)
                .Save(fileNew, true, false, LORRELIO.Namespaces.EDMDSchemaVersion.v30, ".", true));
            // Reset so that the first load's errors and revisions do not carry into the second.
            errors = null;
            current = null;
            string lastChange = "";
            LORRELIO.EDMDMain loadedNew = LORRELIO.EDMDMain.Load(fileNew, ".", ref errors, null);
            // The newest dialect's ToUDTAll takes two more arguments: lastChange by reference and
            // a final bool, which is true in every call here.
            clsBoard board = LoadedBoard(LORRELIO.EDMDMain.ToUDTAll(fileNew, ".", ref errors, loadedNew, false, ref current, ref lastChange, true));
            AssertOutline(board);
            // Thickness is checked through zMax alone here, while the 1.2/2.0 and IDF tests check
            // zMax - zMin.
            Assert.Equal(1.6, board.Shape.Extrusions[0].zMax, 6);
            AssertPart(board);
            AssertDrilledHoles(board);
        }

        /// <summary>
        /// Save and load through the 2.0 writer and reader in the shared test folder; callers pass
        /// distinct names (H1, H2, KO2x, I2) so no file overwrites another.
        /// </summary>
        private clsECADRevisions RoundTrip2x(clsECADRevisions revs, string name)
        {
            string file = Path.Combine(folder, name);
            Assert.True(EDMDMain.FromUDT("BRD1", revs, -1, EDMDBase.UnitsEnum.Metric, EDMDBase.AngularUnitsEnum.Degs, "ECADSYSTEM",
                Namespaces.EDMDSchemaVersion.v20, ".", false).Save(file, true, false, Namespaces.EDMDSchemaVersion.v20, ".", true));
            return Load2x(file);
        }

        /// <summary>
        /// The same round trip through EDMD3X, with the file placed in a subfolder named after it,
        /// e.g. 3x-H1.idx/H1.idx.
        /// </summary>
        private clsECADRevisions RoundTrip3x(clsECADRevisions revs, string name)
        {
            clsImportError[] errors = null;
            clsECADRevisions current = null;
            // A folder of its own: the 3.x reader takes every IDX file beside the one it reads as a revision of the board.
            string file = Path.Combine(Directory.CreateDirectory(Path.Combine(folder, "3x-" + name)).FullName, name);
            Assert.True(EDMD3X.EDMDMain.FromUDT("BRD1", revs, -1, EDMD3X.EDMDBase.UnitsEnum.Metric, EDMD3X.EDMDBase.AngularUnitsEnum.Degs, "ECADSYSTEM",
                EDMD3X.Namespaces.EDMDSchemaVersion.v30, ".", false).Save(file, true, false, EDMD3X.Namespaces.EDMDSchemaVersion.v30, ".", true));
            EDMD3X.EDMDMain loaded = EDMD3X.EDMDMain.Load(file, ".", ref errors, null);
            return EDMD3X.EDMDMain.ToUDTAll(file, ".", ref errors, loaded, false, ref current);
        }

        /// <summary>A board loaded back is written and loaded once more, so the holes also pass through the writers as the readers typed them.</summary>
        [Fact]
        public void DrilledHolesComeBackFrom2x()
        {
            clsECADRevisions revs = Board(clsBaseComponent.ComponentType.Area, clsBaseComponent.ComponentType.Part);
            AddDrilledHoles(revs.objECAD.Boards[0]);
            // The second pass below sends the board as the reader returned it through the writer
            // again, under the name H2.idx.
            clsECADRevisions back = RoundTrip2x(revs, "H1.idx");
            AssertDrilledHoles(LoadedBoard(back));
            AssertDrilledHoles(LoadedBoard(RoundTrip2x(back, "H2.idx")));
        }

        [Fact]
        public void DrilledHolesComeBackFrom3x()
        {
            clsECADRevisions revs = Board(clsBaseComponent.ComponentType.Board_Fill, clsBaseComponent.ComponentType.Component);
            AddDrilledHoles(revs.objECAD.Boards[0]);
            // RoundTrip3x puts H1.idx and H2.idx in separate subfolders, so the second load never
            // sees the first file.
            clsECADRevisions back = RoundTrip3x(revs, "H1.idx");
            AssertDrilledHoles(LoadedBoard(back));
            AssertDrilledHoles(LoadedBoard(RoundTrip3x(back, "H2.idx")));
        }

        /// <summary>
        /// Adds one keep-out per kind in the given order and returns the same revisions object, so
        /// the call can sit inside a round trip.
        /// </summary>
        private static clsECADRevisions WithKeepouts(clsECADRevisions revs, clsBaseComponent.ComponentType[] kinds)
        {
            foreach (clsBaseComponent.ComponentType kind in kinds)
                AddKeepout(revs.objECAD.Boards[0], kind);
            return revs;
        }

        /// <summary>
        /// Round trip through LORRELIO: name becomes a subfolder and the file is always BRD1.idx.
        /// The option UseNewIDX3Project, as set at call time, is what the keep-out test toggles to
        /// reach the other writer.
        /// </summary>
        private clsECADRevisions RoundTripNewest(clsECADRevisions revs, string name)
        {
            clsImportError[] errors = null;
            clsECADRevisions current = null;
            string lastChange = "";
            string file = Path.Combine(Directory.CreateDirectory(Path.Combine(folder, name)).FullName, "BRD1.idx");
            Assert.True(LORRELIO.EDMDMain.FromUDT("BRD1", revs, -1, LORRELIO.EDMDBase.UnitsEnum.Metric, LORRELIO.EDMDBase.AngularUnitsEnum.Degs, "ECADSYSTEM",
                LORRELIO.Namespaces.EDMDSchemaVersion.v30, ".", false).Save(file, true, false, LORRELIO.Namespaces.EDMDSchemaVersion.v30, ".", true));
            LORRELIO.EDMDMain loaded = LORRELIO.EDMDMain.Load(file, ".", ref errors, null);
            return LORRELIO.EDMDMain.ToUDTAll(file, ".", ref errors, loaded, false, ref current, ref lastChange, true);
        }

        /// <summary>
        /// One keep-out of each kind a dialect carries comes back in its own list. Not carried: in 2.x silkscreen
        /// keep-outs; in 3.x keep-ins, test point and silkscreen keep-outs; in the newest dialect (both writers)
        /// keep-ins, route and silkscreen keep-outs; in none hole or solder mask keep-outs.
        /// </summary>
        [Fact]
        public void EachKeepoutKindComesBackInItsOwnList()
        {
            // Maps each keep-out kind to the board list it must come back in; a kind missing from
            // this table throws KeyNotFoundException in the loop below.
            var lists = new System.Collections.Generic.Dictionary<clsBaseComponent.ComponentType, Func<clsBoard, clsKeepout[]>>
            {
                { clsBaseComponent.ComponentType.RouteKeepIn, b => b.RouteKeepIns },
                { clsBaseComponent.ComponentType.RouteKeepOut, b => b.RouteKeepOuts },
                { clsBaseComponent.ComponentType.CompKeepIn, b => b.CompKeepIns },
                { clsBaseComponent.ComponentType.CompKeepOut, b => b.CompKeepOuts },
                { clsBaseComponent.ComponentType.ViaKeepOut, b => b.ViaKeepOuts },
                { clsBaseComponent.ComponentType.TraceKeepOut, b => b.TraceKeepOuts },
                { clsBaseComponent.ComponentType.TestPointKeepOut, b => b.TestPKeepOuts },
            };
            // The 2.x list holds all seven kinds in the table; the 3.x and newest lists hold four
            // each.
            clsBaseComponent.ComponentType[] kinds2x = { clsBaseComponent.ComponentType.RouteKeepIn, clsBaseComponent.ComponentType.RouteKeepOut,
                clsBaseComponent.ComponentType.CompKeepIn, clsBaseComponent.ComponentType.CompKeepOut,
                clsBaseComponent.ComponentType.ViaKeepOut, clsBaseComponent.ComponentType.TraceKeepOut, clsBaseComponent.ComponentType.TestPointKeepOut };
            clsBaseComponent.ComponentType[] kinds3x = { clsBaseComponent.ComponentType.RouteKeepOut, clsBaseComponent.ComponentType.CompKeepOut,
                clsBaseComponent.ComponentType.ViaKeepOut, clsBaseComponent.ComponentType.TraceKeepOut };
            clsBaseComponent.ComponentType[] kindsNew = { clsBaseComponent.ComponentType.CompKeepOut, clsBaseComponent.ComponentType.ViaKeepOut,
                clsBaseComponent.ComponentType.TraceKeepOut, clsBaseComponent.ComponentType.TestPointKeepOut };

            clsBoard board2x = LoadedBoard(RoundTrip2x(WithKeepouts(Board(clsBaseComponent.ComponentType.Area, clsBaseComponent.ComponentType.Part), kinds2x), "KO2x.idx"));
            clsBoard board3x = LoadedBoard(RoundTrip3x(WithKeepouts(Board(clsBaseComponent.ComponentType.Board_Fill, clsBaseComponent.ComponentType.Component), kinds3x), "KO3x.idx"));
            clsBoard boardNew = LoadedBoard(RoundTripNewest(WithKeepouts(Board(clsBaseComponent.ComponentType.enBoard, clsBaseComponent.ComponentType.enComponent), kindsNew), "newWriter"));
            // Off for one save only, then back on; if that save throws, the constructor of the
            // next test restores the option.
            cwOPTDEF.clsOptions.Instance.UseNewIDX3Project = false;
            clsBoard boardOld = LoadedBoard(RoundTripNewest(WithKeepouts(Board(clsBaseComponent.ComponentType.enBoard, clsBaseComponent.ComponentType.enComponent), kindsNew), "oldWriter"));
            cwOPTDEF.clsOptions.Instance.UseNewIDX3Project = true;

            foreach (var dialect in new[] { Tuple.Create(board2x, kinds2x), Tuple.Create(board3x, kinds3x), Tuple.Create(boardNew, kindsNew), Tuple.Create(boardOld, kindsNew) })
            {
                foreach (clsBaseComponent.ComponentType kind in dialect.Item2)
                    AssertKeepout(lists[kind](dialect.Item1));
                // The board's total must equal the kinds added (7 for 2.x, 4 for the others), so
                // no keep-out came back twice or in a list outside the table.
                Assert.Equal(dialect.Item2.Length, dialect.Item1.nKeepouts);
            }
        }

        /// <summary>The board with its two holes and three parts in three packages: R1 (from Board), C1 at (50, 40), U1 at (80, 60).</summary>
        private static clsECADRevisions ThreePartBoard(clsBaseComponent.ComponentType boardType, clsBaseComponent.ComponentType partType)
        {
            clsECADRevisions revs = Board(boardType, partType);
            AddDrilledHoles(revs.objECAD.Boards[0]);
            // C1 and U1 each get a package of their own. The chained assignment sets both name and
            // part number, e.g. PKG_C1. Each has a 4 x 2 mm body 1 mm high, and C1 and U1 sit at
            // (50, 40) and (80, 60). Their rotation and side are not set.
            foreach (string refDes in new[] { "C1", "U1" })
            {
                clsComponent part = revs.objECAD.Boards[0].AddComponent();
                part.Name = part.PartNumber = "PKG_" + refDes;
                part.Type = partType;
                part.Height = 1;
                clsExtrusion body = part.Shape.AddExtrusion();
                body.zMax = 1;
                body.ExtrudeType = clsExtrusion.enmExtrudeType.PROFILE;
                AddRectangle(body, new[] { new[] { -2.0, -1.0 }, new[] { 2.0, -1.0 }, new[] { 2.0, 1.0 }, new[] { -2.0, 1.0 } });
                clsInstance inst = part.AddInstance();
                inst.RefDes = refDes;
                inst.Xpos = refDes == "C1" ? 50 : 80;
                inst.Ypos = refDes == "C1" ? 40 : 60;
            }
            return revs;
        }

        /// <summary>As the main window saves 1.2 and 2.0 (one writer, the version told apart) and reads them back.</summary>
        [Fact]
        public void EachPartOfA12Or20FileComesBackOncePlacedOnTheBoardsThickness()
        {
            // Versions 1.2 and 2.0 go through the same EDMD writer and Load2x; the file name takes
            // the enum member's name, e.g. BRDv12.idx.
            foreach (Namespaces.EDMDSchemaVersion version in new[] { Namespaces.EDMDSchemaVersion.v12, Namespaces.EDMDSchemaVersion.v20 })
            {
                string file = Path.Combine(folder, "BRD" + version + ".idx");
                Assert.True(EDMDMain.FromUDT("BRD1", ThreePartBoard(clsBaseComponent.ComponentType.Area, clsBaseComponent.ComponentType.Part), -1,
                    EDMDBase.UnitsEnum.Metric, EDMDBase.AngularUnitsEnum.Degs, "MCADSYSTEM", version, ".", false).Save(file, true, false, version, ".", true));
                clsBoard board = LoadedBoard(Load2x(file));
                // Sorting by X gives R1 (10), C1 (50), U1 (80), so one comparison checks that each
                // part came back once and in its place.
                clsInstance[] placed = board.Components.Select(c => c.Instances.Single()).OrderBy(i => i.Xpos).ToArray();
                Assert.Equal(new[] { "R1", "C1", "U1" }, placed.Select(i => i.RefDes));
                Assert.Equal(new[] { 10.0, 50.0, 80.0 }, placed.Select(i => i.Xpos));
                // Thickness as zMax - zMin, so the check holds wherever the reader puts the
                // board's 1.6 mm along Z.
                Assert.Equal(1.6, board.Shape.Extrusions[0].zMax - board.Shape.Extrusions[0].zMin, 6);
                AssertDrilledHoles(board);
            }
        }

        /// <summary>A 3.0 save goes to the newest dialect's writer by default; the main window opens it after its version check.</summary>
        [Fact]
        public void A30IdzIsReopenedAfterTheVersionCheck()
        {
            string file = Path.Combine(folder, "BRD1.idz");
            Assert.True(LORRELIO.EDMDMain.FromUDT("BRD1", ThreePartBoard(clsBaseComponent.ComponentType.enBoard, clsBaseComponent.ComponentType.enComponent), -1,
                LORRELIO.EDMDBase.UnitsEnum.Metric, LORRELIO.EDMDBase.AngularUnitsEnum.Degs, "MCADSYSTEM", LORRELIO.Namespaces.EDMDSchemaVersion.v30, ".", false, "", false)
                .Save(file, true, false, LORRELIO.Namespaces.EDMDSchemaVersion.v30, ".", true));

            // GetEDMDVersion reports a 3.0 file as EDMD30, not as the v30 value used to save it.
            Assert.Equal(Namespaces.EDMDSchemaVersion.EDMD30, SendInformation.GetEDMDVersion(file));
            clsImportError[] errors = null;
            clsECADRevisions current = null;
            string lastChange = "";
            LORRELIO.EDMDMain loaded = LORRELIO.EDMDMain.Load(file, ".", ref errors, null);
            clsBoard board = LoadedBoard(LORRELIO.EDMDMain.ToUDTAll(file, ".", ref errors, loaded, false, ref current, ref lastChange, true));
            // The reference designators are sorted, so only the set of parts is checked here, not
            // their order or position.
            Assert.Equal(new[] { "C1", "R1", "U1" }, board.Components.Select(c => c.Instances.Single().RefDes).OrderBy(r => r));
        }

        /// <summary>
        /// R1 and R2 of one package share their geometry item, R2 with a part number of its own: each dialect's reader gives
        /// each part number its own component.
        /// </summary>
        [Fact]
        public void AnInstanceWithAPartNumberOfItsOwnGetsItsOwnComponentInEachDialect()
        {
            // Builds the standard board and adds R2 at (30, 20) as a second instance of R0603.
            // Both instances get IDs built on the package name, and R2 has no part number of its
            // own until the XML edits below.
            Func<clsBaseComponent.ComponentType, clsBaseComponent.ComponentType, clsECADRevisions> twoResistors = (boardType, partType) =>
            {
                clsECADRevisions revs = Board(boardType, partType);
                revs.objECAD.Boards[0].Components[0].Instances[0].ID = "R0603::1";
                clsInstance r2 = revs.objECAD.Boards[0].Components[0].AddInstance();
                r2.ID = "R0603::2";
                r2.RefDes = "R2";
                r2.Xpos = 30;
                r2.Ypos = 20;
                return revs;
            };
            // The 2.x writer gives the instances one item and no part number of their own; the others give each instance its own item.
            Func<string, string> in2x = xml => xml.Replace("<foundation:Name>R2</foundation:Name>", "<foundation:UserProperty xsi:type=\"property:EDMDUserSimpleProperty\">"
                + "<property:Key><foundation:SystemScope>ECADSYSTEM</foundation:SystemScope><foundation:ObjectName>PARTNUM</foundation:ObjectName></property:Key>"
                + "<property:Value>RES-22K</property:Value></foundation:UserProperty><foundation:Name>R2</foundation:Name>");
            // For the 3.x files, three text edits in order: find the first pdm:Item after R1's
            // reference value, put it in place of the first pdm:Item after R2's value so that R2
            // shares R1's item, then turn the first RES-10K after R2 into RES-22K. If a marker is
            // missing, IndexOf gives -1 and Substring throws, so a change in the writer's tags
            // breaks the edit itself.
            Func<string, string> in3x = xml =>
            {
                string itemOfR1 = System.Text.RegularExpressions.Regex.Match(xml.Substring(xml.IndexOf("<property:Value>R1<")), "<pdm:Item>[^<]*</pdm:Item>").Value;
                int r2 = xml.IndexOf("<property:Value>R2<");
                string rest = new System.Text.RegularExpressions.Regex("<pdm:Item>[^<]*</pdm:Item>").Replace(xml.Substring(r2), itemOfR1, 1);
                return xml.Substring(0, r2) + new System.Text.RegularExpressions.Regex(">RES-10K<").Replace(rest, ">RES-22K<", 1);
            };
            // One subfolder per dialect, each file named BRD1.idx, so no reader finds another
            // dialect's file beside its own.
            var files = new[] { "2x", "3x", "new" }.Select(d => Path.Combine(Directory.CreateDirectory(Path.Combine(folder, d)).FullName, "BRD1.idx")).ToArray();
            Assert.True(EDMDMain.FromUDT("BRD1", twoResistors(clsBaseComponent.ComponentType.Area, clsBaseComponent.ComponentType.Part), -1, EDMDBase.UnitsEnum.Metric,
                EDMDBase.AngularUnitsEnum.Degs, "ECADSYSTEM", Namespaces.EDMDSchemaVersion.v20, ".", false).Save(files[0], true, false, Namespaces.EDMDSchemaVersion.v20, ".", true));
            Assert.True(EDMD3X.EDMDMain.FromUDT("BRD1", twoResistors(clsBaseComponent.ComponentType.Board_Fill, clsBaseComponent.ComponentType.Component), -1, EDMD3X.EDMDBase.UnitsEnum.Metric,
                EDMD3X.EDMDBase.AngularUnitsEnum.Degs, "ECADSYSTEM", EDMD3X.Namespaces.EDMDSchemaVersion.v30, ".", false).Save(files[1], true, false, EDMD3X.Namespaces.EDMDSchemaVersion.v30, ".", true));
            Assert.True(LORRELIO.EDMDMain.FromUDT("BRD1", twoResistors(clsBaseComponent.ComponentType.enBoard, clsBaseComponent.ComponentType.enComponent), -1, LORRELIO.EDMDBase.UnitsEnum.Metric,
                LORRELIO.EDMDBase.AngularUnitsEnum.Degs, "ECADSYSTEM", LORRELIO.Namespaces.EDMDSchemaVersion.v30, ".", false).Save(files[2], true, false, LORRELIO.Namespaces.EDMDSchemaVersion.v30, ".", true));
            // The 2.x file gets a PARTNUM user property of RES-22K in front of R2's Name element;
            // Replace leaves the text unchanged if the writer spells that element otherwise, and
            // the check below then fails.
            File.WriteAllText(files[0], in2x(File.ReadAllText(files[0])));
            File.WriteAllText(files[1], in3x(File.ReadAllText(files[1])));
            // The same edit serves the output of both 3.x writers.
            File.WriteAllText(files[2], in3x(File.ReadAllText(files[2])));

            clsImportError[] errors = null;
            clsECADRevisions current3x = null, currentNew = null;
            string lastChange = "";
            foreach (clsECADRevisions revs in new[] { Load2x(files[0]),
                EDMD3X.EDMDMain.ToUDTAll(files[1], ".", ref errors, EDMD3X.EDMDMain.Load(files[1], ".", ref errors, null), false, ref current3x),
                LORRELIO.EDMDMain.ToUDTAll(files[2], ".", ref errors, LORRELIO.EDMDMain.Load(files[2], ".", ref errors, null), false, ref currentNew, ref lastChange, true) })
            {
                // Each component reads as its part number plus its reference designators joined by
                // commas, sorted; one component holding "R1,R2" would fail the check.
                Assert.Equal(new[] { "RES-10K R1", "RES-22K R2" }, LoadedBoard(revs).Components
                    .Select(c => c.PartNumber + " " + string.Join(",", c.Instances.Select(i => i.RefDes))).OrderBy(t => t));
            }
        }

        /// <summary>A board change's stack-up is read from its StackupLayer assemblies alone, not from other assemblies beside them.</summary>
        [Fact]
        public void ABoardChangeTakesItsLayersFromTheStackupLayerAssembliesAlone()
        {
            // The assembly helper pairs values with keys by position, values[i] under keys[i].
            // CORE thus gets LowerBound 0, UpperBound 1.6 and LayerType Dielectric, while PCB,
            // given no values, gets no properties.
            string[] keys = { "LowerBound", "UpperBound", "LayerType" };
            Func<string, string, string[], LORRELIO.EDMDItem> assembly = (name, description, values) => new LORRELIO.EDMDItem { Name = name, Description = description,
                ItemType = "assembly", UserProperty = values.Select((v, i) => (LORRELIO.EDMDUserProperty)new LORRELIO.EDMDUserSimpleProperty10(false, false,
                    new LORRELIO.EDMDName("ECADSYSTEM", keys[i]), v)).ToArray() };
            var body = new LORRELIO.EDMDDataSetBody();
            // The top assembly comes first and has no StackupLayer description, so only CORE may
            // become a layer.
            body.Item5 = new[] { assembly("PCB", "Top assembly", new string[0]), assembly("CORE", "StackupLayer", new[] { "0", "1.6", "Dielectric" }) };
            clsUDTDEF ecad = new clsUDTDEF();
            AddRectangle(ecad.AddBoard().Shape.AddExtrusion(), Outline);

            body.ReadStackupLayerInformationFromBoardChange(ref ecad);

            // One layer named CORE with height 1.6, matching its span from 0 to 1.6; PCB read as a
            // layer would add a second entry.
            Assert.Equal(new[] { "CORE 1.6" }, ecad.Layers.Select(l => l.name + " " + l.height));
        }

        /// <summary>A response to a message whose board outline change comes after a part's change answers the outline change.</summary>
        [Fact]
        public void AResponseToABoardOutlineChangeAnswersThatChange()
        {
            // Builds one transaction whose first change carries the id, the changed item's number
            // (also used as its name) and its sequence, plus four user properties marking it a
            // modify change of the given object kind.
            Func<string, string, string, int, LORRELIO.EDMDTransaction> transaction = (id, subType2, number, sequence) =>
            {
                var trans = new LORRELIO.EDMDTransaction(id, "", "", "ECAD", null);
                LORRELIO.EDMDChange change = trans.Change[0];
                change.id = id;
                change.NewItem = new LORRELIO.EDMDIdentifier("ECADSYSTEM", number, 1, 0, sequence) { Name = number };
                change.UserProperty = new[] { new[] { "IDX_TRANSACTION_ID", id }, new[] { "IDX_TRANSACTION_TYPE", "IDX_TRANSACTION_TYPE_CHANGE" },
                    new[] { "IDX_TRANSACTION_SUBTYPE1", "IDX_TRANSACTION_TYPE_MODIFY" }, new[] { "IDX_TRANSACTION_SUBTYPE2", subType2 } }
                    .Select(p => (LORRELIO.EDMDUserProperty)new LORRELIO.EDMDUserSimpleProperty10(false, false, new LORRELIO.EDMDName("ECADSYSTEM", p[0]), p[1])).ToArray();
                return trans;
            };
            clsECADRevisions revs = Board(clsBaseComponent.ComponentType.enBoard, clsBaseComponent.ComponentType.enComponent);
            clsLayer top = revs.objECAD.AddLayer();
            top.type = clsLayer.layerType.CONDUCTIVE;
            top.lowerBound = 1.6;
            top.upperBound = 1.635;
            // Revision 1 moves R1 and is marked as coming from ECAD. It carries two incoming
            // transactions: T1 for a component with sequence 1, then T2 for the board outline with
            // sequence 3.
            MoveR1InNextRevision(revs);
            revs.Revisions[1].Owner = clsRevision.RevisionOwner.ECAD;
            revs.Revisions[1].EDMDChangeObject = new LORRELIO.EDMDChanges { AbstractChanges = new[] {
                transaction("T1", "IDX_OBJECT_COMPONENT", "R1_ITEM", 1), transaction("T2", "IDX_OBJECT_BOARD_OUTLINE", "BRD_ITEM", 3) } };

            // Revision index 1 with the "Response" option: there must be exactly one abstract
            // change, and it must carry T2's id, the number and name BRD_ITEM, and sequence 3.
            LORRELIO.EDMDMain response = LORRELIO.EDMDMain.FromUDT("BRD1", revs, 1, LORRELIO.EDMDBase.UnitsEnum.Metric, LORRELIO.EDMDBase.AngularUnitsEnum.Degs,
                "MCADSYSTEM", LORRELIO.Namespaces.EDMDSchemaVersion.v30, ".", false, "Response");

            LORRELIO.EDMDChange answer = response.changes.AbstractChanges.Single().Change[0];
            Assert.Equal(new object[] { "T2", "BRD_ITEM", "BRD_ITEM", 3 }, new object[] { answer.id, answer.NewItem.Number, answer.NewItem.Name, answer.NewItem.Sequence });
        }

        /// <summary>The next revision moves R1 as the compare marks it; its board id names a later version.</summary>
        private static void MoveR1InNextRevision(clsECADRevisions revs)
        {
            // A copy of the latest revision is added as the next revision, so revs then holds two
            // revisions.
            clsRevision next = revs.latest.CopyOf(true);
            revs.AddExistingRevision(next);
            // The ID is SW::BRD1:: followed by the local time one minute ahead in MM/dd/yy
            // HH:mm:ss; the 3.0 change test expects this exact string back.
            next.objECAD.Boards[0].ID = "SW::BRD1::" + DateTime.Now.AddMinutes(1).ToString("MM/dd/yy HH:mm:ss");
            clsInstance r1 = next.objECAD.Boards[0].Components[0].Instances[0];
            r1.Xpos = 30;
            r1.Ypos = 40;
            r1.Changed = clsInstance.InstanceChanged.MOVED;
        }

        /// <summary>
        /// An IDF 3.0 pair read as the main window reads it (parts typed as the ECAD readers type them, holes placed
        /// by their centre) is saved in each dialect and read back with its parts, its mechanical part J1 (typed so where
        /// the reader tells it) and its drilled holes, the outline and each hole as thick as the board.
        /// </summary>
        [Fact]
        public void BoardReadFromIdfKeepsItsPartsAndHolesInEachDialect()
        {
            // A minimal IDF 3.0 pair. The board file has a 1.6 mm thick 100 x 80 outline, a 3.2 mm
            // plated hole at (5, 5), a 2.5 mm non-plated hole at (95, 75), and four placements
            // given as x, y, offset, angle and side. The library file gives RES a 2 x 1 outline
            // 0.5 high as electrical and CON a 6 x 4 outline 0.5 high as mechanical.
            string emn = Path.Combine(folder, "idf.emn"), emp = Path.Combine(folder, "idf.emp");
            File.WriteAllText(emn, string.Join("\n", ".HEADER", "BOARD_FILE 3.0 \"T\" 2026/12/15.01:00:00 1", "BRD1 MM", ".END_HEADER",
                ".BOARD_OUTLINE ECAD", "1.6", "0 0 0 0", "0 100 0 0", "0 100 80 0", "0 0 80 0", "0 0 0 0", ".END_BOARD_OUTLINE",
                ".DRILLED_HOLES", "3.2 5 5 PTH R1 PIN ECAD", "2.5 95 75 NPTH BOARD MTG MCAD", ".END_DRILLED_HOLES", ".PLACEMENT",
                "RES R-1 R1", "10 20 0 0 TOP PLACED", "RES R-1 C1", "40 25 0 90 TOP PLACED", "RES R-1 U1", "60 50 0 180 BOTTOM PLACED", "CON J-1 J1", "80 20 0 180 BOTTOM PLACED", ".END_PLACEMENT"));
            File.WriteAllText(emp, string.Join("\n", ".HEADER", "LIBRARY_FILE 3.0 \"T\" 2026/12/15.01:00:00 1", ".END_HEADER",
                ".ELECTRICAL", "RES R-1 MM 0.5", "0 -1 -0.5 0", "0 1 -0.5 0", "0 1 0.5 0", "0 -1 0.5 0", "0 -1 -0.5 0", ".END_ELECTRICAL",
                ".MECHANICAL", "CON J-1 MM 0.5", "0 -3 -2 0", "0 3 -2 0", "0 3 2 0", "0 -3 2 0", "0 -3 -2 0", ".END_MECHANICAL"));
            // Each call reads the pair afresh, so each dialect round-trips a model of its own.
            Func<clsECADRevisions> read = () =>
            {
                bool errorsFound = false;
                clsImportError[] errors = null;
                return new cwIDFUDT.clsIDFUDT().IDFFiletoUDT(emn, emp, ref errorsFound, ref errors);
            };
            // The 3.x readers take a part with a reference designator for an electrical one.
            foreach (var dialect in new[] { Tuple.Create(RoundTripNewest(read(), "INew"), clsBaseComponent.ComponentType.Component),
                Tuple.Create(RoundTrip3x(read(), "I3.idx"), clsBaseComponent.ComponentType.Component), Tuple.Create(RoundTrip2x(read(), "I2.idx"), clsBaseComponent.ComponentType.MechanicalComponent) })
            {
                clsBoard board = LoadedBoard(dialect.Item1);
                Assert.Equal(clsBaseComponent.ComponentType.BOARD, board.Type);
                Assert.Equal(1.6, board.Shape.Extrusions[0].zMax - board.Shape.Extrusions[0].zMin, 6);
                Assert.Equal(dialect.Item2, board.Components.Single(c => c.Instances.Any(i => i.RefDes == "J1")).Type);
                // Every instance is written as refdes, x, y, angle, top side and its component's
                // height, rounded to three places and sorted. For example, U1 placed at 60, 50,
                // 180 on BOTTOM must come back as "U1 60 50 180 False 0.5".
                Assert.Equal(new[] { "C1 40 25 90 True", "J1 80 20 180 False", "R1 10 20 0 True", "U1 60 50 180 False" }.Select(t => t + " 0.5"), board.Components
                    .SelectMany(c => c.Instances.Select(i => string.Join(" ", i.RefDes, Math.Round(i.Xpos, 3), Math.Round(i.Ypos, 3), Math.Round(i.Rotation, 3), i.OnTop, Math.Round(c.Height, 3))))
                    .OrderBy(t => t));
                // Each hole's centre (instance position plus circle offset), diameter and depth
                // must match its IDF drilled-hole line, the depth being the board's 1.6.
                foreach (var hole in new[] { Tuple.Create(board.PlatedHoles.Single(), 5.0, 5.0, 3.2), Tuple.Create(board.NonPlatedHoles.Single(), 95.0, 75.0, 2.5) })
                {
                    clsLineSegment circle = hole.Item1.Shape.Extrusions[0].LineSegments.Single();
                    Assert.Equal(new[] { hole.Item2, hole.Item3, hole.Item4, 1.6 }, new[] { hole.Item1.Instances[0].Xpos + circle.x1, hole.Item1.Instances[0].Ypos + circle.y1, circle.Diameter,
                        hole.Item1.Shape.Extrusions[0].zMax - hole.Item1.Shape.Extrusions[0].zMin }.Select(v => Math.Round(v, 3)));
                }
            }
        }

        [Fact]
        public void ChangeFileIsAppliedOnTheBaseline()
        {
            clsECADRevisions revs = Board(clsBaseComponent.ComponentType.Area, clsBaseComponent.ComponentType.Part);
            string baseline = Path.Combine(folder, "BRD1.idx");
            // Revision 0 is written as the baseline; after MoveR1InNextRevision, revision 1 is
            // written as a change file beside it.
            Assert.True(EDMDMain.FromUDT("BRD1", revs, 0, EDMDBase.UnitsEnum.Metric, EDMDBase.AngularUnitsEnum.Degs, "MCADSYSTEM",
                Namespaces.EDMDSchemaVersion.v20, ".", false).Save(baseline, true, false, Namespaces.EDMDSchemaVersion.v20, ".", true));
            MoveR1InNextRevision(revs);
            EDMDMain change = EDMDMain.FromUDT("BRD1", revs, 1, EDMDBase.UnitsEnum.Metric, EDMDBase.AngularUnitsEnum.Degs, "MCADSYSTEM",
                Namespaces.EDMDSchemaVersion.v20, ".", false);
            Assert.NotNull(change.changes);
            // Only the baseline is loaded below, and it must come back with two revisions, so the
            // reader has to take this change file from the same folder.
            Assert.True(change.Save(Path.Combine(folder, "BRD1_change.idx"), false, false, Namespaces.EDMDSchemaVersion.v20, ".", true));

            clsECADRevisions back = Load2x(baseline);

            Assert.Equal(2, back.Revisions.Length);
            clsInstance before = back.Revisions[0].objECAD.Boards[0].Components.Single().Instances.Single();
            clsInstance after = back.Revisions[1].objECAD.Boards[0].Components.Single().Instances.Single();
            // Revision 0 keeps R1 at (10, 20) and revision 1 has it at (30, 40).
            Assert.Equal(new[] { 10.0, 20.0 }, new[] { before.Xpos, before.Ypos });
            Assert.Equal(new[] { 30.0, 40.0 }, new[] { after.Xpos, after.Ypos });
        }

        /// <summary>A data set whose body names no external source takes millimetres as its IDF units in each dialect.</summary>
        [Fact]
        public void ABodyWithoutExternalSourcesHasMillimetreIdfUnits()
        {
            // One empty data set per dialect. GetIDFUnits is called through reflection with
            // NonPublic | Instance, so renaming it or making it public makes GetMethod give null,
            // and the Invoke then throws NullReferenceException.
            foreach (object dataSet in new object[] { new EDMDDataSet { Body = new EDMDDataSetBody() },
                new EDMD3X.EDMDDataSet { Body = new EDMD3X.EDMDDataSetBody() }, new LORRELIO.EDMDDataSet { Body = new LORRELIO.EDMDDataSetBody() } })
            {
                Assert.Equal(clsECADRevisions.IDFUnits.MM, dataSet.GetType().GetMethod("GetIDFUnits",
                    System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(dataSet, null));
            }
        }

        [Fact]
        public void AChangeDatedAfterNoonIsTheLatestInItsHistory()
        {
            // Two history records on the same day, the second after noon; GetLatestHistoryRecord
            // must succeed and pick index 2.
            var change = new EDMDChange();
            change.UserProperty = new EDMDUserProperty[] { new EDMDUserAnyProperty(false, false, new EDMDName("MCADSYSTEM", "IDX_HISTORY"), new EDMDHistory(new[] {
                new EDMDHistoryRecord(1, "jo", "Tue Mar 05 09:10:00 2024", "ECAD", "1", ""), new EDMDHistoryRecord(2, "jo", "Tue Mar 05 14:03:22 2024", "ECAD", "1", "") })) };

            EDMDHistoryRecord latest;
            Assert.True(change.GetLatestHistoryRecord(out latest));
            Assert.Equal(2, latest.index);
        }

        /// <summary>
        /// A basic unit is 1/38100 inch in each dialect, as the PADS reader takes it: 1 inch is 38100 basic units.
        /// </summary>
        [Fact]
        public void BasicUnitsConvertToAndFromTheOtherLengthUnits()
        {
            // One inch is 38100 basic units, so 1 mm = 38100 / 25.4 = 1500 and 10 mil = 0.01 inch
            // = 381. The reverse conversions allow rounding past the ninth decimal.
            Assert.Equal(38100, EDMDBase.ConvertUnits(1, EDMDBase.UnitsEnum.Inches, EDMDBase.UnitsEnum.Basic));
            Assert.Equal(1500, EDMDBase.ConvertUnits(1, EDMDBase.UnitsEnum.Metric, EDMDBase.UnitsEnum.Basic));
            Assert.Equal(381, EDMDBase.ConvertUnits(10, EDMDBase.UnitsEnum.Mils, EDMDBase.UnitsEnum.Basic));
            Assert.Equal(25.4, EDMDBase.ConvertUnits(38100, EDMDBase.UnitsEnum.Basic, EDMDBase.UnitsEnum.Metric), 9);
            Assert.Equal(1000, EDMDBase.ConvertUnits(38100, EDMDBase.UnitsEnum.Basic, EDMDBase.UnitsEnum.Mils), 9);
            Assert.Equal(1, EDMDBase.ConvertUnits(38100, EDMDBase.UnitsEnum.Basic, EDMDBase.UnitsEnum.Inches), 9);
            // EDMD3X and LORRELIO each carry their own ConvertUnits and are checked the same way:
            // 25.4 mm is one inch, or 38100 basic units.
            Assert.Equal(38100, EDMD3X.EDMDBase.ConvertUnits(25.4, EDMD3X.EDMDBase.UnitsEnum.Metric, EDMD3X.EDMDBase.UnitsEnum.Basic));
            Assert.Equal(25.4, EDMD3X.EDMDBase.ConvertUnits(38100, EDMD3X.EDMDBase.UnitsEnum.Basic, EDMD3X.EDMDBase.UnitsEnum.Metric), 9);
            Assert.Equal(38100, LORRELIO.EDMDBase.ConvertUnits(25.4, LORRELIO.EDMDBase.UnitsEnum.Metric, LORRELIO.EDMDBase.UnitsEnum.Basic));
            Assert.Equal(25.4, LORRELIO.EDMDBase.ConvertUnits(38100, LORRELIO.EDMDBase.UnitsEnum.Basic, LORRELIO.EDMDBase.UnitsEnum.Metric), 9);
        }

        [Fact]
        public void AnAcceptedOrRejectedPartIsWrittenAndReadBackWithThatAnswer()
        {
            var item = new EDMDItem();
            // The instance status and a revision status are given together; Accepted is written
            // into Accept.Value as "True", and GetInstanceStatus(null) reads the instance status
            // back.
            item.SetAccept(clsInstance.RevisionStatus.Accepted, clsRevision.RevisionStatus.Accepted);
            Assert.Equal("True", item.Accept.Value);
            Assert.Equal(clsInstance.RevisionStatus.Accepted, item.GetInstanceStatus(null));
            item.SetAccept(clsInstance.RevisionStatus.Rejected, clsRevision.RevisionStatus.Rejected);
            Assert.Equal(clsInstance.RevisionStatus.Rejected, item.GetInstanceStatus(null));
        }

        [Fact]
        public void A3xChangeFileCarriesAMovedPart()
        {
            // The 3.x change test: a baseline saved with "New" and revision 1 saved with "Change",
            // both in the test folder. Loading the baseline alone must give both revisions, with
            // R1 at (30, 40).
            clsECADRevisions revs = Board(clsBaseComponent.ComponentType.Board_Fill, clsBaseComponent.ComponentType.Component);
            string baseline = Path.Combine(folder, "BRD1.idx");
            Assert.True(EDMD3X.EDMDMain.FromUDT("BRD1", revs, 0, EDMD3X.EDMDBase.UnitsEnum.Metric, EDMD3X.EDMDBase.AngularUnitsEnum.Degs, "MCADSYSTEM",
                EDMD3X.Namespaces.EDMDSchemaVersion.v30, ".", false, "New").Save(baseline, true, false, EDMD3X.Namespaces.EDMDSchemaVersion.v30, ".", true));
            MoveR1InNextRevision(revs);
            Assert.True(EDMD3X.EDMDMain.FromUDT("BRD1", revs, 1, EDMD3X.EDMDBase.UnitsEnum.Metric, EDMD3X.EDMDBase.AngularUnitsEnum.Degs, "MCADSYSTEM",
                EDMD3X.Namespaces.EDMDSchemaVersion.v30, ".", false, "Change").Save(Path.Combine(folder, "BRD1_change.idx"), false, false, EDMD3X.Namespaces.EDMDSchemaVersion.v30, ".", true));

            clsImportError[] errors = null;
            clsECADRevisions current = null;
            clsECADRevisions back = EDMD3X.EDMDMain.ToUDTAll(baseline, ".", ref errors, EDMD3X.EDMDMain.Load(baseline, ".", ref errors, null), false, ref current);
            Assert.Equal(2, back.Revisions.Length);
            clsInstance after = back.Revisions[1].objECAD.Boards[0].Components.Single().Instances.Single();
            Assert.Equal(new[] { 30.0, 40.0 }, new[] { after.Xpos, after.Ypos });
        }

        [Fact]
        public void A30ChangeFileKeepsTheBoardIdBeforeItsNewTimeStamp()
        {
            clsECADRevisions revs = Board(clsBaseComponent.ComponentType.enBoard, clsBaseComponent.ComponentType.enComponent);
            string baseline = Path.Combine(folder, "BRD1.idx");
            Assert.True(LORRELIO.EDMDMain.FromUDT("BRD1", revs, 0, LORRELIO.EDMDBase.UnitsEnum.Metric, LORRELIO.EDMDBase.AngularUnitsEnum.Degs, "MCADSYSTEM",
                LORRELIO.Namespaces.EDMDSchemaVersion.v30, ".", false, "New").Save(baseline, true, false, LORRELIO.Namespaces.EDMDSchemaVersion.v30, ".", true));
            MoveR1InNextRevision(revs);
            Assert.True(LORRELIO.EDMDMain.FromUDT("BRD1", revs, 1, LORRELIO.EDMDBase.UnitsEnum.Metric, LORRELIO.EDMDBase.AngularUnitsEnum.Degs, "MCADSYSTEM",
                LORRELIO.Namespaces.EDMDSchemaVersion.v30, ".", false, "Change").Save(Path.Combine(folder, "BRD1_change.idx"), false, false, LORRELIO.Namespaces.EDMDSchemaVersion.v30, ".", true));

            clsImportError[] errors = null;
            clsECADRevisions current = null;
            string lastChange = "";
            clsECADRevisions back = LORRELIO.EDMDMain.ToUDTAll(baseline, ".", ref errors, LORRELIO.EDMDMain.Load(baseline, ".", ref errors, null), false, ref current, ref lastChange, true);
            // Loading the newest dialect's baseline picks up the change file beside it, and
            // revision 1's board ID must equal the one MoveR1InNextRevision set, time stamp
            // included.
            Assert.Equal(2, back.Revisions.Length);
            string id = back.Revisions[1].objECAD.Boards[0].ID;
            Assert.StartsWith("SW::BRD1::", id);
            Assert.Equal(revs.Revisions[1].objECAD.Boards[0].ID, id);
        }

        [Fact]
        public void IdzBaselineIsOneZippedIdxAndLoadsBack()
        {
            // The .idz name makes the save a zip archive, which IsIDZFile must recognise and which
            // must hold exactly one entry, BRD1.idx.
            string file = Save2x("BRD1.idz");

            Assert.True(EDMDMain.IsIDZFile(file));
            using (ZipArchive zip = ZipFile.OpenRead(file))
            {
                Assert.Equal("BRD1.idx", zip.Entries.Single().FullName);
            }
            clsBoard board = LoadedBoard(Load2x(file));
            AssertOutline(board);
            Assert.Equal("R1", board.Components.Single().Instances.Single().RefDes);
            // Saving the assembly built from it under a new name rewrites the archive's idx (its external location) in place.
            EDMD3X.EDMDMain.SetExternalLocation2(file, Path.Combine(folder, "BRD1.SLDASM"), true, ".");
            using (ZipArchive zip = ZipFile.OpenRead(file))
            {
                Assert.Equal("BRD1.idx", zip.Entries.Single().FullName);
            }
            AssertOutline(LoadedBoard(Load2x(file)));
        }

        [Fact]
        public void VersionAndCreatorAreReadFromTheFile()
        {
            // A 2.0 .idx and a 3.0 file with an .xml extension; other.idx below is a copy of the
            // 2.0 file with another creator system.
            string file2x = Save2x("BRD1.idx");
            string file3x = Path.Combine(folder, "BRD1.xml");
            LORRELIO.EDMDMain.FromUDT("BRD1", Board(clsBaseComponent.ComponentType.enBoard, clsBaseComponent.ComponentType.enComponent), -1,
                LORRELIO.EDMDBase.UnitsEnum.Metric, LORRELIO.EDMDBase.AngularUnitsEnum.Degs, "ECADSYSTEM", LORRELIO.Namespaces.EDMDSchemaVersion.v30, ".", false)
                .Save(file3x, true, false, LORRELIO.Namespaces.EDMDSchemaVersion.v30, ".", true);
            string other = Path.Combine(folder, "other.idx");
            // Replace relies on the creator system text the 2.0 writer emits; if it differs,
            // other.idx equals the 2.0 file and the last check fails.
            File.WriteAllText(other, File.ReadAllText(file2x).Replace("<foundation:CreatorSystem>SOLIDWORKS<", "<foundation:CreatorSystem>ALLEGRO<"));

            Assert.True(EDMDMain.IsEDMDFile(file2x));
            Assert.True(EDMDMain.IsEDMDFile(file3x));
            // BRD1.txt is never written, so IsEDMDFile must give false for a missing file rather
            // than throw.
            Assert.False(EDMDMain.IsEDMDFile(Path.Combine(folder, "BRD1.txt")));
            Assert.Equal(Namespaces.EDMDSchemaVersion.v20, SendInformation.GetEDMDVersion(file2x));
            Assert.Equal(Namespaces.EDMDSchemaVersion.EDMD30, SendInformation.GetEDMDVersion(file3x));
            // The expected creators are looked up from language entries 630 and 1030, not written
            // as fixed text.
            Assert.Equal(cwLanguage.clsLanguage.langStr(630), LORRELIO.EDMDMain.DetermineCreatorFromIDXFile(file2x));
            Assert.Equal(cwLanguage.clsLanguage.langStr(1030), LORRELIO.EDMDMain.DetermineCreatorFromIDXFile(other));
        }
    }
}
