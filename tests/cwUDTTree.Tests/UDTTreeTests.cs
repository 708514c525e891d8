/*
 * Builds a small design, one board with three components of one instance each, shows it in the
 * design tree control, and checks what the tree and its find dialog do. Tests read nodes through
 * the tree view the control returns, which is a separate filtered view while search text is set.
 * Nodes are found by the comma-separated keys in their Tag. Other tests cover change images for a
 * later revision, a context menu command, sorting, find over a list or the tree, and removal of
 * static event handlers on dispose.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using cwLanguage;
using cwUDTDEF;
using cwUDTTree;
using Xunit;

public class UDTTreeTests
{
    public UDTTreeTests()
    {
        // Set before each test so node texts such as the group names come out in English.
        clsLanguage.CurrentLanguage = "english";
    }

    /// <summary>One board with three components (SOIC8 U2, RES_0603 R1, RES_0603 R7), one placement each.</summary>
    static clsECADRevisions MakeDesign()
    {
        var revisions = new clsECADRevisions();
        revisions.BoardName = "Main board";
        // The board name is set on the collection and shows as the root node's text; the board
        // itself goes into the ECAD data of a new revision.
        clsBoard board = revisions.AddRevision().objECAD.AddBoard();
        foreach (var refDes in new[] { "U2", "R1", "R7" })
        {
            clsComponent cpt = board.AddComponent();
            // Two components share the name RES_0603, which gives sorting and find a duplicate to
            // handle.
            cpt.Name = refDes == "U2" ? "SOIC8" : "RES_0603";
            cpt.PartNumber = cpt.Name;
            cpt.Height = 1;
            cpt.AddInstance().RefDes = refDes;
        }
        return revisions;
    }

    static ctlUDTTree ShowDesign(clsECADRevisions design)
    {
        var tree = new ctlUDTTree();
        // ShowData takes the design by ref and must report success; false here, unlike true in the
        // revision test, leaves revisions unshown.
        Assert.True(tree.ShowData(ref design, 1, false));
        return tree;
    }

    static TreeNode ComponentGroup(ctlUDTTree tree)
    {
        // Finds the components group by its exact Tag key; First throws if no node carries that
        // key.
        return Flatten(tree.GetECADTreeView().Nodes).First(n => (string)n.Tag == "1,CO,0,0");
    }

    /// <summary>
    /// Depth first, each parent before its children, over every node at every level.
    /// </summary>
    static IEnumerable<TreeNode> Flatten(TreeNodeCollection nodes)
    {
        foreach (TreeNode n in nodes)
        {
            yield return n;
            foreach (TreeNode c in Flatten(n.Nodes)) yield return c;
        }
    }

    [Fact]
    public void ShowsTheBoardItsComponentsAndTheirInstances()
    {
        using (var tree = ShowDesign(MakeDesign()))
        {
            TreeNode root = tree.GetECADTreeView().Nodes[0];
            Assert.Equal("Main board", root.Text);
            TreeNode group = ComponentGroup(tree);
            Assert.Equal(new[] { "SOIC8", "RES_0603", "RES_0603" }, group.Nodes.Cast<TreeNode>().Select(n => n.Text));
            Assert.Equal(new[] { "U2", "R1", "R7" }, group.Nodes.Cast<TreeNode>().Select(n => n.Nodes[0].Text));
            // The instance under the second component carries the Instance image.
            Assert.Equal((int)ctlUDTTree.enmImages.Instance, group.Nodes[1].Nodes[0].ImageIndex);
        }
    }

    [Fact]
    public void BoardExtrusionsOfALaterRevisionShowWhetherTheyWereAddedOrDeleted()
    {
        clsECADRevisions design = MakeDesign();
        clsBoard board = design.objECAD.Boards[0];
        foreach (var changed in new[] { clsInstance.InstanceChanged.ADDED, clsInstance.InstanceChanged.Deleted })
        {
            clsExtrusion ext = board.Shape.AddExtrusion();
            ext.AddLineSegment();
            // Each extrusion gets its own instance marking it added or deleted, so the tree can
            // pick an image for each.
            ext.SingleInstance = new clsInstance { Changed = changed };
        }
        // With revisions shown, the board's revision (the second) is keyed 3.
        using (var tree = new ctlUDTTree())
        {
            Assert.True(tree.ShowData(ref design, 1, true));
            // Tags are read as strings, and a node without a Tag counts as empty so StartsWith
            // cannot throw.
            var images = Flatten(tree.GetECADTreeView().Nodes).Where(n => ((string)n.Tag ?? "").StartsWith("3,BO,1,1,")).Select(n => n.ImageIndex);
            // The added extrusion shows the new-extrusion image and the deleted one the
            // board-delete-child image, in the order they were added.
            Assert.Equal(new[] { (int)ctlUDTTree.enmImages.ExtrusionNew, (int)ctlUDTTree.enmImages.BoardDeleteChild }, images);
        }
    }

    [Fact]
    public void SearchTextNarrowsTheTreeToMatchingBranches()
    {
        using (var tree = ShowDesign(MakeDesign()))
        {
            // Setting the search box text switches the control to its filtered view.
            tree.Controls.Find("tvTextSearch", true)[0].Text = "r7";
            TreeView shown = tree.GetECADTreeView();
            Assert.Equal("tvECADFiltered", shown.Name);
            List<string> texts = Flatten(shown.Nodes).Select(n => n.Text).ToList();
            // Lower-case r7 still matches R7, so matching ignores case; branches that do not match
            // are dropped.
            Assert.Contains("R7", texts);
            Assert.DoesNotContain("R1", texts);
            Assert.DoesNotContain("U2", texts);

            tree.Controls.Find("tvTextSearch", true)[0].Text = "";
            // Clearing the text brings back the full tree view.
            Assert.Equal("tvECAD", tree.GetECADTreeView().Name);
        }
    }

    [Fact]
    public void ContextCommandRaisesItsEventWithTheSelectedComponent()
    {
        using (var tree = ShowDesign(MakeDesign()))
        {
            var associated = new List<int>();
            tree.NodeSelected += (sender, updatePreview) => { };
            tree.Associate += cpt => associated.Add(cpt);
            TreeView view = tree.GetECADTreeView();
            // Selects the instance node of the second component.
            view.SelectedNode = ComponentGroup(tree).Nodes[1].Nodes[0];

            view.ContextMenuStrip.Items["mnuAssociate"].PerformClick();

            // One click raises Associate once with 2 for the second component.
            Assert.Equal(new[] { 2 }, associated);
        }
    }

    [Fact]
    public void ADisposedTreeNoLongerHandlesTheSelectionManagersEvents()
    {
        var tree = ShowDesign(MakeDesign());
        tree.Dispose();
        foreach (var name in new[] { "InstanceSelectedEvent", "SelectionContextClickedEvent" })
        {
            // Reads the selection manager's private static event fields by reflection; a null
            // field means there are no handlers at all.
            var handlers = (System.Delegate)typeof(clsSelectionManager).GetField(name, System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.NonPublic).GetValue(null);
            // No remaining handler may target the disposed tree.
            Assert.DoesNotContain(tree, (handlers?.GetInvocationList() ?? new System.Delegate[0]).Select(h => h.Target));
        }
    }

    [Fact]
    public void SortOrdersTheNodesBelowTheFirstLevel()
    {
        using (var tree = ShowDesign(MakeDesign()))
        {
            // Ascending order puts the two RES_0603 components before SOIC8.
            tree.SortAscending();
            Assert.Equal(new[] { "RES_0603", "RES_0603", "SOIC8" }, ComponentGroup(tree).Nodes.Cast<TreeNode>().Select(n => n.Text));
            tree.SortDescending();
            Assert.Equal(new[] { "SOIC8", "RES_0603", "RES_0603" }, ComponentGroup(tree).Nodes.Cast<TreeNode>().Select(n => n.Text));
            // Each component node moves together with its instance, so U2 still sits under SOIC8
            // after sorting.
            Assert.Equal("U2", ComponentGroup(tree).Nodes[0].Nodes[0].Text);
        }
    }

    [Fact]
    public void FindInTheComponentListStepsThroughTheMatchesAndWraps()
    {
        using (var list = new ListView())
        using (var find = new frmFind())
        {
            // Of the four items, only R1 at index 1 and R7 at index 3 contain r.
            foreach (var refDes in new[] { "U2", "R1", "C3", "R7" }) list.Items.Add(refDes);
            var found = new List<int>();
            // Records each match index and selects only that item, so the list's selection follows
            // the last match.
            find.MatchFound += index => { found.Add(index); foreach (ListViewItem item in list.Items) item.Selected = item.Index == index; };
            find.SetComponentList(list);
            find.Show();

            var what = (ComboBox)find.Controls.Find("cbFindWhat", true)[0];
            what.Text = "r";
            // OnTextUpdate is protected and is not raised by setting Text in code, so it is
            // invoked by reflection to run the dialog's text-update handling.
            typeof(ComboBox).GetMethod("OnTextUpdate", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                .Invoke(what, new object[] { System.EventArgs.Empty });
            var findNext = (Button)find.Controls.Find("btnFind", true)[0];
            findNext.PerformClick();
            findNext.PerformClick();
            findNext.PerformClick();

            // Three clicks give 1, 3 and then 1 again: after the last match the search wraps back
            // to the first.
            Assert.Equal(new[] { 1, 3, 1 }, found);
        }
    }

    [Fact]
    public void FindInTheTreeSelectsTheFirstMatchFirst()
    {
        // This constructor searches the given tree view instead of a list.
        using (var tree = ShowDesign(MakeDesign()))
        using (var find = new frmFind("CircuitWorks", tree.GetECADTreeView()))
        {
            find.Show();
            var what = (ComboBox)find.Controls.Find("cbFindWhat", true)[0];
            what.Text = "RES_0603";
            typeof(ComboBox).GetMethod("OnTextUpdate", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                .Invoke(what, new object[] { System.EventArgs.Empty });
            ((Button)find.Controls.Find("btnFind", true)[0]).PerformClick();

            // The first RES_0603 node is selected, the one whose instance is R1 rather than R7.
            Assert.Equal("R1", tree.GetECADTreeView().SelectedNode.Nodes[0].Text);
        }
    }
}
