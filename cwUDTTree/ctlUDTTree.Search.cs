/*
 * Handles selection and text search for the control's two tree views: tvECAD, and tvECADFiltered,
 * which takes its place on screen while the search box holds text. Both AfterSelect handlers turn
 * a click into a multi-selection in m_coll: a plain click replaces it, Ctrl toggles one node, and
 * Shift adds a range from the anchor m_firstNode. paintSelectedNodes then highlights those nodes,
 * rebuilds objRevisions' selected items from each node's comma-separated Tag and raises the
 * selection events. tvECADFiltered_BeforeSelect clears doubleSelect, and each AfterSelect handler
 * acts only while it is clear, so one selection is handled once. Typing builds the filtered tree
 * from clones of matching nodes and their ancestors; clearing the text maps the filtered selection
 * back to tvECAD by Tag.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;
using cwUDTDEF;
using cwOPTDEF;
using System.Collections;

namespace cwUDTTree
{
    public partial class ctlUDTTree : UserControl
    {
        /// <summary>
        /// Turns a selection in tvECAD into a change of m_coll, then repaints through
        /// paintSelectedNodes. With Ctrl the clicked node is toggled, with Shift a range from
        /// m_firstNode to the clicked node is added, and otherwise the clicked node becomes the
        /// only selected node.
        /// </summary>
        private void tvECAD_AfterSelect(object sender, TreeViewEventArgs e)
        {
            // doubleSelect is cleared in tvECADFiltered_BeforeSelect and set again at the end of
            // this handler, so an AfterSelect that follows no new BeforeSelect changes nothing.
            if (!doubleSelect)
            {
                bool ctrldown;
                bool shiftdown;
                // ModifierKeys is compared with equality, so Ctrl or Shift counts only when
                // pressed alone; Ctrl+Shift leaves both false and the click acts as a plain single
                // selection. Outside lShowninCW, modifiers are ignored altogether.
                if (lShowninCW)
                {
                    ctrldown = (Control.ModifierKeys == Keys.Control);
                    shiftdown = (Control.ModifierKeys == Keys.Shift);
                }
                else
                {
                    ctrldown = false;
                    shiftdown = false;
                }

                // A selection from the preview while events are queued always adds to or toggles
                // the current set, so it never clears nodes chosen by other means.
                if (clsSelectionManager.QueueEvents)
                {
                    if (SelectedFromPreview)
                    {
                        shiftdown = false; //force ctrl selection only...
                        ctrldown = true;
                    }
                }
                               
                // Without a visible control or a subscriber to NodeSelected, m_coll is left as it
                // is, but doubleSelect is still set below.
                if (this.Visible & NodeSelected != null)
                {
                    // The clicked node is added if absent and removed if present, so a second
                    // Ctrl-click on the same node deselects it.
                    if (ctrldown)
                    {
                        if (!m_coll.Contains(e.Node))
                        {
                            m_coll.Add(e.Node);
                        }
                        else
                        {
                            // Unpainting must come before the removal, because
                            // removePaintFromNodes only resets the nodes still held in m_coll; the
                            // removed node would otherwise keep its highlight.
                            removePaintFromNodes();
                            m_coll.Remove(e.Node);
                        }
                        paintSelectedNodes(true);
                    }
                    else if (shiftdown)
                    {
                        // The queue collects only nodes not already in m_coll, so the range never
                        // adds duplicates to the selection.
                        Queue queue = new Queue();

                        TreeNode firstNode = m_firstNode;
                        TreeNode lastNode = e.Node;
                        // isParent tests only a direct parent link. If the clicked node is the
                        // anchor's parent, or the anchor is the clicked node's parent, firstNode
                        // ends up as the child and lastNode as the parent.
                        bool parent = isParent(m_firstNode, e.Node);
                        if (!parent)
                        {
                            parent = isParent(lastNode, firstNode);
                            if (parent)
                            {
                                TreeNode tempNode = firstNode;
                                firstNode = lastNode;
                                lastNode = tempNode;
                            }
                        }
                        if (parent)
                        {
                            // Walks from the child upward and stops before lastNode.Parent, so
                            // both ends are included. Example: child C under P gives C, then P,
                            // then stops at P.Parent.
                            for (TreeNode temp = firstNode; temp != lastNode.Parent; temp = temp.Parent)
                            {
                                if (!m_coll.Contains(temp))
                                {
                                    queue.Enqueue(temp);
                                }
                            }
                        }
                        else
                        {
                            // This branch runs when both nodes are roots, or when they share a
                            // parent. The range is then a run of siblings taken by index.
                            if (firstNode.Parent == null && lastNode.Parent == null || (firstNode.Parent != null && firstNode.Parent.Nodes.Contains(lastNode)))
                            {
                                int first = firstNode.Index;
                                int last = lastNode.Index;

                                // Example: the anchor has index 5 and the clicked node has index
                                // 2. They are swapped, first becomes 2 and last becomes 5, so the
                                // walk below visits indices 2, 3, 4 and 5.
                                if (last < first)
                                {
                                    TreeNode tempNode = firstNode;
                                    firstNode = lastNode;
                                    lastNode = tempNode;

                                    first = firstNode.Index;
                                    last = lastNode.Index;
                                }
                                TreeNode temp = firstNode;
                                // Takes last minus first plus one steps through NextNode, starting
                                // at the lower index.
                                for (; first <= last; first++)
                                {
                                    if (!m_coll.Contains(temp))
                                    {
                                        queue.Enqueue(temp);
                                    }
                                    temp = temp.NextNode;
                                }
                            }
                            else
                            {
                                // For nodes that are neither parent and child nor siblings, only
                                // the two end nodes are added, with nothing between them.
                                if (!m_coll.Contains(firstNode))
                                {
                                    queue.Enqueue(firstNode);
                                }
                                if (!m_coll.Contains(lastNode))
                                {
                                    queue.Enqueue(lastNode);
                                }
                            }
                        }

                        m_coll.AddRange(queue);
                        paintSelectedNodes(true);
                        // The clicked node becomes the anchor, so the next Shift-click measures
                        // its range from here.
                        m_firstNode = e.Node;
                    }
                    else
                    {
                        // Both branches unpaint the old set, replace it with just the clicked node
                        // and repaint.
                        if (!rightButtonClicked)
                        {
                            removePaintFromNodes();
                            m_coll.Clear();
                            m_coll.Add(e.Node);
                            paintSelectedNodes(true);
                        }
                        else
                        {
                            removePaintFromNodes();
                            m_coll.Clear();
                            m_coll.Add(e.Node);
                            paintSelectedNodes(true);
                        }

                    }
                }
            }
            // Set even when the guard above skipped the work, so the same selection is not handled
            // twice.
            doubleSelect = true;

        }

        /// <summary>
        /// Applies m_coll to the screen and to objRevisions. It highlights every node in m_coll and
        /// rebuilds objRevisions' selected items from the node Tags. It then raises NodeSelected
        /// when raiseselectedevent is true and the selection did not come from the preview. It only
        /// paints; removing old highlights is left to removePaintFromNodes, which callers run
        /// first.
        /// </summary>
        private void paintSelectedNodes(bool raiseselectedevent)
        {
            // NodeSelectionChanged fires only when objRevisions already held selected entities,
            // and it fires before they are cleared.
            if (objRevisions.nSelectedEntities() > 0 && NodeSelectionChanged != null)
            {
                NodeSelectionChanged();
            }

            // The revision selection is rebuilt from scratch on every call, so it mirrors m_coll
            // exactly; nodes with a null Tag are highlighted but add no item.
            objRevisions.ClearSelectedItems();
            foreach (TreeNode node in m_coll)
            {

                node.BackColor = highlightcolour;
                node.ForeColor = highlighttextcolour;

                if (node.Tag != null)
                {
                    // A Tag must read as at least four comma-separated fields, with fields one,
                    // three and four numeric. Example: "12,A7,3,4" gives koID 12, OID1 "A7", OID2
                    // 3, OID3 4 and OID4 0.
                    string[] parms = node.Tag.ToString().Split(new char[] { ',' });
                    int koID = Convert.ToInt32(parms[0]);
                    string OID1 = parms[1];
                    int OID2 =  Convert.ToInt32(parms[2]);
                    int OID3 = Convert.ToInt32(parms[3]);
                    int OID4 = 0;

                    // OID4 is read only when there are exactly five fields; in any other case it
                    // stays 0.
                    if (parms.Length == 5)
                    {
                        OID4 = Convert.ToInt32(parms[4]);
                    }
                    objRevisions.AddSelectedItem(koID, OID1, OID2, OID3, OID4);
                }
            }
            // Preview-driven selections update the highlight and objRevisions without raising
            // NodeSelected.
            if (raiseselectedevent && !SelectedFromPreview)
            {
                NodeSelected?.Invoke(this, true);
            }
        }
        /// <summary>
        /// Restores the normal colours on every node in m_coll, leaving the collection unchanged.
        /// It does nothing when the collection is empty or its first entry is null.
        /// </summary>
        private void removePaintFromNodes()
        {
            if (m_coll.Count == 0 || m_coll[0] == null)
            {
                return;
            }

            // Only the first entry is tested for whether it still belongs to a TreeView. Nodes
            // cleared out of tvECADFiltered, for example, are no longer attached, and in that case
            // none of the entries are repainted.
            if (((TreeNode)m_coll[0]).TreeView != null)
            {
                foreach (TreeNode node in m_coll)
                {
                    node.BackColor = backcolour;
                    node.ForeColor = forecolour;
                }
            }
        }

        /// <summary>
        /// Returns true only when parentNode is the direct Parent of nodeIn, not a deeper ancestor.
        /// Two root nodes give true, because both Parents are null.
        /// </summary>
        private bool isParent(TreeNode nodeIn, TreeNode parentNode)
        {
            if (nodeIn.Parent == parentNode)
                return true;

            return false;
        }

        /// <summary>
        /// Opens the report for the selected node of whichever tree is in use. The ref arguments
        /// start at 0 and empty and are handed to GetInfoFromTag with the selected node's Tag as
        /// text.
        /// </summary>
        private void mnuShowReport_Click(object sender, EventArgs e)
        {
            int nKID = 0;
            string cOID = "";
            int nOID2 = 0;
            int nOID3 = 0;
            int nOID4 = 0;

            // tvECAD is hidden while a search is active, so its visibility decides which tree's
            // selection is read.
            if (tvECAD.Visible)
            {
                if (tvECAD.SelectedNode != null)
                {
                    GetInfoFromTag(Convert.ToString(tvECAD.SelectedNode.Tag), ref nKID, ref cOID, ref nOID2, ref nOID3, ref nOID4);
                }
            }
            else if (tvECADFiltered != null)
            {
                if (tvECADFiltered.SelectedNode != null)
                {
                    GetInfoFromTag(Convert.ToString(tvECADFiltered.SelectedNode.Tag), ref nKID, ref cOID, ref nOID2, ref nOID3, ref nOID4);
                }
            }
            // Only nKID is passed on; with no selected node it is still 0.
            ShowReport(nKID);
        }

        /// <summary>
        /// Switches between the full tree and the filtered tree as the search text changes. Empty
        /// text restores tvECAD, and any other text rebuilds tvECADFiltered from the chosen subtree
        /// and lays it over tvECAD.
        /// </summary>
        private void tvECAD_SearchTextChanged(object sender, EventArgs e)
        {
            string searchString = tvTextSearch.Text;
            // Whitespace-only text counts as empty, and a null Text is treated as empty.
            searchString = searchString == null ? "" : searchString.Trim();
            if (searchString.Equals(""))
            {
                // Before the filtered tree is cleared, its selection is carried back to the
                // matching tvECAD node by Tag.
                if (tvECADFiltered.SelectedNode != null)
                {
                    RecursivelyFindSelectedNode(topMostParentNode);
                }
                btnClearSearchBox.SendToBack();
                pictureSearchInTree.Show();
                if (tvECADFiltered != null)
                {
                    tvECADFiltered.Nodes.Clear();
                    tvECADFiltered.Hide();
                }
                tvECAD.Show();
            }
            else
            {
                // A non-empty search shows the clear button in place of the search icon.
                btnClearSearchBox.BringToFront();
                pictureSearchInTree.Hide();
                if (tvECAD.Nodes.Count != 0)
                {
                    // The filter root is the node frmFind.GetParentNode returns for the selection,
                    // or the first root node of tvECAD when nothing is selected. Only
                    // that subtree is searched.
                    if (tvECAD.SelectedNode == null)
                        topMostParentNode = tvECAD.Nodes[0];
                    else
                        topMostParentNode = frmFind.GetParentNode(tvECAD.SelectedNode);
                    if (tvECADFiltered != null)
                    {
                        tvECADFiltered.Nodes.Clear();
                        tvECADFiltered.Hide();
                    }
                    CreateFilteredTreeView(topMostParentNode, searchString, ref tvECADFiltered);
                    Rectangle stBounds = tvECAD.Bounds;
                    tvECAD.Hide();
                    // The filtered tree takes tvECAD's bounds and location, so it occupies exactly
                    // the same place.
                    tvECADFiltered.SetBounds(stBounds.X, stBounds.Y, stBounds.Width, stBounds.Height);
                    tvECADFiltered.Location = tvECAD.Location;
                    tvECADFiltered.Show();
                    // Expanding all nodes shows every match without further clicks.
                    tvECADFiltered.ExpandAll();
                }
            }
        }

        /// <summary>
        /// Fills tvECADFiltered with a clone of rootNode whose descendants are only the nodes, up
        /// to four levels down, whose Text contains searchString ignoring case, together with the
        /// ancestors leading to them. Each ancestor clone has its children cleared and is added at
        /// most once per parent, tracked by nodeAdded for level one, ndwAdded for level two and
        /// ndeAdded for level three. Each flag is reset when the loop moves to that ancestor's next
        /// sibling.
        /// </summary>
        private void CreateFilteredTreeView(TreeNode rootNode, string searchString, ref TreeView tvECADFiltered)
        {
            try
            {
                bool nodeAdded = false;
                bool ndeAdded = false;
                bool ndwAdded = false;

                TreeNode knw = new TreeNode();
                TreeNode ndw = new TreeNode();
                TreeNode ndn = new TreeNode();
                TreeNode nde = new TreeNode();
                TreeNode rootclone = new TreeNode();
                // Clone copies the whole subtree, so the children are cleared and only the matches
                // found below are added back.
                rootclone = (TreeNode)rootNode.Clone();
                rootclone.Nodes.Clear();

                if (rootclone != null)
                {
                    tvECADFiltered.Nodes.Add(rootclone);
                    tvECADFiltered.TopNode = rootclone;
                }

                // The four nested loops handle levels one to four below rootNode. Each level has a
                // branch for nodes with children and a branch for leaves.
                foreach (TreeNode childNode1 in rootNode.Nodes) //KO
                {
                    if (childNode1.Nodes.Count > 0)
                    {
                        // Reset for each level-one node, so that node's clone is created only on
                        // its first match.
                        nodeAdded = false;
                        foreach (TreeNode childNode2 in childNode1.Nodes)//KW
                        {
                            if (childNode2.Nodes.Count > 0)
                            {
                                ndwAdded = false;
                                foreach (TreeNode childNode3 in childNode2.Nodes)//ND
                                {
                                    if (childNode3.Nodes.Count > 0)
                                    {
                                        ndeAdded = false;
                                        foreach (TreeNode childNode4 in childNode3.Nodes)//NDE
                                        {
                                            // Both sides are upper-cased, so the test ignores
                                            // case. Example: searching "ab" matches "XAB" and
                                            // "xab". The else-if chain below checks the node's own
                                            // text first and then each ancestor in turn, and it
                                            // runs once for every level-four child.
                                            if (childNode4.Text.ToUpper().Contains(searchString.ToUpper()))
                                            {
                                                // A match creates any missing ancestor clones
                                                // top-down, so knw, ndw and ndn always hold the
                                                // current level-one, level-two and level-three
                                                // clones.
                                                if (!nodeAdded)
                                                {
                                                    knw = new TreeNode();
                                                    knw = (TreeNode)childNode1.Clone();
                                                    // Clone carries the source node's colours over, so
                                                    // any selection highlight from tvECAD is reset to
                                                    // the normal colours.
                                                    knw.BackColor = backcolour;
                                                    knw.ForeColor = this.ForeColor;
                                                    knw.Nodes.Clear();
                                                    rootclone.Nodes.Add(knw);
                                                    nodeAdded = true;
                                                }
                                                if (!ndwAdded)
                                                {
                                                    ndw = new TreeNode();
                                                    ndw = (TreeNode)childNode2.Clone();
                                                    ndw.BackColor = backcolour;
                                                    ndw.ForeColor = this.ForeColor;
                                                    ndw.Nodes.Clear();
                                                    knw.Nodes.Add(ndw);
                                                    ndwAdded = true;
                                                }
                                                if (!ndeAdded)
                                                {
                                                    ndn = new TreeNode();
                                                    ndn = (TreeNode)childNode3.Clone();
                                                    ndn.BackColor = backcolour;
                                                    ndn.ForeColor = this.ForeColor;
                                                    ndn.Nodes.Clear();
                                                    ndw.Nodes.Add(ndn);
                                                    ndeAdded = true;
                                                }
                                                // The matching level-four node keeps the children
                                                // its clone copied, so anything below it appears in
                                                // full.
                                                nde = new TreeNode();
                                                nde = (TreeNode)childNode4.Clone();
                                                nde.BackColor = backcolour;
                                                nde.ForeColor = this.ForeColor;
                                                ndn.Nodes.Add(nde);

                                            }
                                            else if (childNode3.Text.ToUpper().Contains(searchString.ToUpper()))
                                            {
                                                // The level-four child did not match but its
                                                // level-three parent did, so the path down to that
                                                // parent is added, still without children. This is
                                                // tested for each child, and the flags keep it from
                                                // being added twice.
                                                if (!nodeAdded)
                                                {
                                                    knw = new TreeNode();
                                                    knw = (TreeNode)childNode1.Clone();
                                                    knw.BackColor = backcolour;
                                                    knw.ForeColor = this.ForeColor;
                                                    knw.Nodes.Clear();
                                                    rootclone.Nodes.Add(knw);
                                                    nodeAdded = true;
                                                }
                                                if (!ndwAdded)
                                                {
                                                    ndw = new TreeNode();
                                                    ndw = (TreeNode)childNode2.Clone();
                                                    ndw.BackColor = backcolour;
                                                    ndw.ForeColor = this.ForeColor;
                                                    ndw.Nodes.Clear();
                                                    knw.Nodes.Add(ndw);
                                                    ndwAdded = true;
                                                }
                                                if (!ndeAdded)
                                                {
                                                    ndn = new TreeNode();
                                                    ndn = (TreeNode)childNode3.Clone();
                                                    ndn.BackColor = backcolour;
                                                    ndn.ForeColor = this.ForeColor;
                                                    ndn.Nodes.Clear();
                                                    ndw.Nodes.Add(ndn);
                                                    ndeAdded = true;
                                                }
                                            }
                                            else if (childNode2.Text.ToUpper().Contains(searchString.ToUpper()))
                                            {
                                                // A level-two match seen through its descendants
                                                // adds only that node and its level-one parent.
                                                if (!nodeAdded)
                                                {
                                                    knw = new TreeNode();
                                                    knw = (TreeNode)childNode1.Clone();
                                                    knw.BackColor = backcolour;
                                                    knw.ForeColor = this.ForeColor;
                                                    knw.Nodes.Clear();
                                                    rootclone.Nodes.Add(knw);
                                                    nodeAdded = true;
                                                }
                                                if (!ndwAdded)
                                                {
                                                    ndw = new TreeNode();
                                                    ndw = (TreeNode)childNode2.Clone();
                                                    ndw.BackColor = backcolour;
                                                    ndw.ForeColor = this.ForeColor;
                                                    ndw.Nodes.Clear();
                                                    knw.Nodes.Add(ndw);
                                                    ndwAdded = true;
                                                }
                                            }
                                            else if (childNode1.Text.ToUpper().Contains(searchString.ToUpper()) && !nodeAdded)
                                            {
                                                // A level-one match adds only its own clone, and
                                                // only if no deeper match has added it already.
                                                knw = new TreeNode();
                                                knw = (TreeNode)childNode1.Clone();
                                                knw.BackColor = backcolour;
                                                knw.ForeColor = this.ForeColor;
                                                knw.Nodes.Clear();
                                                rootclone.Nodes.Add(knw);
                                                nodeAdded = true;
                                            }
                                        }//foreach (TreeNode childNode4 in childNode3.Nodes)//NDE
                                    }
                                    else
                                    {
                                        // A level-three leaf that matches is added under the
                                        // current level-two clone, creating that clone and its
                                        // parent first if needed.
                                        if (childNode3.Text.ToUpper().Contains(searchString.ToUpper()))
                                        {
                                            if (!nodeAdded)
                                            {
                                                knw = new TreeNode();
                                                knw = (TreeNode)childNode1.Clone();
                                                knw.BackColor = backcolour;
                                                knw.ForeColor = this.ForeColor;
                                                knw.Nodes.Clear();
                                                rootclone.Nodes.Add(knw);
                                                nodeAdded = true;
                                            }

                                            if (!ndwAdded)
                                            {
                                                ndw = new TreeNode();
                                                ndw = (TreeNode)childNode2.Clone();
                                                ndw.BackColor = backcolour;
                                                ndw.ForeColor = this.ForeColor;
                                                ndw.Nodes.Clear();
                                                knw.Nodes.Add(ndw);
                                                ndwAdded = true;
                                            }
                                            nde = new TreeNode();
                                            nde = (TreeNode)childNode3.Clone();
                                            nde.BackColor = backcolour;
                                            nde.ForeColor = this.ForeColor;
                                            ndw.Nodes.Add(nde);
                                        }
                                        else if (childNode2.Text.ToUpper().Contains(searchString.ToUpper()))
                                        {
                                            if (!nodeAdded)
                                            {
                                                knw = new TreeNode();
                                                knw = (TreeNode)childNode1.Clone();
                                                knw.BackColor = backcolour;
                                                knw.ForeColor = this.ForeColor;
                                                knw.Nodes.Clear();
                                                rootclone.Nodes.Add(knw);
                                                nodeAdded = true;
                                            }
                                             if (!ndwAdded)
                                            {
                                                ndw = new TreeNode();
                                                ndw = (TreeNode)childNode2.Clone();
                                                ndw.BackColor = backcolour;
                                                ndw.ForeColor = this.ForeColor;
                                                ndw.Nodes.Clear();
                                                knw.Nodes.Add(ndw);
                                                ndwAdded = true;
                                            }
                                        }
                                        else if (childNode1.Text.ToUpper().Contains(searchString.ToUpper()) && !nodeAdded)
                                        {
                                            knw = new TreeNode();
                                            knw = (TreeNode)childNode1.Clone();
                                            knw.BackColor = backcolour;
                                            knw.ForeColor = this.ForeColor;
                                            knw.Nodes.Clear();
                                            rootclone.Nodes.Add(knw);
                                            nodeAdded = true;
                                        }
                                    }
                                }//foreach (TreeNode childNode3 in childNode2.Nodes)//ND
                            }
                            else
                            {
                                // No Children
                                if (childNode2.Text.ToUpper().Contains(searchString.ToUpper()))
                                {
                                    if (!nodeAdded)
                                    {
                                        knw = new TreeNode();
                                        knw = (TreeNode)childNode1.Clone();
                                        knw.BackColor = backcolour;
                                        knw.ForeColor = this.ForeColor;
                                        knw.Nodes.Clear();
                                        rootclone.Nodes.Add(knw);
                                        nodeAdded = true;
                                    }
                                    // A level-two leaf that matches is added directly under its
                                    // level-one clone.
                                    ndw = new TreeNode();
                                    ndw = (TreeNode)childNode2.Clone();
                                    ndw.BackColor = backcolour;
                                    ndw.ForeColor = this.ForeColor;
                                    knw.Nodes.Add(ndw);
                                }//if (childNode2.Text.ToUpper().Contains(searchString.ToUpper()))
                                else if (childNode1.Text.ToUpper().Contains(searchString.ToUpper()) && !nodeAdded)
                                {
                                    knw = new TreeNode();
                                    knw = (TreeNode)childNode1.Clone();
                                    knw.BackColor = backcolour;
                                    knw.ForeColor = this.ForeColor;
                                    knw.Nodes.Clear();
                                    rootclone.Nodes.Add(knw);
                                    nodeAdded = true;
                                }
                            }
                        }//foreach (TreeNode childNode2 in childNode1.Nodes)//KW
                    }//if (childNode1.Nodes.Count > 0)
                    else
                    {
                        // A level-one node without children is matched on its own text.
                        if (childNode1.Text.ToUpper().Contains(searchString.ToUpper()))
                        {
                            // This node is built from the text alone, so it carries no Tag and
                            // keeps the default colours.
                            knw = new TreeNode(childNode1.Text);
                            rootclone.Nodes.Add(knw);
                        }
                    }
                }//foreach (TreeNode childNode1 in rootNode.Nodes) //KO
            }//try
            catch (Exception Ex)
            {
                // Any exception is shown in full in a message box, and the tree keeps whatever
                // nodes were added before it.
                MessageBox.Show(Ex.ToString());
            }
        }

        /// <summary>
        /// Runs before a node in tvECADFiltered is selected. It records the anchor and end nodes
        /// for Shift ranges and arms doubleSelect so that the following AfterSelect is handled.
        /// </summary>
        private void tvECADFiltered_BeforeSelect(object sender, TreeViewCancelEventArgs e)
        {
            bool ctrldown = (Control.ModifierKeys == Keys.Control);
            bool shiftdown = (Control.ModifierKeys == Keys.Shift);

            if (lShowninCW)
            {
                // Ctrl-clicking a node that is already selected cancels the tree's own selection
                // change and deselects the node here instead. This early return leaves
                // doubleSelect unchanged.
                if (ctrldown && m_coll.Contains(e.Node))
                {
                    e.Cancel = true;
                    removePaintFromNodes();
                    m_coll.Remove(e.Node);
                    paintSelectedNodes(true);
                    return;
                }
            }
            // m_lastNode is set on every click that is not cancelled; m_firstNode moves only
            // without Shift, so a Shift-click keeps the old anchor.
            m_lastNode = e.Node;
            if (!shiftdown)
            {
                m_firstNode = e.Node;
            }
            doubleSelect = false;
        }

        /// <summary>
        /// Applies the same selection rules as tvECAD_AfterSelect to clicks in the filtered tree.
        /// </summary>
        private void tvECADFiltered_AfterSelect(object sender, TreeViewEventArgs e)
        {
            // This returns before doubleSelect is set, so doubleSelect stays as
            // tvECADFiltered_BeforeSelect left it.
            if (suppressNodeSelected)
              {
                  return;
            }
            if (!doubleSelect)
            {
                bool ctrldown;
                bool shiftdown;
                if (lShowninCW)
                {
                    ctrldown = (Control.ModifierKeys == Keys.Control);
                    shiftdown = (Control.ModifierKeys == Keys.Shift);
                }
                else
                {
                    shiftdown = false;
                    ctrldown = false;
                }
                if (clsSelectionManager.QueueEvents)
                {
                    if (SelectedFromPreview)
                    {
                        shiftdown = false; //force ctrl selection only...
                        ctrldown = true;
                    }
                }

                if (this.Visible & NodeSelected != null)
                {

                    if (ctrldown)
                    {
                        if (!m_coll.Contains(e.Node))
                        {
                            m_coll.Add(e.Node);
                        }
                        else
                        {
                            removePaintFromNodes();
                            m_coll.Remove(e.Node);
                        }
                        paintSelectedNodes(true);
                    }
                    else if (shiftdown)
                    {
                        // Builds the range exactly as in tvECAD_AfterSelect: a parent-and-child
                        // chain, a run of siblings by index, or just the two end nodes.
                        Queue queue = new Queue();

                        TreeNode firstNode = m_firstNode;
                        TreeNode lastNode = e.Node;
                        bool parent = isParent(m_firstNode, e.Node);
                        if (!parent)
                        {
                            parent = isParent(lastNode, firstNode);
                            if (parent)
                            {
                                TreeNode tempNode = firstNode;
                                firstNode = lastNode;
                                lastNode = tempNode;
                            }
                        }
                        if (parent)
                        {
                            for (TreeNode temp = firstNode; temp != lastNode.Parent; temp = temp.Parent)
                            {
                                if (!m_coll.Contains(temp))
                                {
                                    queue.Enqueue(temp);
                                }
                            }
                        }
                        else
                        {
                            if (firstNode.Parent == null && lastNode.Parent == null || (firstNode.Parent != null && firstNode.Parent.Nodes.Contains(lastNode)))
                            {
                                int first = firstNode.Index;
                                int last = lastNode.Index;

                                if (last < first)
                                {
                                    TreeNode tempNode = firstNode;
                                    firstNode = lastNode;
                                    lastNode = tempNode;

                                    first = firstNode.Index;
                                    last = lastNode.Index;
                                }
                                TreeNode temp = firstNode;
                                for (; first <= last; first++)
                                {
                                    if (!m_coll.Contains(temp))
                                    {
                                        queue.Enqueue(temp);
                                    }
                                    temp = temp.NextNode;
                                }
                            }
                            else
                            {
                                if (!m_coll.Contains(firstNode))
                                {
                                    queue.Enqueue(firstNode);
                                }
                                if (!m_coll.Contains(lastNode))
                                {
                                    queue.Enqueue(lastNode);
                                }
                            }
                        }

                        m_coll.AddRange(queue);
                        paintSelectedNodes(true);
                        m_firstNode = e.Node;
                    }
                    else
                    {
                        if (!rightButtonClicked) 
                        {
                            removePaintFromNodes();
                            m_coll.Clear();
                            m_coll.Add(e.Node);
                            paintSelectedNodes(true);
                
                        }
                        else
                        {
                            removePaintFromNodes();
                            m_coll.Clear();
                            m_coll.Add(e.Node);
                            paintSelectedNodes(true);
                        }
                    }
                }
            }
            // Marks this selection as handled until the next BeforeSelect.
            doubleSelect = true;
        }

        /// <summary>
        /// Ends a search from the clear button and puts tvECAD back in view. The filtered selection
        /// is mapped back first, then the search text is cleared and the full tree and search icon
        /// are shown again.
        /// </summary>
        private void btnClearSearchBox_Click(object sender, EventArgs e)
        {
            try
            {
                // The mapping back must come before the filtered nodes are cleared, because it
                // reads tvECADFiltered.SelectedNode.
                if (tvECADFiltered.SelectedNode != null)
                {
                    RecursivelyFindSelectedNode(topMostParentNode);
                }
                // Focus goes back to the search box so a new search can be typed at once.
                tvTextSearch.Clear();
                tvTextSearch.Focus();
                if (tvECADFiltered != null)
                {
                    tvECADFiltered.Nodes.Clear();
                    tvECADFiltered.Hide();
                }
                tvECAD.Show();
                btnClearSearchBox.SendToBack();
                pictureSearchInTree.Show();
            }
            catch (Exception Ex)
            {
                MessageBox.Show(Ex.ToString());
            }
        }

        /// <summary>
        /// Searches depth first from NodeInFMT for a node whose Tag equals the Tag of the filtered
        /// tree's selected node. A hit becomes tvECAD's selection with its parent expanded. It
        /// works because the filtered nodes are clones that carry the source nodes' Tags.
        /// </summary>
        private void RecursivelyFindSelectedNode(TreeNode NodeInFMT)
        {
            // Equals on the Tag object decides the match, so two tvECAD nodes with equal Tags
            // cannot be told apart.
            if (NodeInFMT.Tag.Equals(tvECADFiltered.SelectedNode.Tag))
            {
                tvECAD.SelectedNode = NodeInFMT;
                if (tvECAD.SelectedNode != null && tvECAD.SelectedNode.Parent != null)
                    tvECAD.SelectedNode.Parent.Expand();
                // Returning skips only that node's children; siblings are still searched, and a
                // later match would become the selection instead.
                return;
            }
            foreach (TreeNode childNode in NodeInFMT.Nodes)//KO
            {
                RecursivelyFindSelectedNode(childNode);
            }
        }

        /// <summary>
        /// Esc clears the search text and returns focus to the search box. Ctrl+A selects all of
        /// the search text, but only while the search box has focus.
        /// </summary>
        private void tvECAD_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                tvTextSearch.Clear();
                tvTextSearch.Focus();
            }
            // Ctrl+A acts only while the search box has focus.
            if (e.Control & e.KeyCode == Keys.A && tvTextSearch.Focused)
            {
                tvTextSearch.SelectAll();
            }
        }

        /// <summary>
        /// Before the search box's context menu opens, each item is enabled only when its action
        /// can take effect: Undo when undo is possible, Cut, Copy and Delete when text is selected,
        /// Paste when the clipboard has text, and Select All when the box is not empty.
        /// </summary>
        private void contextMenuStrip2_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (tvTextSearch.CanUndo == true)
            {
                contextMenuStrip2.Items["mnuUndo"].Enabled = true;
            }
            else
            {
                contextMenuStrip2.Items["mnuUndo"].Enabled = false;
            }
            // If some characters are selected enable these menu items.
            if (tvTextSearch.SelectedText.Length == 0)
            {
                contextMenuStrip2.Items["mnuCut"].Enabled = false;
                contextMenuStrip2.Items["mnuCopy"].Enabled = false;
                contextMenuStrip2.Items["mnuDelete"].Enabled = false;
            }
            else
            {
                contextMenuStrip2.Items["mnuCut"].Enabled = true;
                contextMenuStrip2.Items["mnuCopy"].Enabled = true;
                contextMenuStrip2.Items["mnuDelete"].Enabled = true;
            }
            // Paste is enabled only when the clipboard holds text.
            if (Clipboard.ContainsText() == true)
            {
                contextMenuStrip2.Items["mnuPaste"].Enabled = true;
            }
            else
            {
                contextMenuStrip2.Items["mnuPaste"].Enabled = false;
            }
            if (tvTextSearch.TextLength == 0)
            {
                contextMenuStrip2.Items["mnuSelectAll"].Enabled = false;
            }
            else
            {
                contextMenuStrip2.Items["mnuSelectAll"].Enabled = true;
            }
        }

        private void mnuUndo_Click(object sender, EventArgs e)
        {
            tvTextSearch.Undo();
        }

        private void mnuCut_Click(object sender, EventArgs e)
        {
            tvTextSearch.Cut();

        }

        private void mnuCopy_Click(object sender, EventArgs e)
        {
            tvTextSearch.Copy();

        }

        private void mnuPaste_Click(object sender, EventArgs e)
        {
            tvTextSearch.Paste();
        }

        /// <summary>
        /// Removes the selected characters from the search text and puts the caret where they
        /// began. With nothing selected the length is 0 and the text is unchanged.
        /// </summary>
        private void mnuDelete_Click(object sender, EventArgs e)
        {
            int start = tvTextSearch.SelectionStart;
            int length = tvTextSearch.SelectionLength;

            tvTextSearch.Text = tvTextSearch.Text.Remove(start, length);
            // Setting Text moves the caret, so the caret is put back at the start of the removed
            // range.
            tvTextSearch.SelectionStart = start;
        }

        private void mnuSelectAll_Click(object sender, EventArgs e)
        {
            tvTextSearch.SelectAll();
        }

        /// <summary>
        /// A right click selects the node under the pointer before the context menu appears and
        /// sets rightButtonClicked, which the AfterSelect handler reads. When no node is under the
        /// pointer, GetNodeAt returns null and the selection is cleared.
        /// </summary>
        private void tvECADFiltered_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                rightButtonClicked = true;
                tvECADFiltered.SelectedNode = tvECADFiltered.GetNodeAt(e.X, e.Y);
            } 
            else
            {
                rightButtonClicked = false;
            }
        }

        /// <summary>
        /// Releases the designer-created components and the selection manager's handlers before the
        /// base control is disposed.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            // These handlers are removed whether or not disposing is true, so the selection
            // manager no longer refers to this control's handlers once it is gone.
            clsSelectionManager.InstanceSelected -= clsSelectionManager_InstanceSelected;
            clsSelectionManager.SelectionContextClicked -= clsSelectionManager_SelectionContextClicked;
            base.Dispose(disposing);
        }
    }
}
