/*
 * Checks the property panels that show one element of a board revision (a component, hole,
 * outline, pad, instance or group) and write edits back into it. Each test builds a new revision
 * with one board and adds the elements it needs. It then loads a panel by element index, changes a
 * text box and saves, and reads the element, the panel's events and its dirty flag. Helper methods
 * make the revision, add a hole with a ring outline of a given diameter, and find the list on a
 * named tab of a group panel.
 */
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using cwPropertiesCtl;
using cwUDTDEF;
using Xunit;

public class PropertiesCtlTests
{
    /// <summary>
    /// Returns the revision and, through the out parameter, the one board added to its ECAD data,
    /// so tests add elements to the board the panels read.
    /// </summary>
    private static clsRevision NewRevision(out clsBoard Board)
    {
        clsRevision revision = new clsRevision();
        Board = revision.objECAD.AddBoard();
        return revision;
    }

    /// <summary>
    /// A hole's size is the diameter of a single ring segment on the first extrusion of its shape;
    /// the hole panel reads and writes that segment.
    /// </summary>
    private static clsHole AddHole(clsBoard Board, bool Plated, double Diameter, clsHole.enmHoleType Type)
    {
        clsHole hole = Board.AddHole(Plated);
        clsLineSegment circle = hole.Shape.AddExtrusion().AddLineSegment(clsLineSegment.enumsegType.cwCurveRing);
        circle.Diameter = Diameter;
        hole.HoleType = Type;
        return hole;
    }

    /// <summary>
    /// Single throws unless the group has exactly one tab control and exactly one tab with this
    /// text, so a duplicate fails the test.
    /// </summary>
    private static ListView List(ctlGroup Group, string TabText)
    {
        TabControl tabs = Group.Controls.OfType<TabControl>().Single();
        return tabs.TabPages.Cast<TabPage>().Single(p => p.Text == TabText).Controls.OfType<ListView>().Single();
    }

    [Fact]
    public void ComponentPanelShowsAComponentAndWritesAnEditBack()
    {
        clsBoard board;
        clsRevision revision = NewRevision(out board);
        clsComponent component = board.AddComponent();
        component.Name = "R0402";
        component.PartNumber = "RES-10K";

        using (ctlComponent panel = new ctlComponent())
        {
            int changes = 0, recalculated = 0;
            panel.FieldChanged += () => changes++;
            panel.Recalculated += () => recalculated++;

            // Index 0 is the only component; the last argument false loads it as editable.
            Assert.True(panel.LoadUDT(revision, 0, false));
            Assert.Equal("R0402", panel.txtName.Text);
            Assert.Equal("RES-10K", panel.txtPartNumber.Text);
            // Filling the boxes on load raises no FieldChanged.
            Assert.Equal(0, changes);

            panel.txtName.Text = "R0603";
            Assert.True(panel.IsDirty);
            Assert.Equal(1, changes);
            // Typing marks the panel dirty and raises FieldChanged once, but the component keeps
            // its old name until UpdateObjECAD.
            Assert.Equal("R0402", component.Name);

            panel.UpdateObjECAD();
            Assert.Equal("R0603", component.Name);
            // Writing back raises Recalculated once and clears the dirty flag.
            Assert.Equal(1, recalculated);
            Assert.False(panel.IsDirty);

            // Shown locked, a change is not the user's and marks nothing.
            Assert.True(panel.LoadUDT(revision, 0, true));
            panel.txtName.Text = "C0805";
            Assert.False(panel.IsDirty);
            // There is no second component, so loading index 1 returns false.
            Assert.False(panel.LoadUDT(revision, 1, false));
        }
    }

    [Fact]
    public void HolePanelShowsSizeAndTypeAndReportsARename()
    {
        clsBoard board;
        clsRevision revision = NewRevision(out board);
        AddHole(board, false, 3.2, clsHole.enmHoleType.Mounting);
        clsHole hole = AddHole(board, true, 1.25, clsHole.enmHoleType.Tooling);

        using (ctlHole panel = new ctlHole())
        {
            int renamed = 0;
            panel.UpdateHoleName += () => renamed++;

            // Index 0 loads the plated tooling hole, not the non-plated hole added first, as the
            // diameter and type checks show.
            Assert.True(panel.LoadUDT(revision, 0, true));
            // Numbers are compared in the current culture's format, so the check holds where the
            // decimal mark is a comma.
            Assert.Equal(1.25.ToString(CultureInfo.CurrentCulture), panel.txtDiameter.Text);
            Assert.Equal("Tooling", panel.cboType.Text);

            panel.txtDiameter.Text = 1.5.ToString(CultureInfo.CurrentCulture);
            panel.SaveUDT();
            Assert.Equal(1.5, hole.Shape.Extrusions[0].LineSegments[0].Diameter);
            // Saving a new diameter without a name change raises no rename event.
            Assert.Equal(0, renamed);

            panel.txtName.Text = "Fixing";
            panel.SaveUDT();
            Assert.Equal("Fixing", hole.customName);
            // A changed name goes into customName and raises UpdateHoleName exactly once.
            Assert.Equal(1, renamed);
        }
    }

    [Fact]
    public void OutlinePanelSavesOnlyIntoTheOutlineItShows()
    {
        clsBoard board;
        clsRevision revision = NewRevision(out board);
        clsKeepout first = board.AddKeepout(clsBaseComponent.ComponentType.CompKeepOut);
        clsKeepout second = board.AddKeepout(clsBaseComponent.ComponentType.CompKeepOut);

        using (ctlOutline panel = new ctlOutline())
        {
            // Loads the second keep-out, index 1, under the keep-out type.
            Assert.True(panel.LoadUDT(revision, clsBaseComponent.ComponentType.tdtKeepOut, 1));
            panel.txtName.Text = "Connector area";

            panel.SaveUDT(revision, clsPropertiesCB.eCADCompType.CK, 0);
            // Saving with index 0 leaves the first keep-out's name empty; only the outline at the
            // loaded index receives the edit.
            Assert.Equal("", first.Name);
            panel.SaveUDT(revision, clsPropertiesCB.eCADCompType.CK, 1);
            Assert.Equal("Connector area", second.Name);
        }
    }

    [Fact]
    public void PadPanelRedrawsOnlyAfterASaveIntoTheLatestRevision()
    {
        clsBoard board;
        clsRevision revision = NewRevision(out board);
        board.AddPad();
        clsPad pad = board.AddPad();

        using (ctlPad panel = new ctlPad())
        {
            int recalculated = 0;
            panel.Recalculated += () => recalculated++;
            // The second pad, index 1, is the one shown.
            Assert.True(panel.LoadUDT(revision, 1));

            panel.txtName.Text = "P1";
            panel.SaveUDT(revision, 0);
            // Saving to index 0 does not write the shown pad, and the panel stays dirty.
            Assert.NotEqual("P1", pad.Name);
            Assert.True(panel.IsDirty);

            // With the extra argument 1, the save writes the name and clears the dirty flag but
            // raises no Recalculated.
            panel.SaveUDT(revision, 1, 1);
            Assert.Equal("P1", pad.Name);
            Assert.False(panel.IsDirty);
            Assert.Equal(0, recalculated);

            panel.txtName.Text = "P2";
            // Without the extra argument, a save after a real change raises Recalculated once.
            panel.SaveUDT(revision, 1);
            Assert.Equal("P2", pad.Name);
            Assert.Equal(1, recalculated);
            // Saving again with nothing changed raises no further Recalculated.
            panel.SaveUDT(revision, 1);
            Assert.Equal(1, recalculated);
        }
    }

    [Fact]
    public void InstancePanelTellsWhetherTheReferenceDesignatorChanged()
    {
        clsBoard board;
        clsRevision revision = NewRevision(out board);
        clsInstance instance = board.AddComponent().AddInstance();
        instance.RefDes = "R1";

        using (ctlInstance panel = new ctlInstance())
        {
            bool? refDesChanged = null;
            // The event carries a bool; it is kept in a nullable so null can show that the event
            // never fired.
            panel.Recalculated += changed => refDesChanged = changed;
            Assert.True(panel.LoadObjECAD(revision, 0, 0, false, false));

            panel.txtRefDes.Text = "R2";
            panel.SaveObjECAD();
            Assert.Equal("R2", instance.RefDes);
            // True because the reference designator changed from R1 to R2.
            Assert.True(refDesChanged);
        }
    }

    [Fact]
    public void GroupPanelListsAGroupAndRaisesSelectComponent()
    {
        clsBoard board;
        clsRevision revision = NewRevision(out board);
        AddHole(board, false, 3.2, clsHole.enmHoleType.Mounting);
        AddHole(board, false, 2.5, clsHole.enmHoleType.Mounting).ID = "NPTH_2";
        AddHole(board, false, 2.5, clsHole.enmHoleType.Mounting);
        AddHole(board, true, 1.0, clsHole.enmHoleType.Via);
        // Filters one non-plated hole out, so the list below shows two of the three until the
        // reload with true.
        board.FilterHole(false, 2, true);

        using (ctlGroup group = new ctlGroup())
        {
            clsSelectedItem selected = null;
            // The event passes the item by ref, so the lambda declares a ref parameter.
            group.SelectComponent += (ref clsSelectedItem item) => selected = item;

            Assert.True(group.LoadObjECAD(revision, clsECADRevisions.strNONPLATEDHOLES, false));
            TabControl tabs = group.Controls.OfType<TabControl>().Single();
            Assert.Equal(new[] { "Non-Plated Holes" }, tabs.TabPages.Cast<TabPage>().Select(p => p.Text));
            ListView list = List(group, "Non-Plated Holes");
            Assert.Equal(2, list.Items.Count);

            // Selecting the second row raises SelectComponent with the group's node type and
            // component id 2; the row's second column holds the hole's ID.
            group.OnItemSelected(list.Items[1]);
            Assert.Equal(clsECADRevisions.strNONPLATEDHOLES, selected.nodeType);
            Assert.Equal(2, selected.cptID);
            Assert.Equal("NPTH_2", list.Items[1].SubItems[1].Text);

            // The filtered-out hole is listed when asked for.
            group.LoadObjECAD(revision, clsECADRevisions.strNONPLATEDHOLES, true);
            // The count of three also shows that the plated hole stays out of this group.
            Assert.Equal(3, List(group, "Non-Plated Holes").Items.Count);
        }
    }
}
