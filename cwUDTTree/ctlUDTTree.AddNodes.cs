/*
 * Builds the tree-view branches that show one design revision: board shape, layers, holes, traces,
 * pads, vias, filled areas, components, keep-in/keep-out outlines and notes, each as a group node
 * with one child per item. The Refresh*Node helpers fill in each node's text and icons. This code
 * then stores a comma-separated Tag of the form "revision,code,index,subindex" on the node and,
 * for most items, a link back from the data instance to its node. AddRevisionNodes is the entry
 * point and calls AddBoardNodes and the other Add*Node helpers in a fixed order. UpdateHoleNames
 * runs later: it reads the hole group Tags back through GetInfoFromTag and swaps in custom hole
 * names.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TreeViewImages = cwUDTTree.ctlUDTTree.enmImages;

namespace cwUDTTree
{
    public partial class ctlUDTTree : System.Windows.Forms.UserControl
    {

        /// <summary>
        /// Adds every section of one revision under ParentNode. Board-level sections are added
        /// first, then components, then the keep-in/keep-out outline groups, then notes, so
        /// siblings appear in that order. RevNo is written into every Tag so later handlers can
        /// tell which revision a clicked node belongs to.
        /// </summary>
        private void AddRevisionNodes(ref TreeNode ParentNode, ref cwUDTDEF.clsRevision objRevisionIn, int RevNo)
        {
            TreeNode objTreeNode = null;
            TreeNode objKeepoutTreeNode = null;
            TreeNode AnnotationTreeNode = null;
            int lNumSubNodes = 0;
            int lNumArraySubNodes = 0;
            int lNumNotes = 0;
            try
            {
                // Called first so the board shape, layer and hole groups sit above the component
                // and outline groups under the revision node.
                this.AddBoardNodes(ref ParentNode, ref objRevisionIn, RevNo);
                if (ShowComponents)
                {
                    // Only the first board's data is shown; any boards after index 0 are never
                    // read here.
                    if (objRevisionIn.objECAD.nBoards > 0)
                    {
                        lNumSubNodes = objRevisionIn.objECAD.Boards[0].nComponents;
                        // With lDisplayMode 0 the Components group is shown even when it has no
                        // children. Otherwise it needs at least one component; for example, mode 1
                        // with nComponents 0 adds nothing. The single "|" evaluates both sides,
                        // but neither side has side effects.
                        if (lDisplayMode == 0 | lNumSubNodes > 0)
                        {
                            // Make the Components node icon the first object.
                            objTreeNode = new TreeNode();
                            // Indices 0,0 ask the helper for the group header itself rather than
                            // for a component or an instance.
                            RefreshComponentNode(objRevisionIn, 0, 0, objTreeNode, true, true);
                            ParentNode.Nodes.Add(objTreeNode);
                            // Tag "RevNo,CO,0,0" marks the group node; its children use non-zero
                            // indices in the same format.
                            objTreeNode.Tag = RevNo + ",CO,0,0";
                            // Expanded before its children are added; AddComponentNodes expands
                            // the same node again once the children are in.
                            objTreeNode.Expand();
                            AddComponentNodes(ref objTreeNode, ref objRevisionIn, RevNo);
                        }
                    }
                }
                // Each outline kind below gets its own group node in a fixed order: component
                // keep-ins, route keep-ins, then the keep-out kinds, component groups, solder mask
                // keep-outs and other outlines. Each group follows the same count check as the
                // components group.
                if (ShowKeepouts)
                {
                    if (objRevisionIn.objECAD.nBoards > 0)
                    {
                        // The same counter is reused for each outline kind; only the value read
                        // just before each check matters.
                        lNumArraySubNodes = objRevisionIn.objECAD.Boards[0].nCompKeepIns;
                        if (lDisplayMode == 0 | lNumArraySubNodes > 0)
                        {
                            // A new node is created for each group, so reusing the variable never
                            // moves an earlier group.
                            objKeepoutTreeNode = new TreeNode();
                            // Index 0 asks for the group header of this outline type; the Tag of
                            // this group node is written later by AddKeepoutNodes, and only if the
                            // array has items.
                            RefreshKeepoutNode(objRevisionIn, cwUDTDEF.clsBaseComponent.ComponentType.iTypeCompKeepIn, 0, objKeepoutTreeNode, true);
                            ParentNode.Nodes.Add(objKeepoutTreeNode);
                            // The board's array is passed by reference, and AddKeepoutNodes also
                            // sets a back-link on each element's first instance.
                            AddKeepoutNodes(ref objKeepoutTreeNode, ref objRevisionIn, ref objRevisionIn.objECAD.Boards[0].CompKeepIns, RevNo);
                        }
                        lNumArraySubNodes = objRevisionIn.objECAD.Boards[0].nRouteKeepIns;
                        if (lDisplayMode == 0 | lNumArraySubNodes > 0)
                        {
                            objKeepoutTreeNode = new TreeNode();
                            RefreshKeepoutNode(objRevisionIn, cwUDTDEF.clsBaseComponent.ComponentType.iTypeRouteKeepIn, 0, objKeepoutTreeNode, true);
                            ParentNode.Nodes.Add(objKeepoutTreeNode);
                            AddKeepoutNodes(ref objKeepoutTreeNode, ref objRevisionIn, ref objRevisionIn.objECAD.Boards[0].RouteKeepIns, RevNo);
                        }
                        lNumArraySubNodes = objRevisionIn.objECAD.Boards[0].nCompKeepOuts;
                        if (lDisplayMode == 0 | lNumArraySubNodes > 0)
                        {
                            objKeepoutTreeNode = new TreeNode();
                            RefreshKeepoutNode(objRevisionIn, cwUDTDEF.clsBaseComponent.ComponentType.iTypeCompKeepOut, 0, objKeepoutTreeNode, true);
                            ParentNode.Nodes.Add(objKeepoutTreeNode);
                            AddKeepoutNodes(ref objKeepoutTreeNode, ref objRevisionIn, ref objRevisionIn.objECAD.Boards[0].CompKeepOuts, RevNo);
                        }
                        lNumArraySubNodes = objRevisionIn.objECAD.Boards[0].nRouteKeepOuts;
                        if (lDisplayMode == 0 | lNumArraySubNodes > 0)
                        {
                            objKeepoutTreeNode = new TreeNode();
                            RefreshKeepoutNode(objRevisionIn, cwUDTDEF.clsBaseComponent.ComponentType.iTypeRouteKeepOut, 0, objKeepoutTreeNode, true);
                            ParentNode.Nodes.Add(objKeepoutTreeNode);
                            AddKeepoutNodes(ref objKeepoutTreeNode, ref objRevisionIn, ref objRevisionIn.objECAD.Boards[0].RouteKeepOuts, RevNo);
                        }
                        lNumArraySubNodes = objRevisionIn.objECAD.Boards[0].nViaKeepOuts;
                        if (lDisplayMode == 0 | lNumArraySubNodes > 0)
                        {
                            objKeepoutTreeNode = new TreeNode();
                            RefreshKeepoutNode(objRevisionIn, cwUDTDEF.clsBaseComponent.ComponentType.iTypeViaKeepOut, 0, objKeepoutTreeNode, true);
                            ParentNode.Nodes.Add(objKeepoutTreeNode);
                            AddKeepoutNodes(ref objKeepoutTreeNode, ref objRevisionIn, ref objRevisionIn.objECAD.Boards[0].ViaKeepOuts, RevNo);
                        }
                        lNumArraySubNodes = objRevisionIn.objECAD.Boards[0].nTraceKeepOuts;
                        if (lDisplayMode == 0 | lNumArraySubNodes > 0)
                        {
                            objKeepoutTreeNode = new TreeNode();
                            RefreshKeepoutNode(objRevisionIn, cwUDTDEF.clsBaseComponent.ComponentType.iTypeTraceKeepOut, 0, objKeepoutTreeNode, true);
                            ParentNode.Nodes.Add(objKeepoutTreeNode);
                            AddKeepoutNodes(ref objKeepoutTreeNode, ref objRevisionIn, ref objRevisionIn.objECAD.Boards[0].TraceKeepOuts, RevNo);
                        }
                        lNumArraySubNodes = objRevisionIn.objECAD.Boards[0].nTestPKeepOuts;
                        if (lDisplayMode == 0 | lNumArraySubNodes > 0)
                        {
                            objKeepoutTreeNode = new TreeNode();
                            RefreshKeepoutNode(objRevisionIn, cwUDTDEF.clsBaseComponent.ComponentType.iTypeTestPKeepOut, 0, objKeepoutTreeNode, true);
                            ParentNode.Nodes.Add(objKeepoutTreeNode);
                            AddKeepoutNodes(ref objKeepoutTreeNode, ref objRevisionIn, ref objRevisionIn.objECAD.Boards[0].TestPKeepOuts, RevNo);
                        }
                        lNumArraySubNodes = objRevisionIn.objECAD.Boards[0].nSilkKeepOuts;
                        if (lDisplayMode == 0 | lNumArraySubNodes > 0)
                        {
                            objKeepoutTreeNode = new TreeNode();
                            RefreshKeepoutNode(objRevisionIn, cwUDTDEF.clsBaseComponent.ComponentType.iTypeSilkKeepOut, 0, objKeepoutTreeNode, true);
                            ParentNode.Nodes.Add(objKeepoutTreeNode);
                            AddKeepoutNodes(ref objKeepoutTreeNode, ref objRevisionIn, ref objRevisionIn.objECAD.Boards[0].SilkKeepOuts, RevNo);
                        }
                        lNumArraySubNodes = objRevisionIn.objECAD.Boards[0].nHoleKeepOuts;
                        if (lDisplayMode == 0 | lNumArraySubNodes > 0)
                        {
                            objKeepoutTreeNode = new TreeNode();
                            RefreshKeepoutNode(objRevisionIn, cwUDTDEF.clsBaseComponent.ComponentType.iTypeHoleKeepOut, 0, objKeepoutTreeNode, true);
                            ParentNode.Nodes.Add(objKeepoutTreeNode);
                            AddKeepoutNodes(ref objKeepoutTreeNode, ref objRevisionIn, ref objRevisionIn.objECAD.Boards[0].HoleKeepOuts, RevNo);
                        }
                        // Component groups are shown alongside the keep-outs and use the same
                        // helper, which tags their nodes with the code "CG".
                        lNumArraySubNodes = objRevisionIn.objECAD.Boards[0].nCompGroups;
                        if (lDisplayMode == 0 | lNumArraySubNodes > 0)
                        {
                            objKeepoutTreeNode = new TreeNode();
                            RefreshKeepoutNode(objRevisionIn, cwUDTDEF.clsBaseComponent.ComponentType.iTypeCompGroup, 0, objKeepoutTreeNode, true);
                            ParentNode.Nodes.Add(objKeepoutTreeNode);
                            AddKeepoutNodes(ref objKeepoutTreeNode, ref objRevisionIn, ref objRevisionIn.objECAD.Boards[0].CompGroups, RevNo);
                        }
                        lNumArraySubNodes = objRevisionIn.objECAD.Boards[0].nSoldermaskKeepOuts;
                        if (lDisplayMode == 0 | lNumArraySubNodes > 0)
                        {
                            objKeepoutTreeNode = new TreeNode();
                            RefreshKeepoutNode(objRevisionIn, cwUDTDEF.clsBaseComponent.ComponentType.iTypeSoldermaskKeepOut, 0, objKeepoutTreeNode, true);
                            ParentNode.Nodes.Add(objKeepoutTreeNode);
                            AddKeepoutNodes(ref objKeepoutTreeNode, ref objRevisionIn, ref objRevisionIn.objECAD.Boards[0].SoldermaskKeepOuts, RevNo);
                        }
                        // Other outlines close the list and are tagged "OO" by AddKeepoutNodes.
                        lNumArraySubNodes = objRevisionIn.objECAD.Boards[0].nOtherOutlines;
                        if (lDisplayMode == 0 | lNumArraySubNodes > 0)
                        {
                            objKeepoutTreeNode = new TreeNode();
                            RefreshKeepoutNode(objRevisionIn, cwUDTDEF.clsBaseComponent.ComponentType.iTypeOutlineOther, 0, objKeepoutTreeNode, true);
                            ParentNode.Nodes.Add(objKeepoutTreeNode);
                            AddKeepoutNodes(ref objKeepoutTreeNode, ref objRevisionIn, ref objRevisionIn.objECAD.Boards[0].OtherOutlines, RevNo);
                        }
                    }
                }
                // lNumNotes stays 0 when there is no board, so the notes group is then shown only
                // in display mode 0.
                if (objRevisionIn.objECAD.nBoards > 0)
                {
                    lNumNotes = objRevisionIn.objECAD.Boards[0].nNotes;
                }
                // Notes are not gated by ShowComponents or ShowKeepouts; they follow only the
                // display mode and the note count.
                if (lDisplayMode == 0 | lNumNotes > 0)
                {
                    AnnotationTreeNode = new TreeNode();
                    // Here the Tag is set before the refresh call, unlike the components group;
                    // AddAnnotationNodes does not change it.
                    AnnotationTreeNode.Tag = RevNo + ",NN,0,0";
                    RefreshAnnotationNode(objRevisionIn, 0, AnnotationTreeNode, true);
                    ParentNode.Nodes.Add(AnnotationTreeNode);
                    AddAnnotationNodes(ref AnnotationTreeNode, ref objRevisionIn, RevNo);
                }

                return;
            }
            catch (Exception ex)
            {
                // Any exception is reported as a message box. Nodes already added before the
                // failure stay in the tree.
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Reports whether a generated hole name must be skipped when numbering holes. It scans
        /// HoleInfoList and stops at the first match. The inputs are passed by reference but are
        /// never changed here.
        /// </summary>
        private bool IsHoleExcluded(ref List<cwUDTDEF.clsHolesInfo> HoleInfoList, ref string HoleName, ref string nonCircularNodeName)
        {
            bool result = false;
            for (int i = 0; i < HoleInfoList.Count; i++)
            {
                // The circular name matches on feature name alone, whatever the entry's include
                // flag. The non-circular name matches only when the entry's include flag is false.
                // For example, an entry for counter 3 with include true excludes the circular name
                // for 3 but not the non-circular one.
                if (HoleName == HoleInfoList[i].CircuitWorksFeatureName || (nonCircularNodeName == HoleInfoList[i].CircuitWorksFeatureName && HoleInfoList[i].include == false))
                {
                    result = true;
                    // One match is enough, so the scan stops at the first hit.
                    break;
                }
            }
            return result;
        }
        /// <summary>
        /// Adds the board-level groups in this order: board shape with one child per extrusion,
        /// layers, non-plated holes, plated holes, traces, pads, vias and filled areas. Each group
        /// is added only when its count is above zero. Except for layers, each child node is linked
        /// back from the first instance of its data item. Exceptions are swallowed here, so a
        /// failure part-way leaves the groups built so far and adds nothing more.
        /// </summary>
        private void AddBoardNodes(ref TreeNode ParentNodeIn, ref cwUDTDEF.clsRevision objRevisionIn, int RevNo)
        {
            int i = 0;
            TreeNode objTreeNode = null;
            TreeNode ParentTreeNode = null;
            try
            {
                // Without ECAD data nothing is added, and the board and layer counts are never
                // read.
                if (objRevisionIn.objECAD != null)
                {
                    // Display mode 0 enters this block even when nBoards is 0; the Boards[0] reads
                    // below then rely on the surrounding catch.
                    if (lDisplayMode == 0 | objRevisionIn.objECAD.nBoards > 0)
                    {
                        // The board group is created only when the shape has extrusions, so a
                        // board with no outline extrusions gets no board node at all.
                        if (objRevisionIn.objECAD.Boards[0].Shape.nExtrusions > 0)
                        {
                            objTreeNode = new TreeNode();
                            RefreshBoardNode(objRevisionIn, 0, objTreeNode);
                            // The helper's text is replaced with a fixed localized caption for
                            // this group node.
                            objTreeNode.Text = cwLanguage.clsLanguage.langStr(cwLanguage.clsLanguage.EnuActionStrings.STRCONSTRevBoardShapeException);
                            // The group Tag uses code "BO" with indices 0,0.
                            objTreeNode.Tag = RevNo + ",BO,0,0";
                            ParentNodeIn.Nodes.Add(objTreeNode);
                            // j runs from 0 to nExtrusions - 1, but j + 1 is passed to the helper
                            // because index 0 means the group header.
                            for (int j = 0; j <= objRevisionIn.objECAD.Boards[0].Shape.nExtrusions - 1; j++)
                            {
                                ParentTreeNode = new TreeNode();
                                RefreshBoardNode(objRevisionIn, j + 1, ParentTreeNode);
                                // Unlike other leaf Tags, extrusion Tags have five fields: the
                                // subindex is fixed at 1 and the extrusion number is appended.
                                // Code that parses Tags must allow for the extra field.
                                ParentTreeNode.Tag = RevNo + ",BO,1,1," + (j + 1);
                                // Exterior extrusions get the board-shape caption. Every other
                                // extrude type gets the second caption for both text and tooltip.
                                if (objRevisionIn.objECAD.Boards[0].Shape.Extrusions[j].ExtrudeType == cwUDTDEF.clsExtrusion.enmExtrudeType.iExtrudeTypeExterior)
                                {
                                    ParentTreeNode.ToolTipText = cwLanguage.clsLanguage.langStr(cwLanguage.clsLanguage.EnuActionStrings.STRCONSTTreeBoardShape) ;
                                    ParentTreeNode.Text = cwLanguage.clsLanguage.langStr(cwLanguage.clsLanguage.EnuActionStrings.STRCONSTTreeBoardShape);
                                }
                                else
                                {
                                    ParentTreeNode.ToolTipText = cwLanguage.clsLanguage.langStr(cwLanguage.clsLanguage.EnuActionStrings.STRCONSTTreeBoardShapeCirc) ;
                                    ParentTreeNode.Text = cwLanguage.clsLanguage.langStr(cwLanguage.clsLanguage.EnuActionStrings.STRCONSTTreeBoardShapeCirc) ;
                                }
                                // For revisions after the first, the icon shows how the extrusion
                                // changed. When the revision status is not applicable, the
                                // instance's Changed flag picks the add, delete or modify icon.
                                // Revision 1 keeps whatever icon RefreshBoardNode set.
                                if (RevNo > 1 && objRevisionIn.GetRevisionStatus(false) == cwUDTDEF.clsRevision.RevisionStatus.STATUS_NOTAPPLICABLE)
                                {
                                    // A missing SingleInstance leaves the flag at NONE, so the
                                    // extrusion falls to the default board-shape icon.
                                    cwUDTDEF.clsInstance.InstanceChanged changeFlag = cwUDTDEF.clsInstance.InstanceChanged.STATUS_CHANGE_NONE;
                                    if (objRevisionIn.objECAD.Boards[0].Shape.Extrusions[j].SingleInstance != null)
                                    {
                                        changeFlag = objRevisionIn.objECAD.Boards[0].Shape.Extrusions[j].SingleInstance.Changed;
                                    }
                                    switch (changeFlag)
                                    {
                                        case cwUDTDEF.clsInstance.InstanceChanged.STAUS_CHANGE_ADDED:
                                            {
                                                ParentTreeNode.ImageIndex = (int)TreeViewImages.BoardAddChild;
                                                ParentTreeNode.SelectedImageIndex = (int)TreeViewImages.BoardAddChild;
                                                break;
                                            }
                                        case cwUDTDEF.clsInstance.InstanceChanged.STAUS_CHANGE_DELETED:
                                            {
                                                ParentTreeNode.ImageIndex = (int)TreeViewImages.BoardDeleteChild;
                                                ParentTreeNode.SelectedImageIndex = (int)TreeViewImages.BoardDeleteChild;
                                                break;
                                            }
                                        case cwUDTDEF.clsInstance.InstanceChanged.STAUS_CHANGE_MODIFIED:
                                            {
                                                ParentTreeNode.ImageIndex = (int)TreeViewImages.BoardModifyChild;
                                                ParentTreeNode.SelectedImageIndex = (int)TreeViewImages.BoardModifyChild;
                                                break;
                                            }
                                        // A moved extrusion is shown with the same icon as a
                                        // deleted one.
                                        case cwUDTDEF.clsInstance.InstanceChanged.STATUS_CHANGE_MOVED:
                                            {
                                                ParentTreeNode.ImageIndex = (int)TreeViewImages.BoardDeleteChild;
                                                ParentTreeNode.SelectedImageIndex = (int)TreeViewImages.BoardDeleteChild;
                                                break;
                                            }
                                        default:
                                            {
                                                ParentTreeNode.ImageIndex = (int)TreeViewImages.BoardShape;
                                                ParentTreeNode.SelectedImageIndex = (int)TreeViewImages.BoardShape;
                                                break;
                                            }
                                    }
                                }
                                else if (RevNo > 1 && objRevisionIn.GetRevisionStatus(false) != cwUDTDEF.clsRevision.RevisionStatus.STATUS_NOTAPPLICABLE)
                                {
                                    // This default matches no case below, so an extrusion with no
                                    // instance, or with any other status, keeps the icon from
                                    // RefreshBoardNode.
                                    cwUDTDEF.clsInstance.RevisionStatus statusFlag = cwUDTDEF.clsInstance.RevisionStatus.STATUS_NOTAPPLICABLE;
                                    if (objRevisionIn.objECAD.Boards[0].Shape.Extrusions[j].SingleInstance != null)
                                    {
                                        statusFlag = objRevisionIn.objECAD.Boards[0].Shape.Extrusions[j].SingleInstance.Status;
                                    }
                                    switch (statusFlag)
                                    {
                                        case cwUDTDEF.clsInstance.RevisionStatus.STATUS_CONFIRMED:
                                            {
                                                ParentTreeNode.ImageIndex = (int)TreeViewImages.BoardConfirmedChild;
                                                ParentTreeNode.SelectedImageIndex = (int)TreeViewImages.BoardConfirmedChild;
                                                break;
                                            }
                                        case cwUDTDEF.clsInstance.RevisionStatus.STATUS_ACCEPTED:
                                            {
                                                ParentTreeNode.ImageIndex = (int)TreeViewImages.BoardAcceptedChild;
                                                ParentTreeNode.SelectedImageIndex = (int)TreeViewImages.BoardAcceptedChild;
                                                break;
                                            }
                                    }

                                }
                                // The child is attached only after its text and icon are final.
                                objTreeNode.Nodes.Add(ParentTreeNode);
                            }
                        }
                        // Layers come from the ECAD object itself, not from Boards[0], and their
                        // nodes get no Name and no back-link.
                        if (objRevisionIn.objECAD.nLayers > 0)
                        {
                            objTreeNode = new TreeNode();
                            RefreshLayerNode(objRevisionIn, 0, objTreeNode, true);
                            objTreeNode.Tag = RevNo + ",LY,0,0";
                            ParentNodeIn.Nodes.Add(objTreeNode);
                            // Child i is tagged with i + 1, so Tag index n refers to Layers[n -
                            // 1].
                            for (i = 0; i <= objRevisionIn.objECAD.nLayers - 1; i++)
                            {
                                ParentTreeNode = new TreeNode();
                                RefreshLayerNode(objRevisionIn, i + 1, ParentTreeNode, true);
                                ParentTreeNode.Tag = RevNo + ",LY," + (i + 1) + ",0";
                                // The layer name is shown as the tooltip, whatever text the helper
                                // set.
                                ParentTreeNode.ToolTipText = objRevisionIn.objECAD.Layers[i].name;
                                objTreeNode.Nodes.Add(ParentTreeNode);
                            }
                        }
                        // Non-plated holes are numbered with their own counter, which skips any
                        // number whose generated name IsHoleExcluded rejects. The displayed
                        // numbers can therefore have gaps while the Tag indices stay consecutive.
                        if (objRevisionIn.objECAD.Boards[0].nNonPlatedHoles > 0)
                        {
                            // The counter starts at 1 and grows only when a number is used or
                            // skipped. It is independent of the array index i.
                            int secondaryCounterNonPlated = 1;
                            objTreeNode = new TreeNode();
                            // The group header is given counter 1; the plated group below passes 0
                            // here instead.
                            RefreshNonPlatedHoleNode(objRevisionIn, 0, objTreeNode, true, secondaryCounterNonPlated);
                            objTreeNode.Tag = RevNo + ",NH,0,0";
                            ParentNodeIn.Nodes.Add(objTreeNode);
                            for (i = 0; i <= objRevisionIn.objECAD.Boards[0].nNonPlatedHoles - 1; i++)
                            {
                                bool nodeExcluded = true;
                                ParentTreeNode = new TreeNode();
                                // Skips excluded numbers before each hole. For example, if number
                                // 2 is excluded: hole 0 takes 1 and the counter becomes 2; for
                                // hole 1, 2 is rejected, 3 is accepted, and the counter ends at 4.
                                // The loop ends because the list is finite, so a high enough
                                // number matches no entry.
                                do
                                {
                                    string holeCircularName = cwLanguage.clsLanguage.langStr(cwLanguage.clsLanguage.EnuActionStrings.CONSTHtmlHoleName) + ' ' + secondaryCounterNonPlated;
                                    string nonCircularName = cwLanguage.clsLanguage.langStr(cwLanguage.clsLanguage.EnuActionStrings.CONSTHtmlNonCircularHoleName) + ' ' + secondaryCounterNonPlated;
                                    nodeExcluded = IsHoleExcluded(ref this.objTreeViewHolesList.listNonPlatedHoles, ref holeCircularName, ref nonCircularName);
                                    if (nodeExcluded == true)
                                    {
                                        secondaryCounterNonPlated += 1;
                                    }
                                } while (nodeExcluded);
                                // The chosen number is passed so the helper can name the node
                                // after it.
                                RefreshNonPlatedHoleNode(objRevisionIn, i + 1, ParentTreeNode, true, secondaryCounterNonPlated);
                                // Moves past the number just used so the next hole cannot repeat
                                // it.
                                secondaryCounterNonPlated += 1;
                                // The Tag index i + 1 is the array position plus one, not the
                                // displayed number. UpdateHoleNames relies on the child order
                                // matching the array order.
                                ParentTreeNode.Tag = RevNo + ",NH," + (i + 1) + ",0";
                                objTreeNode.Nodes.Add(ParentTreeNode);
                                // The node is named after its full path. FullPath is built from
                                // the parent chain, so it is read only after the node has been
                                // added.
                                ParentTreeNode.Name = ParentTreeNode.FullPath;
                                // Links the hole's first instance back to its tree node; only
                                // Instances[0] gets the link.
                                objRevisionIn.objECAD.Boards[0].NonPlatedHoles[i].Instances[0].Tag = ParentTreeNode;
                            }
                        }
                        // Plated holes follow the same numbering and skipping scheme as non-plated
                        // holes, using their own counter and exclusion list, with code "PH".
                        if (objRevisionIn.objECAD.Boards[0].nPlatedHoles > 0)
                        {
                            int secondaryCounterPlated = 1;
                            objTreeNode = new TreeNode();
                            RefreshPlatedHoleNode(objRevisionIn, 0, objTreeNode, true, 0);
                            objTreeNode.Tag = RevNo + ",PH,0,0";
                            ParentNodeIn.Nodes.Add(objTreeNode);
                            for (i = 0; i <= objRevisionIn.objECAD.Boards[0].nPlatedHoles - 1; i++)
                            {
                                bool nodeExcludedPlated = true;
                                ParentTreeNode = new TreeNode();
                                do
                                {
                                    string plateHoleCircularName = cwLanguage.clsLanguage.langStr(cwLanguage.clsLanguage.EnuActionStrings.CONSTHtmlHoleName) + ' ' + secondaryCounterPlated;
                                    string plateNonCircularName = cwLanguage.clsLanguage.langStr(cwLanguage.clsLanguage.EnuActionStrings.CONSTHtmlNonCircularHoleName) + ' ' + secondaryCounterPlated;
                                    nodeExcludedPlated = IsHoleExcluded(ref this.objTreeViewHolesList.listPlatedHoles, ref plateHoleCircularName, ref plateNonCircularName);
                                    if (nodeExcludedPlated == true)
                                    {
                                        secondaryCounterPlated += 1;
                                    }
                                } while (nodeExcludedPlated);
                                // The counter value after skipping becomes this hole's displayed
                                // number.
                                RefreshPlatedHoleNode(objRevisionIn, i + 1, ParentTreeNode, true, secondaryCounterPlated);
                                secondaryCounterPlated += 1;
                                ParentTreeNode.Tag = RevNo + ",PH," + (i + 1) + ",0";
                                objTreeNode.Nodes.Add(ParentTreeNode);
                                ParentTreeNode.Name = ParentTreeNode.FullPath;
                                objRevisionIn.objECAD.Boards[0].PlatedHoles[i].Instances[0].Tag = ParentTreeNode;
                            }
                        }
                        // Traces, pads, vias and filled areas below use one pattern. A group
                        // tagged "code,0,0" gets one child per item, tagged "code,i+1,0", named by
                        // its full path and linked from the item's first instance.
                        if (objRevisionIn.objECAD.Boards[0].nTraces > 0)
                        {
                            objTreeNode = new TreeNode();
                            RefreshTraceNode(objRevisionIn, 0, objTreeNode, true);
                            objTreeNode.Tag = RevNo + ",TR,0,0";
                            ParentNodeIn.Nodes.Add(objTreeNode);
                            for (i = 0; i <= objRevisionIn.objECAD.Boards[0].nTraces - 1; i++)
                            {
                                ParentTreeNode = new TreeNode();
                                RefreshTraceNode(objRevisionIn, i + 1, ParentTreeNode, true);
                                ParentTreeNode.Tag = RevNo + ",TR," + (i + 1) + ",0";
                                objTreeNode.Nodes.Add(ParentTreeNode);
                                ParentTreeNode.Name = ParentTreeNode.FullPath;
                                // The back-link assumes each trace has at least one instance; an
                                // empty Instances array throws and ends the whole board build
                                // through the catch.
                                objRevisionIn.objECAD.Boards[0].Traces[i].Instances[0].Tag = ParentTreeNode;
                            }
                        }
                        // Pads use the code "PD" and follow the pattern above.
                        if (objRevisionIn.objECAD.Boards[0].nPads > 0)
                        {
                            objTreeNode = new TreeNode();
                            RefreshPadNode(objRevisionIn, 0, objTreeNode, true);
                            objTreeNode.Tag = RevNo + ",PD,0,0";
                            ParentNodeIn.Nodes.Add(objTreeNode);
                            for (i = 0; i <= objRevisionIn.objECAD.Boards[0].nPads - 1; i++)
                            {
                                ParentTreeNode = new TreeNode();
                                RefreshPadNode(objRevisionIn, i + 1, ParentTreeNode, true);
                                ParentTreeNode.Tag = RevNo + ",PD," + (i + 1) + ",0";
                                objTreeNode.Nodes.Add(ParentTreeNode);
                                ParentTreeNode.Name = ParentTreeNode.FullPath;
                                objRevisionIn.objECAD.Boards[0].Pads[i].Instances[0].Tag = ParentTreeNode;
                            }
                        }
                        // Vias use the code "VA" and follow the pattern above.
                        if (objRevisionIn.objECAD.Boards[0].nVias > 0)
                        {
                            objTreeNode = new TreeNode();
                            RefreshViaNode(objRevisionIn, 0, objTreeNode, true);
                            objTreeNode.Tag = RevNo + ",VA,0,0";
                            ParentNodeIn.Nodes.Add(objTreeNode);
                            for (i = 0; i <= objRevisionIn.objECAD.Boards[0].nVias - 1; i++)
                            {
                                ParentTreeNode = new TreeNode();
                                RefreshViaNode(objRevisionIn, i + 1, ParentTreeNode, true);
                                ParentTreeNode.Tag = RevNo + ",VA," + (i + 1) + ",0";
                                objTreeNode.Nodes.Add(ParentTreeNode);
                                ParentTreeNode.Name = ParentTreeNode.FullPath;
                                objRevisionIn.objECAD.Boards[0].Vias[i].Instances[0].Tag = ParentTreeNode;
                            }
                        }
                        // Filled areas use the code "FA"; they are the last board-level group
                        // added.
                        if (objRevisionIn.objECAD.Boards[0].nFilledAreas > 0)
                        {
                            objTreeNode = new TreeNode();
                            RefreshFilledAreaNode(objRevisionIn, 0, objTreeNode, true);
                            objTreeNode.Tag = RevNo + ",FA,0,0";
                            ParentNodeIn.Nodes.Add(objTreeNode);
                            for (i = 0; i <= objRevisionIn.objECAD.Boards[0].nFilledAreas - 1; i++)
                            {
                                ParentTreeNode = new TreeNode();
                                RefreshFilledAreaNode(objRevisionIn, i + 1, ParentTreeNode, true);
                                ParentTreeNode.Tag = RevNo + ",FA," + (i + 1) + ",0";
                                objTreeNode.Nodes.Add(ParentTreeNode);
                                ParentTreeNode.Name = ParentTreeNode.FullPath;
                                objRevisionIn.objECAD.Boards[0].FilledAreas[i].Instances[0].Tag = ParentTreeNode;
                            }
                        }
                    }
                }
            }
            catch
            {
            }
        }
        /// <summary>
        /// Fills the Components group with one node per component, and under each component one
        /// node per instance. Component nodes are tagged "RevNo,CO,i+1,0" and instance nodes
        /// "RevNo,CO,i+1,j+1". Only instance nodes are linked back from the data.
        /// </summary>
        private void AddComponentNodes(ref TreeNode ParentNodeIn, ref cwUDTDEF.clsRevision objRevisionIn, int RevNo)
        {
            try
            {
                TreeNode objTreeNode, objChild;
                if (objRevisionIn.objECAD != null)
                {
                    // Reads Boards[0] without checking nBoards; the caller only calls this after
                    // confirming at least one board.
                    for (int i = 0; i <= objRevisionIn.objECAD.Boards[0].nComponents - 1; i++)
                    {
                        objTreeNode = new TreeNode();
                        // Subindex 0 asks the helper for the component's own node rather than one
                        // of its instances.
                        RefreshComponentNode(objRevisionIn, i + 1, 0, objTreeNode, true, true);
                        objTreeNode.Tag = RevNo + ",CO," + (i + 1) + ",0";
                        ParentNodeIn.Nodes.Add(objTreeNode);
                        // Name is set after Add, once the node is in the tree and its full path is
                        // known.
                        objTreeNode.Name = objTreeNode.FullPath;
                        // Instance j is shown with subindex j + 1, so a subindex of 0 always means
                        // the component itself.
                        for (int j = 0; j <= objRevisionIn.objECAD.Boards[0].Components[i].nInstances - 1; j++)
                        {
                            objChild = new TreeNode();
                            RefreshComponentNode(objRevisionIn, i + 1, j + 1, objChild, true, true);
                            objChild.Tag = RevNo + ",CO," + (i + 1) + "," + (j + 1);
                            objTreeNode.Nodes.Add(objChild);
                            objChild.Name = objChild.FullPath;
                            // Every instance is linked to its own node, unlike holes and traces,
                            // where only the first instance is linked.
                            objRevisionIn.objECAD.Boards[0].Components[i].Instances[j].Tag = objChild;
                        }
                    }
                }
                // Runs even when objECAD is null and no children were added.
                ParentNodeIn.Expand();
            }
            catch (Exception ex)
            {
                // The full exception text, including the stack trace, is shown; component nodes
                // added before the failure remain.
                MessageBox.Show("Error adding component nodes: " + ex.ToString());
            }
        }
        /// <summary>
        /// Adds one child per note of the first board under the notes group, tagged
        /// "RevNo,NN,i+1,0". Notes get no Name and no back-link from the data. Exceptions are
        /// swallowed silently.
        /// </summary>
        private void AddAnnotationNodes(ref TreeNode ParentNodeIn, ref cwUDTDEF.clsRevision objRevisionIn, int RevNo)
        {
            TreeNode objTreeNode = null;
            int NumChildren = 0;

            try
            {
                if (objRevisionIn.objECAD != null)
                {
                    // With no boards this read throws and the empty catch ends the method, leaving
                    // the group with no children.
                    NumChildren = objRevisionIn.objECAD.Boards[0].nNotes;
                    for (int i = 0; i <= NumChildren - 1; i++)
                    {
                        objTreeNode = new TreeNode();
                        RefreshAnnotationNode(objRevisionIn, i + 1, objTreeNode, true);
                        // The Tag index is the note's array position plus one; index 0 belongs to
                        // the group set up by the caller.
                        objTreeNode.Tag = RevNo + ",NN," + (i + 1) + ",0";
                        ParentNodeIn.Nodes.Add(objTreeNode);
                    }
                }
            }
            catch
            {
            }

        }
        /// <summary>
        /// Adds one child per outline in KeepoutsIn under ParentNodeIn and writes a two-letter type
        /// code into both the group and child Tags. A null or empty array adds nothing and leaves
        /// the group's Tag as the caller left it.
        /// </summary>
        private void AddKeepoutNodes(ref TreeNode ParentNodeIn, ref cwUDTDEF.clsRevision objRevisionIn, ref cwUDTDEF.clsKeepout[] KeepoutsIn, int RevNo)
        {
            TreeNode objChild;
            // strType is not reset per item, so an outline whose type matches no case below reuses
            // the previous item's code. The first item would then get an empty code.
            string strType = "";
            try
            {
                if (KeepoutsIn != null)
                {
                    for (int i = 0; i < KeepoutsIn.Length; i++)
                    {
                        // Maps each outline type to the short code used in Tags, for example a via
                        // keep-out to "VK" and a component group to "CG".
                        switch (KeepoutsIn[i].Type)
                        {
                            case cwUDTDEF.clsBaseComponent.ComponentType.iTypeCompKeepOut:
                                {
                                    strType = "CK";
                                    break;
                                }

                            case cwUDTDEF.clsBaseComponent.ComponentType.iTypeRouteKeepOut:
                                {
                                    strType = "RK";
                                    break;
                                }

                            case cwUDTDEF.clsBaseComponent.ComponentType.iTypeViaKeepOut:
                                {
                                    strType = "VK";
                                    break;
                                }

                            case cwUDTDEF.clsBaseComponent.ComponentType.iTypeTraceKeepOut:
                                {
                                    strType = "TK";
                                    break;
                                }

                            case cwUDTDEF.clsBaseComponent.ComponentType.iTypeTestPKeepOut:
                                {
                                    strType = "PK";
                                    break;
                                }

                            case cwUDTDEF.clsBaseComponent.ComponentType.iTypeSilkKeepOut:
                                {
                                    strType = "SK";
                                    break;
                                }

                            case cwUDTDEF.clsBaseComponent.ComponentType.iTypeHoleKeepOut:
                                {
                                    strType = "HK";
                                    break;
                                }

                            case cwUDTDEF.clsBaseComponent.ComponentType.iTypeCompKeepIn:
                                {
                                    strType = "CI";
                                    break;
                                }

                            case cwUDTDEF.clsBaseComponent.ComponentType.iTypeRouteKeepIn:
                                {
                                    strType = "RI";
                                    break;
                                }

                            case cwUDTDEF.clsBaseComponent.ComponentType.iTypeCompGroup:
                                {
                                    strType = "CG";
                                    break;
                                }

                            case cwUDTDEF.clsBaseComponent.ComponentType.iTypeOutlineOther:
                                {
                                    strType = "OO";
                                    break;
                                }

                            case cwUDTDEF.clsBaseComponent.ComponentType.iTypeSoldermaskKeepOut:
                                {
                                    strType = "SM";
                                    break;
                                }
                        }
                        // The group Tag is rewritten on every pass, so the code of the last
                        // element wins. A caller always passes arrays of a single type, so all
                        // passes write the same value.
                        ParentNodeIn.Tag = (RevNo + "," + strType + ",0,0");
                        objChild = new TreeNode();
                        // The element's own Type is passed, not the group's, with i + 1 as the
                        // position so that 0 stays reserved for the group header.
                        RefreshKeepoutNode(objRevisionIn, KeepoutsIn[i].Type, i + 1, objChild, true);
                        ParentNodeIn.Nodes.Add(objChild);
                        // Name uses the full path, so it must follow the Add on the line above.
                        objChild.Name = objChild.FullPath;
                        // Only the first instance is linked back to the node; an element with no
                        // instances throws and stops the remaining items.
                        KeepoutsIn[i].Instances[0].Tag = objChild;
                        // Unlike most leaf Tags, outline children end in ",1" rather than ",0";
                        // Tag parsers must not assume 0 for outlines.
                        objChild.Tag = (RevNo + "," + strType + "," + (i + 1) + ",1");
                        // The outline's own name is the tooltip, whatever text the helper set.
                        objChild.ToolTipText = KeepoutsIn[i].Name;
                    }
                }

            }
            catch (Exception ex)
            {
                // Reports the failure with the full exception text; children added before it
                // remain under the group.
                MessageBox.Show("Error showing keepout nodes: " + ex.ToString());
            }
        }

        /// <summary>
        /// Replaces the captions of existing hole nodes with their custom names, without rebuilding
        /// the tree. It walks the children of the first root node and reads each group Tag through
        /// GetInfoFromTag. Only the "NH" and "PH" groups are touched. Nothing happens while the
        /// tree view is hidden or empty, and any exception is swallowed.
        /// </summary>
        public void UpdateHoleNames()
        {
            int iRevNo = 0;
            string strType = "";
            int iNodeIndex = 0;
            int iSubElement = 0;
            int instanceIndex = 0;
            TreeNode objTreeNode = null;

            // A hidden tree is left alone; its captions are not refreshed until this is called
            // again while visible.
            if (tvECAD.Visible == true)
            {
                if (tvECAD.Nodes.Count > 0)
                {
                    // Only the first root node is searched, so hole groups under any other root
                    // node are not renamed.
                    objTreeNode = tvECAD.Nodes[0];
                }
                if (objTreeNode != null)
                {
                    TreeNodeCollection ParentNode;
                    cwUDTDEF.clsRevision objRevision;
                    try
                    {
                        ParentNode = objTreeNode.Nodes;
                        // Revision Node
                        if (iRevNo < 2)
                        {
                            // iRevNo is still 0 at this point, so this branch always runs and the
                            // latest revision's data is used.
                            objRevision = objRevisions.latest;
                        }
                        else
                        {
                            // Maps revision numbers from 2 upward onto the Revisions array; for
                            // example, revision 2 reads Revisions[0].
                            objRevision = objRevisions.Revisions[iRevNo - 2];
                        }

                        foreach (TreeNode objNode in ParentNode)
                        {
                            // Parses the group Tag into revision number, type code, node index,
                            // subelement and instance index. For a hole group such as "1,NH,0,0"
                            // this leaves iNodeIndex at 0, the starting array position.
                            GetInfoFromTag(Convert.ToString(objNode.Tag), ref iRevNo, ref strType, ref iNodeIndex, ref iSubElement, ref instanceIndex);
                            // Every other type code is skipped, so only hole captions change.
                            switch (strType)
                            {
                                case "NH":
                                    {
                                        // Walks the children in order and pairs the n-th child
                                        // with hole n, relying on AddBoardNodes having added them
                                        // in array order. The loop also stops once the index
                                        // reaches the child count.
                                        for (TreeNode node = objNode.FirstNode; node != null && iNodeIndex < objNode.Nodes.Count; node = node.NextNode)
                                        {
                                            // An empty or null custom name leaves the node's
                                            // numbered caption as AddBoardNodes set it.
                                            if (!(string.IsNullOrEmpty(objRevision.objECAD.Boards[0].NonPlatedHoles[iNodeIndex].customName)))
                                            {
                                                node.Text = objRevision.objECAD.Boards[0].NonPlatedHoles[iNodeIndex].customName;
                                                node.ToolTipText = objRevision.objECAD.Boards[0].NonPlatedHoles[iNodeIndex].customName;
                                            }
                                            // Moves to the next hole for the next sibling, whether
                                            // or not this one was renamed.
                                            iNodeIndex += 1;
                                        }
                                        break;
                                    }
                                case "PH":
                                    {
                                        for (TreeNode node = objNode.FirstNode; node != null && iNodeIndex < objNode.Nodes.Count; node = node.NextNode)
                                        {
                                            // Plated holes use the same pairing of child position
                                            // to array position as non-plated holes.
                                            if (!(string.IsNullOrEmpty(objRevision.objECAD.Boards[0].PlatedHoles[iNodeIndex].customName)))
                                            {
                                                node.Text = objRevision.objECAD.Boards[0].PlatedHoles[iNodeIndex].customName;
                                                node.ToolTipText = objRevision.objECAD.Boards[0].PlatedHoles[iNodeIndex].customName;
                                            }
                                            iNodeIndex += 1;
                                        }
                                        break;
                                    }
                            }
                        }
                    }
                    catch
                    {
                    }
                }
            }
        }
    }
}
