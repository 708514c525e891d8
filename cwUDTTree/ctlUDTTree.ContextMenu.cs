/*
 * Keeps the ECAD tree's node icons and labels, and its right-click menu, in step with the revision
 * model held in objRevisions. The three Refresh*Node methods update one tree node for vias, filled
 * areas or notes on the first board: cpt 0 is the group node for the whole collection and cpt n is
 * the item at index n-1. Each tree node's Tag is a comma-separated string
 * "rev,node,cpt,inst[,extr]". GetInfoFromTag decodes one tag, and AddNodesToSelectedItems rebuilds
 * the model's selection from a list of nodes. When the context menu opens,
 * DisplayTreeViewContextMenu sets menu visibility by application type and display mode, then sets
 * enabled states from selection counts and then from the selected node's type and revision status.
 * The refresh and tag methods show exceptions in a message box instead of throwing them.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using cwUDTDEF;
using cwOPTDEF;
using cwLanguage;
using cwDPIHelper;
namespace cwUDTTree
{
    public partial class ctlUDTTree : UserControl
    {
        /// <summary>
        /// Sets the icon, and optionally the label, of one via node from the first board of the
        /// given revision. cpt 0 means the "Vias" group node, which summarises every via. Any other
        /// cpt points at Vias[cpt - 1], so cpt 1 reads Vias[0]. childnode must already be the tree
        /// node that matches cpt, because the method only writes to it and never looks it up.
        /// </summary>
        void RefreshViaNode(clsRevision objCurrentRevision, int cpt, TreeNode childnode, bool refreshNames)
        {
            // Any exception ends the refresh with a message box and is not rethrown, for example a
            // cpt past the end of Vias or a via with no instances. If the image was already set
            // when the name lookup fails, the node keeps the new image and its old text.
            try
            {
                // Is the first sub element "Vias nnn" ?
                if (cpt == 0)
                {
                    // Are all vias filtered out ?
                    if (objCurrentRevision.objECAD.Boards[0].AreAllViasFilteredOut())
                    {
                        // If all vias are out then set the node image to "all out"
                        childnode.ImageIndex = 74;
                        // SelectedImageIndex is set to the same value as ImageIndex, so the icon
                        // does not change when the user selects the node.
                        childnode.SelectedImageIndex = 74;
                    }
                    else
                    {
                        // Otherwise set the node image to "all in"
                        childnode.ImageIndex = 73;
                        childnode.SelectedImageIndex = 73;
                    }
                    // When refreshNames is false, the label and tooltip are left as they are and
                    // only the icon follows the filter state. The label is the localized string
                    // followed by the via count in brackets: with nVias = 12 and a label "X", it
                    // becomes "X (12)".
                    if (refreshNames)
                    {
                        // The name of the node
                        childnode.Text = clsLanguage.langStr(1508) + " (" +
                            objCurrentRevision.objECAD.Boards[0].nVias.ToString() + ")";
                        // The tooltip repeats the label, so a truncated label can still be read in
                        // full by hovering over it.
                        childnode.ToolTipText = clsLanguage.langStr(1508) + " (" +
                            objCurrentRevision.objECAD.Boards[0].nVias.ToString() + ")";
                    }
                }
                else
                {
                    // In revision view the icon comes from the revision status of the via's first
                    // instance, so Instances must hold at least one entry. In this mode the filter
                    // state is not consulted at all. Every status branch below currently writes
                    // index 73.
                    if (lShowRevisions)
                    {
                        switch (objCurrentRevision.objECAD.Boards[0].Vias[cpt - 1].Instances[0].Status)
                        {
                            case clsInstance.RevisionStatus.revAdded:
                                {
                                    childnode.ImageIndex = 73;
                                    childnode.SelectedImageIndex = 73;
                                    break;
                                }
                            case clsInstance.RevisionStatus.revDeleted:
                                {
                                    childnode.ImageIndex = 73;
                                    childnode.SelectedImageIndex = 73;
                                    break;
                                }
                            default:
                                {
                                    childnode.ImageIndex = 73;
                                    childnode.SelectedImageIndex = 73;
                                    break;
                                }
                        }
                    }
                    else
                    {
                        // Is this via filtered out?
                        if (objCurrentRevision.objECAD.Boards[0].Vias[cpt - 1].IsFilteredOut())
                        {
                            // Set the node image to entity "all out"
                            childnode.ImageIndex = 74;
                            childnode.SelectedImageIndex = 74;
                        }
                        else
                        {
                            // Set the node image to entity "all in"
                            childnode.ImageIndex = 73;
                            childnode.SelectedImageIndex = 73;
                        }
                    }
                    // Only with refreshNames does the via's own Name replace the label and
                    // tooltip. The comparison skips the write when the text already matches, so an
                    // unchanged name causes no update to the node.
                    if (refreshNames)
                        // Set the node name to the via name
                        if (childnode.Text != objCurrentRevision.objECAD.Boards[0].Vias[cpt - 1].Name)
                        {
                            childnode.Text = objCurrentRevision.objECAD.Boards[0].Vias[cpt - 1].Name;
                            childnode.ToolTipText = objCurrentRevision.objECAD.Boards[0].Vias[cpt - 1].Name;
                        }
                }
            }
            catch (System.Exception Ex)
            {
                // Only the exception's message is shown. Execution then returns to the caller as
                // if the refresh had finished.
                MessageBox.Show(Ex.Message);
                
            }
        }

        /// <summary>
        /// Works like the via refresh, but for the first board's filled areas and with its own
        /// image indices: 33 or 25 for the group node, and 34 or 26 for single areas. cpt 0 is the
        /// group node and cpt n reads FilledAreas[cpt - 1].
        /// </summary>
        void RefreshFilledAreaNode(clsRevision objCurrentRevision, int cpt, TreeNode childnode, bool refreshNames)
        {
            try
            {
                // Is the first sub element ?
                if (cpt == 0)
                {
                    // Are all filled areas filtered out?
                    if (objCurrentRevision.objECAD.Boards[0].AreAllFilledAreasFilteredOut())
                    {
                        // Set the node image to "all out"
                        childnode.ImageIndex = 33;
                        childnode.SelectedImageIndex = 33;
                    }
                    else
                    {
                        // Set the node image to "has some in" 
                        childnode.ImageIndex = 25;
                        childnode.SelectedImageIndex = 25;
                    }
                    // The group label is the localized string plus nFilledAreas in brackets, and
                    // the tooltip gets the same string.
                    if (refreshNames)
                    {
                        // The name of the node
                        childnode.Text = clsLanguage.langStr(594) + " (" +
                            objCurrentRevision.objECAD.Boards[0].nFilledAreas.ToString() + ")";
                        childnode.ToolTipText = clsLanguage.langStr(594) + " (" +
                            objCurrentRevision.objECAD.Boards[0].nFilledAreas.ToString() + ")";
                    }
                }
                else
                {
                    // In revision view the icon is chosen by the first instance's status and
                    // filtering is ignored. Each status branch here writes index 26, which is also
                    // the index used for an area that is not filtered out.
                    if (lShowRevisions)
                    {
                        switch (objCurrentRevision.objECAD.Boards[0].FilledAreas[cpt - 1].Instances[0].Status)
                        {
                            case clsInstance.RevisionStatus.revAdded:
                                {
                                    childnode.ImageIndex = 26;
                                    childnode.SelectedImageIndex = 26;
                                    break;
                                }
                            case clsInstance.RevisionStatus.revDeleted:
                                {
                                    childnode.ImageIndex = 26;
                                    childnode.SelectedImageIndex = 26;
                                    break;
                                }
                            default:
                                {
                                    childnode.ImageIndex = 26;
                                    childnode.SelectedImageIndex = 26;
                                    break;
                                }
                        }
                    }
                    else
                    {
                        // Is this filled area filtered out?
                        if (objCurrentRevision.objECAD.Boards[0].FilledAreas[cpt - 1].IsFilteredOut())
                        {
                            // Set the node image to "all out"
                            childnode.ImageIndex = 34;
                            childnode.SelectedImageIndex = 34;
                        }
                        else
                        {
                            // Set the node image to "all in"
                            childnode.ImageIndex = 26;
                            childnode.SelectedImageIndex = 26;
                        }
                    }
                    // Only the label follows the filled area's Name here, and the node's tooltip
                    // is left untouched.
                    if (refreshNames)
                        // Set the node name to the filled area name
                        if (childnode.Text != objCurrentRevision.objECAD.Boards[0].FilledAreas[cpt - 1].Name)
                        {
                            childnode.Text = objCurrentRevision.objECAD.Boards[0].FilledAreas[cpt - 1].Name;

                        }
                }
            }
            catch (System.Exception Ex)
            {
                MessageBox.Show(Ex.Message);
                
            }
        }

        /// <summary>
        /// Refreshes a note node on the first board. cpt 0 is the group node, labelled with the
        /// note count, and cpt n reads Notes[cpt - 1]. Unlike vias and filled areas there is no
        /// revision branch: the icon depends only on whether the note is filtered out, using 36 or
        /// 35 for both the group node and single notes.
        /// </summary>
        void RefreshAnnotationNode(clsRevision objCurrentRevision, int cpt, TreeNode childnode, bool refreshNames)
        {
            try
            {
                // Is the first sub element ?
                if (cpt == 0)
                {
                    // Are all notes filtered out?
                    if (objCurrentRevision.objECAD.Boards[0].AreAllNotesFiltered())
                    {
                        // Set the node image to "all out"
                        childnode.ImageIndex = 36;
                        childnode.SelectedImageIndex = 36;
                    }
                    else
                    {
                        // Set the node image to "has some in" 
                        childnode.ImageIndex = 35;
                        childnode.SelectedImageIndex = 35;
                    }
                    // Builds the group label from the localized string and nNotes, for example "X
                    // (3)" when there are three notes.
                    if (refreshNames)
                    {
                        // The name of the node
                        childnode.Text = clsLanguage.langStr(595) + " (" +
                            objCurrentRevision.objECAD.Boards[0].nNotes.ToString() + ")";
                        childnode.ToolTipText = clsLanguage.langStr(595) + " (" +
                            objCurrentRevision.objECAD.Boards[0].nNotes.ToString() + ")";
                    }
                }
                else
                {
                    // Notes are only filtered in/out
                    if (objCurrentRevision.objECAD.Boards[0].Notes[cpt - 1].IsFilteredOut())
                    {
                        // Set the node image to "all out"
                        childnode.ImageIndex = 36;
                        childnode.SelectedImageIndex = 36;
                    }
                    else
                    {
                        // Set the node image to "all in"
                        childnode.ImageIndex = 35;
                        childnode.SelectedImageIndex = 35;
                    }
                    // A single note is labelled with its Text rather than a name, so long note
                    // text becomes a long node label and tooltip.
                    if (refreshNames)
                        // Set the node name to the note text
                        if (childnode.Text != objCurrentRevision.objECAD.Boards[0].Notes[cpt - 1].Text)
                        {
                            childnode.Text = objCurrentRevision.objECAD.Boards[0].Notes[cpt - 1].Text;
                            childnode.ToolTipText = objCurrentRevision.objECAD.Boards[0].Notes[cpt - 1].Text;
                        }
                }
            }
            catch (System.Exception Ex)
            {
                MessageBox.Show(Ex.Message);
                
            }
        }

        /// <summary>
        /// Parses a node tag of the form "rev,node,cpt,inst" or "rev,node,cpt,inst,extr" into the
        /// ref parameters and returns true on success. For example, "2,LY,0,0" gives rev 2, node
        /// "LY", cpt 0 and inst 0, and leaves extr as the caller passed it. A tag with fewer than
        /// four parts, or with a non-numeric field, shows a message and returns false. Fields
        /// parsed before the failing one keep their new values.
        /// </summary>
        private bool GetInfoFromTag(string TagIn, ref int rev, ref string node, ref int cpt, ref int inst, ref int extr)
        {
            // Get information from tagged string
            try
            {
                // Cast the tag string into an array of strings
                string[] TagStrings = TagIn.Split(new char[1] { ',' });
                // Extract info from the strings
                rev = System.Convert.ToInt32(TagStrings[0]);
                // extr is only written for a five-part tag. A four-part tag leaves the caller's
                // value in place, so callers should set extr beforehand
                // (DisplayTreeViewContextMenu starts it at 0). The fifth part is read before the
                // others, so a tag whose fifth part is bad fails before node, cpt and inst are
                // set.
                if (TagStrings.Length == 5)
                {
                    extr = System.Convert.ToInt32(TagStrings[4]);
                }
                node = TagStrings[1];
                cpt = System.Convert.ToInt32(TagStrings[2]);
                inst = System.Convert.ToInt32(TagStrings[3]);
                return true;
            }
            catch
            {
                // A null TagIn also ends up here, because calling Split on null throws.
                // DisplayTreeViewContextMenu passes Convert.ToString of the tag, which turns a
                // null Tag into an empty string, and that string fails on the rev parse instead.
                MessageBox.Show("Error getting info from tag " + TagIn);
                return false;
            }
        }

        /// <summary>
        /// Replaces the model's selection with the given tree nodes, in list order, using the same
        /// tag layout as GetInfoFromTag. It returns true once every node has been handled, and
        /// false after showing a message if any tag cannot be parsed. The list is untyped, so an
        /// entry that is not a TreeNode also causes a failure, at the cast in the foreach.
        /// </summary>
        private bool AddNodesToSelectedItems(ArrayList nodes)
        {
            // Loop through the nodes listed in nodes and add them using the tags to the selected items
            try
            {
                int rev = 0;
                string node = "";
                int cpt = 0;
                int inst = 0;
                int extr = 0;
                // The old selection is cleared before the loop. After a failure the model
                // therefore holds only the nodes added before the bad one, not the earlier
                // selection.
                objRevisions.ClearSelectedItems();
                foreach (TreeNode treeNode in nodes)
                {
                    // Add node if a tag exists
                    if (treeNode.Tag != null)
                    {
                        // Nodes without a Tag, such as purely visual nodes, are skipped and never
                        // reach the selection. The tag is split on commas, so a node field that
                        // itself contains a comma would shift every later field.
                        string[] TagStrings = treeNode.Tag.ToString().Split(new char[1] { ',' });
                        rev = System.Convert.ToInt32(TagStrings[0]);
                        node = TagStrings[1];
                        cpt = System.Convert.ToInt32(TagStrings[2]);
                        inst = System.Convert.ToInt32(TagStrings[3]);
                        if (TagStrings.Length == 5)
                        {
                            extr = System.Convert.ToInt32(TagStrings[4]);
                        }
                        // Each node becomes one selected item with its revision, node type,
                        // component index, instance index and extrusion index.
                        // DisplayTreeViewContextMenu later reads the selection's counts and items
                        // to decide which menu entries apply.
                        objRevisions.AddSelectedItem(rev, node, cpt, inst, extr);
                    }
                }
                return true;
            }
            catch (System.Exception Ex)
            {
                // Ex.ToString() puts the full exception text, including the stack trace, in the
                // message box.
                MessageBox.Show("Error in AddNodesToSelectedItems " + Ex.ToString());
                return false;
            }
        }
        #region Context menu

        /// <summary>
        /// The control holds two tree views and shows one of them at a time. The menu is prepared
        /// for whichever one is visible: tvECADFiltered is used whenever tvECAD is hidden.
        /// </summary>
        private void contextMenuStrip1_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (tvECAD.Visible)
            {
                DisplayTreeViewContextMenu(tvECAD, e);
            }
            else
            {
                DisplayTreeViewContextMenu(tvECADFiltered, e);
            }
        }

        /// <summary>
        /// Prepares every menu entry just before the context menu appears. It works in this order:
        /// visibility by application type and display mode, then filter-in and filter-out
        /// enablement from the selection's filtered counts, then a multiple-selection or
        /// single-selection branch. The single-selection branch reads the selected node's tag and
        /// switches on its node type. Menu items keep their Visible, Enabled and Text values
        /// between openings, so every path has to set anything it relies on.
        /// </summary>
        private void DisplayTreeViewContextMenu(TreeView visibleTreeView, System.ComponentModel.CancelEventArgs e)
        {
            int iRev = 0;
            string sNode = "";
            int iCpt = 0;
            int iInst = 0;
            int iExtr = 0;
            
            // If no tree view is passed, nothing is set and the menu is not cancelled, so it opens
            // with whatever state it had last time.
            if (visibleTreeView != null)
            {
                // Without a selected node, e.Cancel is set in the else branch so that
                // right-clicking empty space shows no menu at all.
                if (visibleTreeView.SelectedNode != null)
                {
                    // hide build menu items for IDX application types
                    if (clsOptions.Instance.AppType == clsOptions.eAppType.AT_IDXbasic ||
                        clsOptions.Instance.AppType == clsOptions.eAppType.AT_IDX3D)
                    {
                        // For the two IDX application types the build entry and its separator are
                        // hidden. The single-selection branch below can make them visible again.
                        mnuBuildinCAD.Visible = false;
                        toolStripSeparator2.Visible = false;
                    }
                    else
                    {
                        // selection based on "server"
                        if (lDisplayMode == clsECADRevisions.DisplayMode.MACAD)
                        {
                            // Select for MCAD derived
                            mnuBuildinCAD.Text = clsLanguage.langStr(1026);
                            // In the MACAD display mode the build entry gets a different localized
                            // text, and the filtering and association entries, with their
                            // separators, are hidden.
                            mnuFilterIn.Visible = false;
                            mnuFilterOut.Visible = false;
                            toolStripSeparator1.Visible = false;
                            mnuAssociate.Visible = false;
                            mnuDisassociate.Visible = false;
                            toolStripSeparator5.Visible = false;
                        }
                        else
                        {
                            // otherwise in IDX client
                            mnuBuildinCAD.Text = clsLanguage.langStr(631) + "...";
                            // In the other display mode the filter entries are shown only when
                            // revisions are not shown, while the associate and disassociate
                            // entries are always shown.
                            mnuFilterIn.Visible = !lShowRevisions;
                            mnuFilterOut.Visible = !lShowRevisions;
                            toolStripSeparator1.Visible = !lShowRevisions;
                            mnuAssociate.Visible = true;
                            mnuDisassociate.Visible = true;

                            toolStripSeparator5.Visible = true;
                        }
                    }
                    // Filter enablement compares the number of selected entities with the number
                    // of those that are filtered out. With 3 selected and 0 filtered, only
                    // filter-out is offered. With 3 of 3 filtered, only filter-in is offered. With
                    // 1 of 3 filtered, both are offered. Many single-selection cases below
                    // overwrite these states, and others keep them.
                    int nSelectedEntities = objRevisions.nSelectedEntities();
                    int nFilteredSelectedEntities = objRevisions.nFilteredSelectedEntities();
                    // An empty selection gives 0 filtered entities and so lands here, which
                    // enables filter-out.
                    if (nFilteredSelectedEntities == 0)
                    {
                        mnuFilterOut.Enabled = true;
                        mnuFilterIn.Enabled = false;
                    }
                    else if (nFilteredSelectedEntities == nSelectedEntities)
                    {
                        mnuFilterOut.Enabled = false;
                        mnuFilterIn.Enabled = true;
                    }
                    else
                    {
                        mnuFilterOut.Enabled = true;
                        mnuFilterIn.Enabled = true;
                    }
                    // More than one selected item switches to the multiple-selection rules. The
                    // focused node's tag is still parsed, but only to choose the filter texts.
                    if (objRevisions.nSelectedItems > 1)
                    {
                        // Multiple selection - filtering out and filtering in
                        GetInfoFromTag(Convert.ToString(visibleTreeView.SelectedNode.Tag), ref iRev, ref sNode, ref iCpt, ref iInst, ref iExtr);

                        // A layer tag swaps in layer-specific filter texts, with one pair for the
                        // layer group node (cpt 0) and another for single layers. Every other node
                        // type gets the generic pair.
                        if (sNode == "LY")
                        {
                            if (iCpt == 0)
                            {
                                mnuFilterOut.Text = clsLanguage.langStr(1562);
                                mnuFilterIn.Text = clsLanguage.langStr(1563);
                            }
                            else
                            {
                                mnuFilterOut.Text = clsLanguage.langStr(1564);
                                mnuFilterIn.Text = clsLanguage.langStr(1565);
                            }
                        }
                        else
                        {
                            mnuFilterOut.Text = clsLanguage.langStr(950);
                            mnuFilterIn.Text = clsLanguage.langStr(951);
                        }
                        // Revision actions, animation and association are all disabled for a
                        // multiple selection, whatever the selected items are.
                        mnuAcceptChange.Enabled = false;
                        mnuRejectChange.Enabled = false;
                        mnuAnimate.Enabled = false;
                        mnuUndoChange.Enabled = false;
                        mnuAssociate.Enabled = false;
                        // Multiple selection - zoom selection and properties
                        mnuZoomSelection.Enabled = true;
                        mnuProperties.Enabled = true;
                        // Build and disassociate are only evaluated when lDisplayMode equals 1. In
                        // any other mode both stay disabled.
                        if (lDisplayMode == 1)
                        {
                            // Build is enabled only when every selected item is a component or the
                            // board. For example, 2 components plus 1 board out of 3 items enables
                            // it, and adding any other type disables it.
                            if ((objRevisions.nSelectedItemsOfType(clsECADRevisions.strCOMPONENTS)
                                + objRevisions.nSelectedItemsOfType(clsECADRevisions.strBOARD)) == objRevisions.nSelectedItems)
                            {
                                mnuBuildinCAD.Enabled = true;
                            }
                            else
                            {
                                mnuBuildinCAD.Enabled = false;
                            }
                            // Disassociate starts disabled. The loop runs only when the whole
                            // selection consists of components, and turns the entry back on at the
                            // first one whose build status is BS_BUILT.
                            mnuDisassociate.Enabled = false;
                            // Need to ensure that the item has associations before enabling disassociate
                            if (objRevisions.nSelectedItemsOfType(clsECADRevisions.strCOMPONENTS) == objRevisions.nSelectedItems)
                            {
                                // Each selected item's cptID is treated as 1-based and read from
                                // the latest revision's first board, so cptID 4 reads
                                // Components[3]. The loop stops at the first built component
                                // found.
                                for (int cc = 0; cc <= (objRevisions.nSelectedItems - 1); cc++)
                                {
                                    if (objRevisions.latest.objECAD.Boards[0].Components[objRevisions.selectedItems[cc].cptID - 1].Buildstatus
                                        == clsBaseComponent.enmBuildStatus.BS_BUILT)
                                    {
                                        //If any selected items are associated then enabled disassociate again
                                        mnuDisassociate.Enabled = true;
                                        break;
                                    }
                                }
                            }
                        }
                        else
                        {
                            // Outside display mode 1, a multiple selection never offers build or
                            // disassociate.
                            mnuBuildinCAD.Enabled = false;
                            mnuDisassociate.Enabled = false;
                        }
                    }
                    else
                    {
                        // Single selection with context menu operations - reject/accept, animate and properties
                        GetInfoFromTag(Convert.ToString(visibleTreeView.SelectedNode.Tag), ref iRev, ref sNode, ref iCpt, ref iInst, ref iExtr);

                        // With a single revision, or when revisions are hidden, the revision
                        // entries and their separators are hidden. Build and its separator are
                        // made visible.
                        if ((objRevisions.nRevisions == 1 | (lShowRevisions == false)))
                        {
                            // Lose menu line for revisions on Original only
                            mnuAnimate.Visible = false;
                            mnuAcceptChange.Visible = false;
                            mnuRejectChange.Visible = false;
                            mnuUndoChange.Visible = false;
                            toolStripSeparator3.Visible = false;
                            toolStripSeparator4.Visible = false;

                            // This overrides the build visibility chosen above by application type
                            // and display mode, whenever this branch is taken.
                            mnuBuildinCAD.Visible = true;
                            toolStripSeparator2.Visible = true;
                        }
                        else
                        {
                            // Set menu line for revisions back on
                            mnuAcceptChange.Visible = true;
                            mnuRejectChange.Visible = true;
                            mnuUndoChange.Visible = true;

                            toolStripSeparator3.Visible = true;
                            mnuBuildinCAD.Visible = false;
                            toolStripSeparator2.Visible = false;

                            // When revisions are shown, accept, reject and undo are visible and
                            // build is hidden. The animate entry and its separator are hidden when
                            // the EDMDAnimate option is on and shown when it is off.
                            if (clsOptions.Instance.EDMDAnimate)
                            {
                                mnuAnimate.Visible = false;
                                toolStripSeparator4.Visible = false;
                            }
                            else
                            {
                                mnuAnimate.Visible = true;
                                toolStripSeparator4.Visible = true;
                            }
                        }
                        
                        // Animate and edit-reference-designator start disabled for every node
                        // type. Only the revisions case re-enables animate, and only the
                        // components case re-enables edit-reference-designator.
                        mnuAnimate.Enabled = false;
                        mnuEditRefDesignator.Enabled = false;

                        // sNode is the second field of the selected node's tag and picks the rules
                        // for each kind of node. Some of these cases set the filter entries
                        // themselves, while others keep the states chosen from the filtered counts
                        // above.
                        switch (sNode)
                        {
                            // For this node type only Properties is offered. The accept, reject
                            // and undo states are only written when revisions are shown, because
                            // they are hidden otherwise.
                            case clsECADRevisions.strIDF:
                                {
                                    // No context menu options available
                                    mnuFilterOut.Enabled = false;
                                    mnuFilterIn.Enabled = false;
                                    mnuZoomSelection.Enabled = false;
                                    mnuBuildinCAD.Enabled = false;
                                    mnuProperties.Enabled = true;
                                    mnuAssociate.Enabled = false;
                                    mnuDisassociate.Enabled = false;
                                    if (lShowRevisions)
                                    {
                                        mnuAcceptChange.Enabled = false;
                                        mnuRejectChange.Enabled = false;
                                        mnuUndoChange.Enabled = false;
                                    }
                                    break;
                                }
                            // Layer nodes keep the filter states from the filtered counts and get
                            // their own filter texts. Those texts are left alone by the generic
                            // text reset after the switch. Zoom, build and association are never
                            // offered for layers.
                            case clsECADRevisions.strLAYERS:
                                {
                                    if (iCpt == 0)
                                    {
                                        mnuFilterOut.Text = clsLanguage.langStr(1562);
                                        mnuFilterIn.Text = clsLanguage.langStr(1563);
                                    }
                                    else
                                    {
                                        mnuFilterOut.Text = clsLanguage.langStr(1564);
                                        mnuFilterIn.Text = clsLanguage.langStr(1565);
                                    }

                                    mnuZoomSelection.Enabled = false;
                                    mnuBuildinCAD.Enabled = false;
                                    mnuProperties.Enabled = true;
                                    mnuAssociate.Enabled = false;
                                    mnuDisassociate.Enabled = false;
                                    if (lShowRevisions)
                                    {
                                        mnuAcceptChange.Enabled = false;
                                        mnuRejectChange.Enabled = false;
                                        mnuUndoChange.Enabled = false;
                                    }
                                    break;
                                }
                            // A revision node offers Properties and revision handling, but no
                            // filtering, zoom, build or association.
                            case clsECADRevisions.strREVISIONS:
                                {

                                    // Revision context menu
                                    mnuFilterOut.Enabled = false;
                                    mnuFilterIn.Enabled = false;
                                    mnuZoomSelection.Enabled = false;
                                    mnuProperties.Enabled = true;
                                    mnuBuildinCAD.Enabled = false;
                                    mnuAssociate.Enabled = false;
                                    mnuDisassociate.Enabled = false;

                                    if (lShowRevisions)
                                    {
                                        // A tag with rev 1 or 2 gets the alternative accept and
                                        // reject texts, and undo and animate stay disabled. From
                                        // rev 3 on, animate is enabled and Revisions[iRev - 2]
                                        // decides undo: rev 3 reads Revisions[1].
                                        if (iRev < 3)
                                        {
                                            // Only one revision - original - so remove animation and undo options
                                            mnuAnimate.Enabled = false;
                                            mnuUndoChange.Enabled = false;
                                            mnuAcceptChange.Text = clsLanguage.langStr(1359);
                                            mnuRejectChange.Text = clsLanguage.langStr(1368);


                                        }
                                        else
                                        {
                                            // Add animation
                                            mnuAnimate.Enabled = true;
                                            mnuAcceptChange.Text = clsLanguage.langStr(1317);
                                            mnuRejectChange.Text = clsLanguage.langStr(1318);

                                            // With multiple items, accept/reject and undo depends upon the revision
                                            if ((objRevisions.Revisions[iRev - 2].GetRevisionStatus(clsOptions.Instance.UseNewIDX3Project) == clsRevision.RevisionStatus.revnone) || (objRevisions.Revisions[iRev - 2].synchronised == true))
                                            {
                                                // Undo is disabled when the revision reports status
                                                // revnone or is marked synchronised. Otherwise it is
                                                // enabled only if objRevisions reports no proposed
                                                // MCAD changes at all.
                                                mnuUndoChange.Enabled = false;
                                            }
                                            else
                                            {
                                                if (objRevisions.AnyProposedMCADChanges())
                                                {
                                                    mnuUndoChange.Enabled = false;
                                                }
                                                else
                                                {
                                                    mnuUndoChange.Enabled = true;
                                                }
                                            }
                                        }
                                        // Accept and reject are enabled for every revision node,
                                        // whatever its rev, before SetMenuForRevision gets its
                                        // turn.
                                        mnuAcceptChange.Enabled = true;
                                        mnuRejectChange.Enabled = true;

                                        // On this path SetMenuForRevision is called here and again
                                        // after the switch with the same arguments.
                                        SetMenuForRevision(objRevisions, iRev);
                                    }
                                    break;
                                }
                            // Board and board-outline nodes share these rules. Properties and zoom
                            // are always offered, and association never is.
                            case clsECADRevisions.strBOARD_OUTLINES:
                            case clsECADRevisions.strBOARD:
                                {
                                    mnuProperties.Enabled = true;

                                    mnuZoomSelection.Enabled = true;
                                    mnuAssociate.Enabled = false;
                                    mnuDisassociate.Enabled = false;
                                    if (lShowRevisions)
                                    {
                                        // With revisions shown and rev above 1, the status of the
                                        // first board's first instance in Revisions[iRev - 2]
                                        // decides: rev 2 reads Revisions[0]. Added or deleted
                                        // enables only undo. Any other status enables accept and
                                        // reject but not undo.
                                        if (iRev > 1)
                                        {
                                            switch (objRevisions.Revisions[iRev - 2].objECAD.Boards[0].Instances[0].Status)
                                            {
                                                case clsInstance.RevisionStatus.revAdded:
                                                    {
                                                        mnuAcceptChange.Enabled = false;
                                                        mnuRejectChange.Enabled = false;
                                                        mnuUndoChange.Enabled = true;
                                                        break;
                                                    }
                                                case clsInstance.RevisionStatus.revDeleted:
                                                    {
                                                        mnuAcceptChange.Enabled = false;
                                                        mnuRejectChange.Enabled = false;
                                                        mnuUndoChange.Enabled = true;
                                                        break;
                                                    }
                                                default:
                                                    {
                                                        mnuAcceptChange.Enabled = true;
                                                        mnuRejectChange.Enabled = true;
                                                        mnuUndoChange.Enabled = false;
                                                        break;

                                                    }
                                            }

                                        }
                                        else
                                        {
                                            // For rev 0 or 1, and whenever revisions are hidden,
                                            // none of the three revision actions is enabled.
                                            mnuAcceptChange.Enabled = false;
                                            mnuRejectChange.Enabled = false;
                                            mnuUndoChange.Enabled = false;
                                        }
                                    }
                                    else
                                    {
                                        mnuAcceptChange.Enabled = false;
                                        mnuRejectChange.Enabled = false;
                                        mnuUndoChange.Enabled = false;
                                    }

                                    // The top board node (cpt 0) offers build and never filtering.
                                    // Nodes below it never offer build, and their filter entries
                                    // depend on the extrusion index in the fifth tag field.
                                    if (iCpt == 0)
                                    {
                                        // Base node - no filtering out
                                        mnuFilterOut.Enabled = false;
                                        mnuFilterIn.Enabled = false;
                                        mnuBuildinCAD.Enabled = true;
                                    }
                                    else
                                    {
                                        mnuBuildinCAD.Enabled = false;

                                        // An extrusion index of 1 disables both filter entries, so
                                        // Extrusions[0] is never checked for its filter state
                                        // here.
                                        if (iExtr == 1)
                                        {
                                            mnuFilterOut.Enabled = false;
                                            mnuFilterIn.Enabled = false;
                                        }
                                        else
                                        {
                                            // The "Simple" node is recognised by comparing its
                                            // displayed text with localized string 939. This only
                                            // works while the tree labels that node with the same
                                            // string.
                                            if (clsLanguage.langStr(939).Equals(visibleTreeView.SelectedNode.Text))
                                            {
                                                // "Simple" is selected
                                                mnuFilterOut.Enabled = false;
                                                mnuFilterIn.Enabled = false;
                                            }
                                            else
                                            {
                                                // For rev 0 or 1 the extrusion is read from the
                                                // latest revision, and otherwise from Revisions[iRev
                                                // - 2]. Extrusion index 3 reads Extrusions[2]. The
                                                // two filter entries are exclusive: a filtered-out
                                                // extrusion offers only filter-in, and any other
                                                // offers only filter-out.
                                                if (iRev < 2)
                                                {
                                                    // Based on latest or Original - same for both
                                                    if (objRevisions.latest.objECAD.Boards[0].Shape.Extrusions[iExtr - 1].IsFilteredOut())
                                                    {
                                                        mnuFilterOut.Enabled = false;
                                                        mnuFilterIn.Enabled = true;
                                                    }
                                                    else
                                                    {
                                                        mnuFilterOut.Enabled = true;
                                                        mnuFilterIn.Enabled = false;
                                                    }
                                                }
                                                else
                                                {
                                                    if (objRevisions.Revisions[iRev - 2].objECAD.Boards[0].Shape.Extrusions[iExtr - 1].IsFilteredOut())
                                                    {
                                                        mnuFilterOut.Enabled = false;
                                                        mnuFilterIn.Enabled = true;
                                                    }
                                                    else
                                                    {
                                                        mnuFilterOut.Enabled = true;
                                                        mnuFilterIn.Enabled = false;
                                                    }
                                                }
                                            }
                                        }

                                    }
                                    break;
                                }
                            // Hole nodes hand the first board's hole collection and the cpt index
                            // to SetMenuForHoles. In revision view the collection comes from
                            // Revisions[iRev - 2], so the tag's rev must be at least 2. Otherwise
                            // it comes from the latest revision.
                            case clsECADRevisions.strNONPLATEDHOLES:
                                {
                                    if (lShowRevisions)
                                    {
                                        SetMenuForHoles(objRevisions.Revisions[iRev - 2].objECAD.Boards[0].NonPlatedHoles, iCpt);
                                    }
                                    else
                                    {
                                        SetMenuForHoles(objRevisions.latest.objECAD.Boards[0].NonPlatedHoles, iCpt);
                                    }
                                    break;
                                }
                            case clsECADRevisions.strPLATEDHOLES:
                                {
                                    if (lShowRevisions)
                                    {
                                        SetMenuForHoles(objRevisions.Revisions[iRev - 2].objECAD.Boards[0].PlatedHoles, iCpt);
                                    }
                                    else
                                    {
                                        SetMenuForHoles(objRevisions.latest.objECAD.Boards[0].PlatedHoles, iCpt);
                                    }
                                    break;
                                }
                            // Components have three levels: cpt 0 is the group of all board
                            // instances, inst 0 is a component, and any other inst is a single
                            // placed instance. Undo is never offered for components.
                            case clsECADRevisions.strCOMPONENTS:
                                {
                                    mnuUndoChange.Enabled = false;
                                    // With revisions shown, a status of added or deleted disables
                                    // accept and reject at the group and component levels. For a
                                    // single instance, accept and reject are enabled only when its
                                    // status is revNone. When revisions are hidden these entries
                                    // are left as they are, since they are hidden anyway.
                                    if (lShowRevisions)
                                    {
                                        if (iCpt == 0)
                                        {
                                            // Board Instances
                                            switch (objRevisions.Revisions[iRev - 2].AreAllComponentsAccepted())
                                            {
                                                case clsInstance.RevisionStatus.revAdded:
                                                    {
                                                        mnuAcceptChange.Enabled = false;
                                                        mnuRejectChange.Enabled = false;
                                                        break;
                                                    }
                                                case clsInstance.RevisionStatus.revDeleted:
                                                    {
                                                        mnuAcceptChange.Enabled = false;
                                                        mnuRejectChange.Enabled = false;
                                                        break;
                                                    }
                                                default:
                                                    {
                                                        mnuAcceptChange.Enabled = true;
                                                        mnuRejectChange.Enabled = true;
                                                        break;
                                                    }
                                            }
                                        }
                                        else
                                        {
                                            // At component level the aggregate status comes from
                                            // AreAllInstancesAccepted on Components[iCpt - 1] of
                                            // the tagged revision.
                                            if (iInst == 0)
                                            {
                                                // Component Instances
                                                switch (objRevisions.Revisions[iRev - 2].objECAD.Boards[0].Components[iCpt - 1].AreAllInstancesAccepted())
                                                {
                                                    case clsInstance.RevisionStatus.revAdded:
                                                        {
                                                            mnuAcceptChange.Enabled = false;
                                                            mnuRejectChange.Enabled = false;
                                                            break;
                                                        }
                                                    case clsInstance.RevisionStatus.revDeleted:
                                                        {
                                                            mnuAcceptChange.Enabled = false;
                                                            mnuRejectChange.Enabled = false;
                                                            break;
                                                        }
                                                    default:
                                                        {
                                                            mnuAcceptChange.Enabled = true;
                                                            mnuRejectChange.Enabled = true;
                                                            break;
                                                        }
                                                }
                                            }
                                            else
                                            {
                                                // Component Instances - single
                                                if (objRevisions.Revisions[iRev - 2].objECAD.Boards[0].Components[iCpt - 1].Instances[iInst - 1].Status ==
                                                    clsInstance.RevisionStatus.revNone)
                                                {
                                                    // A single instance is read as Instances[iInst - 1]
                                                    // of Components[iCpt - 1], so a tag with cpt 2 and
                                                    // inst 3 reads Components[1].Instances[2].
                                                    mnuAcceptChange.Enabled = true;
                                                    mnuRejectChange.Enabled = true;
                                                }
                                                else
                                                {
                                                    mnuAcceptChange.Enabled = false;
                                                    mnuRejectChange.Enabled = false;

                                                }
                                            }
                                        }
                                    }

                                    // The component group node offers Properties and
                                    // reference-designator editing, but no zoom, build or
                                    // association.
                                    if (iCpt == 0)
                                    {
                                        // Board instances
                                        mnuZoomSelection.Enabled = false;
                                        mnuProperties.Enabled = true;
                                        mnuBuildinCAD.Enabled = false;
                                        mnuAssociate.Enabled = false;
                                        mnuDisassociate.Enabled = false;
                                        mnuEditRefDesignator.Enabled = true;
                                    }
                                    else
                                    {
                                        // A component node offers build, associate and
                                        // reference-designator editing. Zoom is offered only when
                                        // lShowninCW is set.
                                        if (iInst == 0)
                                        {
                                            // One level down from base node - no filtering out
                                            if (lShowninCW)
                                            {
                                                mnuZoomSelection.Enabled = true;
                                            }
                                            else
                                            {
                                                mnuZoomSelection.Enabled = false;
                                            }
                                            mnuBuildinCAD.Enabled = true;
                                            mnuAssociate.Enabled = true;
                                            mnuEditRefDesignator.Enabled = true;
                                            // These guards return from the whole method, so
                                            // Properties, the filter text reset and the closing
                                            // SetMenuForRevision call are skipped. Disassociate
                                            // keeps whatever state it already had.
                                            if (objRevisions.latest.objECAD.Boards[0].Components == null)
                                            {
                                                return;
                                            }
                                            else
                                            {
                                                // iCpt is 1-based against the latest revision's
                                                // component array. With 4 components, cpt 4 reads
                                                // Components[3] and cpt 5 returns early.
                                                if (iCpt > objRevisions.latest.objECAD.Boards[0].Components.Length)
                                                {
                                                    return;
                                                }
                                            }

                                            // Associate stays enabled in both cases. Disassociate
                                            // is offered only when the component's build status is
                                            // anything other than BS_NOTBUILT.
                                            if (objRevisions.latest.objECAD.Boards[0].Components[iCpt - 1].Buildstatus ==
                                                clsBaseComponent.enmBuildStatus.BS_NOTBUILT)
                                            {
                                                mnuDisassociate.Enabled = false;
                                                mnuAssociate.Enabled = true;
                                            }
                                            else
                                            {
                                                mnuDisassociate.Enabled = true;
                                                mnuAssociate.Enabled = true;
                                            }
                                        }
                                        else
                                        {
                                            // A single instance always offers zoom and never
                                            // offers association. It offers build only in the
                                            // MACAD display mode.
                                            mnuZoomSelection.Enabled = true;
                                            if (lDisplayMode == clsECADRevisions.DisplayMode.MACAD)
                                            {
                                                mnuBuildinCAD.Enabled = true;
                                            }
                                            else
                                            {
                                                mnuBuildinCAD.Enabled = false;
                                            }
                                            mnuAssociate.Enabled = false;
                                            mnuDisassociate.Enabled = false;
                                        }
                                        mnuProperties.Enabled = true;
                                    }
                                    break;
                                }
                            // Keepout nodes pass the first board's matching collection, together
                            // with rev and cpt, to SetMenuForKeepout. As with holes, revision view
                            // reads Revisions[iRev - 2] and so needs a rev of at least 2.
                            case clsECADRevisions.strCOMPONENT_KEEPOUTS:
                                {
                                    if (lShowRevisions)
                                    {
                                        SetMenuForKeepout(objRevisions.Revisions[iRev - 2].objECAD.Boards[0].CompKeepOuts, iRev, iCpt);
                                    }
                                    else
                                    {
                                        SetMenuForKeepout(objRevisions.latest.objECAD.Boards[0].CompKeepOuts, iRev, iCpt);
                                    }
                                    break;
                                }
                            case clsECADRevisions.strROUTE_KEEPOUTS:
                                {
                                    if (lShowRevisions)
                                    {
                                        SetMenuForKeepout(objRevisions.Revisions[iRev - 2].objECAD.Boards[0].RouteKeepOuts, iRev, iCpt);
                                    }
                                    else
                                    {
                                        SetMenuForKeepout(objRevisions.latest.objECAD.Boards[0].RouteKeepOuts, iRev, iCpt);
                                    }
                                    break;
                                }
                            case clsECADRevisions.strVIA_KEEPOUTS:
                                {
                                    if (lShowRevisions)
                                    {
                                        SetMenuForKeepout(objRevisions.Revisions[iRev - 2].objECAD.Boards[0].ViaKeepOuts, iRev, iCpt);
                                    }
                                    else
                                    {
                                        SetMenuForKeepout(objRevisions.latest.objECAD.Boards[0].ViaKeepOuts, iRev, iCpt);
                                    }
                                    break;
                                }
                            case clsECADRevisions.strTRACE_KEEPOUTS:
                                {
                                    if (lShowRevisions)
                                    {
                                        SetMenuForKeepout(objRevisions.Revisions[iRev - 2].objECAD.Boards[0].TraceKeepOuts, iRev, iCpt);
                                    }
                                    else
                                    {
                                        SetMenuForKeepout(objRevisions.latest.objECAD.Boards[0].TraceKeepOuts, iRev, iCpt);
                                    }
                                    break;
                                }
                            case clsECADRevisions.strTESTPOINT_KEEPOUTS:
                                {
                                    if (lShowRevisions)
                                    {
                                        SetMenuForKeepout(objRevisions.Revisions[iRev - 2].objECAD.Boards[0].TestPKeepOuts, iRev, iCpt);
                                    }
                                    else
                                    {
                                        SetMenuForKeepout(objRevisions.latest.objECAD.Boards[0].TestPKeepOuts, iRev, iCpt);
                                    }
                                    break;
                                }
                            case clsECADRevisions.strSILKSCREEN_KEEPOUTS:
                                {
                                    if (lShowRevisions)
                                    {
                                        SetMenuForKeepout(objRevisions.Revisions[iRev - 2].objECAD.Boards[0].SilkKeepOuts, iRev, iCpt);
                                    }
                                    else
                                    {
                                        SetMenuForKeepout(objRevisions.latest.objECAD.Boards[0].SilkKeepOuts, iRev, iCpt);
                                    }
                                    break;
                                }
                            case clsECADRevisions.strHOLE_KEEPOUTS:
                                {
                                    if (lShowRevisions)
                                    {
                                        SetMenuForKeepout(objRevisions.Revisions[iRev - 2].objECAD.Boards[0].HoleKeepOuts, iRev, iCpt);
                                    }
                                    else
                                    {
                                        SetMenuForKeepout(objRevisions.latest.objECAD.Boards[0].HoleKeepOuts, iRev, iCpt);
                                    }
                                    break;
                                }
                            // Keep-in areas, component groups and other outlines use the same
                            // helper and the same revision-or-latest choice as the keepout cases.
                            case clsECADRevisions.strCOMPONENT_KEEPINS:
                                {
                                    if (lShowRevisions)
                                    {
                                        SetMenuForKeepout(objRevisions.Revisions[iRev - 2].objECAD.Boards[0].CompKeepIns, iRev, iCpt);
                                    }
                                    else
                                    {
                                        SetMenuForKeepout(objRevisions.latest.objECAD.Boards[0].CompKeepIns, iRev, iCpt);
                                    }
                                    break;
                                }
                            case clsECADRevisions.strROUTE_KEEPINS:
                                {
                                    if (lShowRevisions)
                                    {
                                        SetMenuForKeepout(objRevisions.Revisions[iRev - 2].objECAD.Boards[0].RouteKeepIns, iRev, iCpt);
                                    }
                                    else
                                    {
                                        SetMenuForKeepout(objRevisions.latest.objECAD.Boards[0].RouteKeepIns, iRev, iCpt);
                                    }
                                    break;
                                }
                            case clsECADRevisions.strCOMPONENT_GROUPS:
                                {
                                    if (lShowRevisions)
                                    {
                                        SetMenuForKeepout(objRevisions.Revisions[iRev - 2].objECAD.Boards[0].CompGroups, iRev, iCpt);
                                    }
                                    else
                                    {
                                        SetMenuForKeepout(objRevisions.latest.objECAD.Boards[0].CompGroups, iRev, iCpt);
                                    }
                                    break;
                                }
                            case clsECADRevisions.strOTHEROUTLINES:
                                {
                                    if (lShowRevisions)
                                    {
                                        SetMenuForKeepout(objRevisions.Revisions[iRev - 2].objECAD.Boards[0].OtherOutlines, iRev, iCpt);
                                    }
                                    else
                                    {
                                        SetMenuForKeepout(objRevisions.latest.objECAD.Boards[0].OtherOutlines, iRev, iCpt);
                                    }
                                    break;
                                }
                            // Traces offer no revision or association actions and never offer
                            // build. Their filter entries keep the states chosen from the
                            // selection's filtered counts.
                            case clsECADRevisions.strTRACES:
                                {
                                    // No revision operations
                                    mnuAcceptChange.Enabled = false;
                                    mnuRejectChange.Enabled = false;
                                    mnuAnimate.Enabled = false;
                                    mnuUndoChange.Enabled = false;
                                    mnuAssociate.Enabled = false;
                                    mnuDisassociate.Enabled = false;

                                    // Zoom is disabled on the group node (cpt 0). On a single item
                                    // it is offered only when lShowninCW is set.
                                    if (iCpt == 0)
                                    {
                                        // No zoom at top level
                                        mnuZoomSelection.Enabled = false;
                                    }
                                    else
                                    {
                                        if (lShowninCW)
                                        {
                                            mnuZoomSelection.Enabled = true;
                                        }
                                        else
                                        {
                                            mnuZoomSelection.Enabled = false;
                                        }
                                    }

                                    mnuProperties.Enabled = true;
                                    mnuBuildinCAD.Enabled = false;
                                    break;
                                }
                            // Pads follow exactly the same rules as traces: zoom only below the
                            // group node and only when lShowninCW is set.
                            case clsECADRevisions.strPADS:
                                {
                                    // No revision operations
                                    mnuAcceptChange.Enabled = false;
                                    mnuRejectChange.Enabled = false;
                                    mnuAnimate.Enabled = false;
                                    mnuUndoChange.Enabled = false;
                                    mnuAssociate.Enabled = false;
                                    mnuDisassociate.Enabled = false;

                                    if (iCpt == 0)
                                    {
                                        // No zoom at top level
                                        mnuZoomSelection.Enabled = false;
                                    }
                                    else
                                    {
                                        if (lShowninCW)
                                        {
                                            mnuZoomSelection.Enabled = true;
                                        }
                                        else
                                        {
                                            mnuZoomSelection.Enabled = false;
                                        }
                                    }

                                    mnuProperties.Enabled = true;
                                    mnuBuildinCAD.Enabled = false;
                                    break;
                                }
                            // Vias get the same rules as traces and pads, with filtering left to
                            // the filtered-count logic.
                            case clsECADRevisions.strVIAS:
                                {
                                    // No revision operations
                                    mnuAcceptChange.Enabled = false;
                                    mnuRejectChange.Enabled = false;
                                    mnuAnimate.Enabled = false;
                                    mnuUndoChange.Enabled = false;
                                    mnuAssociate.Enabled = false;
                                    mnuDisassociate.Enabled = false;

                                    if (iCpt == 0)
                                    {
                                        // No zoom at top level
                                        mnuZoomSelection.Enabled = false;
                                    }
                                    else
                                    {
                                        if (lShowninCW)
                                        {
                                            mnuZoomSelection.Enabled = true;
                                        }
                                        else
                                        {
                                            mnuZoomSelection.Enabled = false;
                                        }
                                    }
                                    mnuProperties.Enabled = true;
                                    mnuBuildinCAD.Enabled = false;
                                    break;
                                }
                            // Filled areas follow the trace rules as well.
                            case clsECADRevisions.strFILLEDAREAS:
                                {
                                    // No revision operations
                                    mnuAcceptChange.Enabled = false;
                                    mnuRejectChange.Enabled = false;
                                    mnuAnimate.Enabled = false;
                                    mnuUndoChange.Enabled = false;
                                    mnuAssociate.Enabled = false;
                                    mnuDisassociate.Enabled = false;

                                    if (iCpt == 0)
                                    {
                                        // No zoom at top level
                                        mnuZoomSelection.Enabled = false;
                                    }
                                    else
                                    {
                                        if (lShowninCW)
                                        {
                                            mnuZoomSelection.Enabled = true;
                                        }
                                        else
                                        {
                                            mnuZoomSelection.Enabled = false;
                                        }
                                    }
                                    mnuProperties.Enabled = true;
                                    mnuBuildinCAD.Enabled = false;
                                    break;
                                }
                            // Notes never offer zoom at any level. Properties is the only entry
                            // they always offer.
                            case clsECADRevisions.strNOTES:
                                {
                                    // No revision operations
                                    mnuAcceptChange.Enabled = false;
                                    mnuRejectChange.Enabled = false;
                                    mnuAnimate.Enabled = false;
                                    mnuUndoChange.Enabled = false;
                                    mnuAssociate.Enabled = false;
                                    mnuDisassociate.Enabled = false;

                                    mnuZoomSelection.Enabled = false;
                                    
                                    mnuProperties.Enabled = true;
                                    mnuBuildinCAD.Enabled = false;
                                    break;
                                }
                            // Any other node type enables filtering, zoom, Properties and build
                            // together, and disables the revision and association entries.
                            default:
                                {
                                    // Show the current state only - no revision operations
                                    mnuAcceptChange.Enabled = false;
                                    mnuRejectChange.Enabled = false;
                                    mnuAnimate.Enabled = false;
                                    mnuUndoChange.Enabled = false;
                                    mnuFilterOut.Enabled = true;
                                    mnuFilterIn.Enabled = true;
                                    mnuZoomSelection.Enabled = true;
                                    mnuProperties.Enabled = true;
                                    mnuBuildinCAD.Enabled = true;
                                    mnuAssociate.Enabled = false;
                                    mnuDisassociate.Enabled = false;
                                    break;
                                }
                        }
                        // Menu text persists between openings, so every node type except layers
                        // restores the generic filter texts that a layer node may have set
                        // earlier.
                        if (sNode != clsECADRevisions.strLAYERS)
                        {
                            mnuFilterOut.Text = clsLanguage.langStr(950);
                            mnuFilterIn.Text = clsLanguage.langStr(951);
                        }
                        // SetMenuForRevision runs after the switch, so whatever it sets for the
                        // tagged revision takes precedence over the states the switch chose.
                        if (lShowRevisions)
                        {
                            SetMenuForRevision(objRevisions, iRev);
                        }
                    }
                }
                else
                {
                    // Cancel the menu coming up at all if a right click is without a TreeView item highlighted
                    e.Cancel = true;
                }
            }
        }
        #endregion Context menu
    }
}
