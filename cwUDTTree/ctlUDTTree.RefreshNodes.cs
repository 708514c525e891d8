/*
 * Walks a tree view's node hierarchy and brings each node's caption, icon, tooltip and colour up
 * to date from the revision data it stands for. RecurseNodes decodes each node's Tag through
 * GetInfoFromTag into a revision number, a two-letter type code and indices. It picks the matching
 * revision from objRevisions and passes the node to the refresh method for that type. It then
 * descends into the node's children. The layer and hole refresh methods use one-based indices,
 * where zero marks the group node that heads a list. Tooltips are assembled from the change and
 * response metadata kept on revisions and instances.
 */
using cwLanguage;
using cwOPTDEF;
using cwUDTDEF;
using System;
using System.Drawing;
using System.Windows.Forms;

namespace cwUDTTree
{
    public partial class ctlUDTTree : UserControl
    {
        /// <summary>
        /// Depth-first walk over the children of ParentNode. NodesToRefresh is a type code filter:
        /// null or empty refreshes every node, otherwise only nodes whose Tag type equals that
        /// code. RefreshRefDes and RefreshNames are forwarded only to the refresh methods that
        /// accept them. The decoded values are declared once and reused for every child, because
        /// GetInfoFromTag writes them through ref parameters.
        /// </summary>
        private void RecurseNodes(TreeNode ParentNode, string NodesToRefresh, bool RefreshRefDes, bool RefreshNames)
        {            
            int rev = 0;
            string type = "";
            int idx = 0;
            int j = 0;
            int i = 0;
            try
            {
                foreach (TreeNode childnode in ParentNode.Nodes)
                {                    
                    // Convert.ToString turns a null Tag into an empty string, so GetInfoFromTag
                    // always receives a string.
                    GetInfoFromTag(Convert.ToString(childnode.Tag), ref rev, ref type, ref idx, ref j, ref i);
                    clsRevision objCurrentRevision;
                    // Revision numbers 0 and 1 both resolve to the latest revision, while 2 and
                    // above are offset into the list. For example, rev 2 reads Revisions[0] and
                    // rev 5 reads Revisions[3].
                    if (rev >= 2)
                    {
                        objCurrentRevision = objRevisions.Revisions[rev - 2];
                    }
                    else
                    {
                        objCurrentRevision = objRevisions.latest;
                    }
                    switch (type)
                    {
                        case "RV":
                            // The single | is a non-short-circuit OR, so both comparisons are
                            // evaluated. They have no side effects, so the result is the same as
                            // with ||.
                            if ((NodesToRefresh == "RV") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                RefreshRevisionNode(objCurrentRevision, rev, childnode);
                            }
                            break;

                        // Both board codes share one refresh, which takes the i value from the Tag
                        // rather than idx.
                        case "BO":
                        case "BD":
                            if (NodesToRefresh == "BD" |
                                NodesToRefresh == "BO" |
                                string.IsNullOrEmpty(NodesToRefresh))
                            {
                                RefreshBoardNode(objCurrentRevision, i, childnode);
                            }
                            break;

                        case "LY":
                            if ((NodesToRefresh == "LY") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                RefreshLayerNode(objCurrentRevision, idx, childnode, RefreshNames);
                            }
                            break;

                        case "CO":
                            if ((NodesToRefresh == "CO") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                // Component nodes are the only ones that use both idx and j, and
                                // the only ones that receive RefreshRefDes.
                                RefreshComponentNode(objCurrentRevision, idx, j, childnode, RefreshNames, RefreshRefDes);
                            }
                            break;

                        case "PH":
                            if ((NodesToRefresh == "PH") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                // Hole nodes are refreshed with refreshNames false and suffix 0,
                                // so this walk updates only their icons and leaves their captions
                                // and tooltips unchanged, whatever RefreshNames says.
                                RefreshPlatedHoleNode(objCurrentRevision, idx, childnode, false, 0);
                            }
                            break;

                        case "NH":
                            if ((NodesToRefresh == "NH") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                RefreshNonPlatedHoleNode(objCurrentRevision, idx, childnode, false, 0);
                            }
                            break;

                        case "CK":
                            if ((NodesToRefresh == "CK") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                // Each keepout-style code maps to one
                                // clsBaseComponent.ComponentType, and all of them pass false as
                                // the last argument. Adding a new code means adding a case here
                                // with its type.
                                RefreshKeepoutNode(objCurrentRevision, clsBaseComponent.ComponentType.KOZ_COMP_KEEPOUT_COPPER, idx, childnode, false);
                            }
                            break;

                        case "RK":
                            if ((NodesToRefresh == "RK") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                RefreshKeepoutNode(objCurrentRevision, clsBaseComponent.ComponentType.KOZ_RAISED_COMP_KEEPOUT_COPPER, idx, childnode, false);
                            }
                            break;

                        case "VK":
                            if ((NodesToRefresh == "VK") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                RefreshKeepoutNode(objCurrentRevision, clsBaseComponent.ComponentType.KOZ_VOLUME_COMP_KEEPOUT_COPPER, idx, childnode, false);
                            }
                            break;

                        case "TK":
                            if ((NodesToRefresh == "TK") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                RefreshKeepoutNode(objCurrentRevision, clsBaseComponent.ComponentType.KOZ_CIRCUITRY_COMP_KEEPOUT_COPPER, idx, childnode, false);
                            }
                            break;

                        case "PK":
                            if ((NodesToRefresh == "PK") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                RefreshKeepoutNode(objCurrentRevision, clsBaseComponent.ComponentType.KOZ_TRACE_COMP_KEEPOUT_COPPER, idx, childnode, false);
                            }
                            break;

                        case "SK":
                            if ((NodesToRefresh == "SK") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                RefreshKeepoutNode(objCurrentRevision, clsBaseComponent.ComponentType.KOZ_SURFACE_COMP_KEEPOUT_COPPER, idx, childnode, false);
                            }
                            break;

                        case "HK":
                            if ((NodesToRefresh == "HK") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                RefreshKeepoutNode(objCurrentRevision, clsBaseComponent.ComponentType.KOZ_WIREHARNESS_COMP_KEEPOUT_COPPER, idx, childnode, false);
                            }
                            break;

                        case "CI":
                            if ((NodesToRefresh == "CI") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                RefreshKeepoutNode(objCurrentRevision, clsBaseComponent.ComponentType.KOZ_COMP_INSERTION_PROFILE, idx, childnode, false);
                            }
                            break;

                        case "RI":
                            if ((NodesToRefresh == "RI") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                RefreshKeepoutNode(objCurrentRevision, clsBaseComponent.ComponentType.KOZ_RAISED_COMP_INSERTION_PROFILE, idx, childnode, false);
                            }
                            break;

                        case "CG":
                            if ((NodesToRefresh == "CG") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                RefreshKeepoutNode(objCurrentRevision, clsBaseComponent.ComponentType.KOZ_COMP_CLEARANCE, idx, childnode, false);
                            }
                            break;

                        case "OO":
                            if ((NodesToRefresh == "OO") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                RefreshKeepoutNode(objCurrentRevision, clsBaseComponent.ComponentType.KOZ_VLP_OVERALL_OUTLINE, idx, childnode, false);
                            }
                            break;

                        case "SM":
                            if ((NodesToRefresh == "SM") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                RefreshKeepoutNode(objCurrentRevision, clsBaseComponent.ComponentType.KOZ_SOLDER_MASK_OPENING, idx, childnode, false);
                            }
                            break;

                        case "TR":
                            if ((NodesToRefresh == "TR") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                RefreshTraceNode(objCurrentRevision, idx, childnode, RefreshNames);
                            }
                            break;

                        case "PD":
                            if ((NodesToRefresh == "PD") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                RefreshPadNode(objCurrentRevision, idx, childnode, RefreshNames);
                            }
                            break;

                        case "VA":
                            if ((NodesToRefresh == "VA") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                RefreshViaNode(objCurrentRevision, idx, childnode, RefreshNames);
                            }
                            break;

                        case "FA":
                            if ((NodesToRefresh == "FA") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                RefreshFilledAreaNode(objCurrentRevision, idx, childnode, RefreshNames);
                            }
                            break;

                        case "NN":
                            if ((NodesToRefresh == "NN") | (string.IsNullOrEmpty(NodesToRefresh)))
                            {
                                RefreshAnnotationNode(objCurrentRevision, idx, childnode, RefreshNames);
                            }
                            break;
                    }
                    // The recursion runs after the switch for every child, so a node skipped by
                    // the filter still has its descendants visited. A filtered refresh still walks
                    // the whole subtree.
                    RecurseNodes(childnode, NodesToRefresh, RefreshRefDes, RefreshNames);
                }
            }
            catch (Exception e)
            {
                // The catch encloses the whole loop, so an exception stops the remaining siblings
                // at this level. The caller's loop keeps going, because the exception is handled
                // here and never reaches it.
                MessageBox.Show("Error in RecurseNodes: " + e.ToString());
            }
        }

        /// <summary>
        /// Builds a multi-line tooltip in this order: changed by, change system and change date,
        /// then the response by, system and date lines, then the change file, then the response
        /// file.
        /// </summary>
        private string GetRevisionTooltipText(clsRevision rev)
        {
            string strToolTipText = "";
            strToolTipText = strToolTipText + "Change By:" + rev.EDMDChangedBy;
            strToolTipText = strToolTipText + Environment.NewLine + "Change System: " + rev.EDMDChangeSystem;
            strToolTipText = strToolTipText + Environment.NewLine + "Change Date: " + rev.EDMDChangedDate.ToString();
            // Both response blocks are guarded by the same test on EDMDResponseFile being
            // different from "". When it equals "", only the change lines and the change file
            // appear.
            if (rev.EDMDResponseFile != "")
            {
                strToolTipText = strToolTipText + Environment.NewLine + "Response By: " + rev.EDMDResponseBy;
                strToolTipText = strToolTipText + Environment.NewLine + "Response System: " + rev.EDMDResponseSystem;
                strToolTipText = strToolTipText + Environment.NewLine + "Response Date: " + rev.EDMDResponseDate.ToString();
            }
            strToolTipText = strToolTipText + Environment.NewLine + "Change File: " + rev.EDMDChangeFile;
            if (rev.EDMDResponseFile != "")
            {
                strToolTipText = strToolTipText + Environment.NewLine + "Response File: " + rev.EDMDResponseFile;
            }
            return strToolTipText;
        }

        /// <summary>
        /// Sets the caption, icon and tooltip of a revision node. Nothing is changed when
        /// objRevisions holds one revision or fewer.
        /// </summary>
        private void RefreshRevisionNode(clsRevision objCurrentRevision, int rev, TreeNode childnode)
        {
            try
            {
                if (objRevisions.nRevisions > 1)
                {
                    // Revision number 2 maps to Revisions[0] and gets a fixed caption, icon 40 and
                    // no tooltip.
                    if (rev == 2)
                    {
                        childnode.Text = clsLanguage.langStr(1356);
                        childnode.ImageIndex = 40;
                        childnode.SelectedImageIndex = 40;
                    }
                    else
                    {
                        // For later revisions the caption is langStr(1313), the revision number
                        // minus two, and a status word in parentheses. For example, rev 4 is shown
                        // with number 2. Statuses matched by no case leave the caption and icon
                        // unchanged, but the tooltip below is still set.
                        switch (objCurrentRevision.GetRevisionStatus(clsOptions.Instance.UseNewIDX3Project))
                        {
                            case clsRevision.RevisionStatus.REVISIONSTATUS_APPROVED:
                            case clsRevision.RevisionStatus.Synchronised:
                            case clsRevision.RevisionStatus.eDFMMade:
                                // Approved, synchronised and eDFMMade revisions share icon 40. The
                                // synchronised flag alone chooses between the two status words.
                                if (objCurrentRevision.synchronised)
                                    childnode.Text = clsLanguage.langStr(1313) + " " + (rev - 2).ToString() + " (" + clsLanguage.langStr(1371) + ")";
                                else
                                    childnode.Text = clsLanguage.langStr(1313) + " " + (rev - 2).ToString() + " (" + clsLanguage.langStr(1372) + ")";
                                childnode.ImageIndex = 40;
                                childnode.SelectedImageIndex = 40;
                                break;

                            case clsRevision.RevisionStatus.REVISIONSTATUS_REJECTED:
                                childnode.Text = clsLanguage.langStr(1313) + " " + (rev - 2).ToString() + " (" + clsLanguage.langStr(1338) + ")";
                                childnode.ImageIndex = 40;
                                childnode.SelectedImageIndex = 40;
                                break;

                            // A change not yet decided (RS_NONE, expanded when the tree is drawn) is pending.
                            case clsRevision.RevisionStatus.RS_NONE:
                            case clsRevision.RevisionStatus.REVISIONSTATUS_PENDING:
                                // A locally owned pending revision gets one label whatever its
                                // synchronised flag is. For other owners the flag chooses between
                                // two labels.
                                if (objCurrentRevision.Owner == clsRevision.RevisionOwner.REVISIONOWNER_LOCAL)
                                {
                                    childnode.Text = clsLanguage.langStr(1313) + " " + (rev - 2).ToString() + " (" + clsLanguage.langStr(1349) + ")";
                                }
                                else
                                {
                                    if (objCurrentRevision.synchronised)
                                        childnode.Text = clsLanguage.langStr(1313) + " " + (rev - 2).ToString() + " (" + clsLanguage.langStr(1375) + ")";
                                    else
                                        childnode.Text = clsLanguage.langStr(1313) + " " + (rev - 2).ToString() + " (" + clsLanguage.langStr(1350) + ")";
                                }
                                childnode.ImageIndex = 41;
                                childnode.SelectedImageIndex = 41;
                                // ForeColor is reset to black only in the pending branch. The
                                // other statuses leave any earlier colour in place.
                                childnode.ForeColor = Color.Black;
                                break;
                        }
                        // Runs for every revision except the one numbered 2, even when the status
                        // matched no case above.
                        childnode.ToolTipText = GetRevisionTooltipText(objCurrentRevision);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Updates a layer node. A layer greater than zero is a one-based index into
        /// objECAD.Layers, so layer 1 reads Layers[0]. Zero marks the group node for all layers.
        /// </summary>
        private void RefreshLayerNode(clsRevision objCurrentRevision, int layer, TreeNode childnode, bool refreshNames)
        {
            try
            {
                if (layer > 0)
                {
                    // Visible layers get icon 84 when their type is BOTH_PLANE and 72 otherwise.
                    // Hidden layers get 82.
                    if (objCurrentRevision.objECAD.Layers[layer - 1].visible)
                    {
                        if (objCurrentRevision.objECAD.Layers[layer - 1].type == clsLayer.layerType.BOTH_PLANE)
                        {
                            childnode.ImageIndex = 84;
                            childnode.SelectedImageIndex = 84;
                        }
                        else
                        {
                            childnode.ImageIndex = 72;
                            childnode.SelectedImageIndex = 72;
                        }
                    }
                    else
                    {
                        childnode.ImageIndex = 82;
                        childnode.SelectedImageIndex = 82;
                    }
                    if (refreshNames)
                    {
                        childnode.Text = objCurrentRevision.objECAD.Layers[layer - 1].name;
                    }
                }
                else
                {
                    // The group icon is 71 when at least one layer is visible and 83 when none
                    // are.
                    if (objCurrentRevision.objECAD.nVisibleLayers() > 0)
                    {
                        childnode.ImageIndex = 71;
                        childnode.SelectedImageIndex = 71;
                    }
                    else
                    {
                        childnode.ImageIndex = 83;
                        childnode.SelectedImageIndex = 83;
                    }
                    if (refreshNames)
                    {
                        // The group caption carries the total layer count from nLayers, not the
                        // visible count.
                        childnode.Text = clsLanguage.langStr(1503) + " (" + objCurrentRevision.objECAD.nLayers.ToString() + ")";
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Updates a plated hole node. cpt is a one-based index into the first board's PlatedHoles,
        /// and zero marks the group node. Only Boards[0] and the hole's first instance are
        /// consulted. With lShowRevisions set, the icon shows review status; otherwise it shows the
        /// filter state.
        /// </summary>
        private void RefreshPlatedHoleNode(clsRevision objCurrentRevision, int cpt, TreeNode childnode, bool refreshNames, int nodeSuffix)
        {
            try
            {
                if (cpt > 0)
                {
                    if (lShowRevisions)
                    {
                        // Review status REVISIONSTATUS_NONE falls through to the kind of change.
                        // Created is 51, deleted 50, changed 52, and none or anything else 12. A
                        // rejected status gives 57, and any other status, including approved,
                        // gives 60.
                        switch (objCurrentRevision.objECAD.Boards[0].PlatedHoles[cpt - 1].Instances[0].Status)
                        {
                            case clsInstance.RevisionStatus.REVISIONSTATUS_NONE:
                                switch (objCurrentRevision.objECAD.Boards[0].PlatedHoles[cpt - 1].Instances[0].Changed)
                                {
                                    case clsInstance.InstanceChanged.INSTANCECHANGED_CREATED:
                                        childnode.ImageIndex = 51;
                                        childnode.SelectedImageIndex = 51;
                                        break;

                                    case clsInstance.InstanceChanged.INSTANCECHANGED_DELETED:
                                        childnode.ImageIndex = 50;
                                        childnode.SelectedImageIndex = 50;
                                        break;

                                    case clsInstance.InstanceChanged.INSTANCECHANGED_CHANGED:
                                        childnode.ImageIndex = 52;
                                        childnode.SelectedImageIndex = 52;
                                        break;

                                    case clsInstance.InstanceChanged.INSTANCECHANGED_NONE:
                                        childnode.ImageIndex = 12;
                                        childnode.SelectedImageIndex = 12;
                                        break;

                                    default:
                                        childnode.ImageIndex = 12;
                                        childnode.SelectedImageIndex = 12;
                                        break;
                                }
                                break;

                            case clsInstance.RevisionStatus.REVISIONSTATUS_REJECTED:
                                childnode.ImageIndex = 57;
                                childnode.SelectedImageIndex = 57;
                                break;

                            default:
                                childnode.ImageIndex = 60;
                                childnode.SelectedImageIndex = 60;
                                break;
                        }
                    }
                    else
                    {
                        // Without revision display, filtered-out holes get icon 14 and the rest
                        // get 12, the same as an unchanged hole above.
                        if (objCurrentRevision.objECAD.Boards[0].PlatedHoles[cpt - 1].IsFilteredOut())
                        {
                            childnode.ImageIndex = 14;
                            childnode.SelectedImageIndex = 14;
                        }
                        else
                        {
                            childnode.ImageIndex = 12;
                            childnode.SelectedImageIndex = 12;
                        }
                    }
                    if (refreshNames)
                    {
                        string feature_type;
                        // The feature word depends on the first extrusion of the shape. Exactly
                        // one line segment gives langStr(1571), and any other count gives
                        // langStr(1572).
                        if (objCurrentRevision.objECAD.Boards[0].PlatedHoles[cpt - 1].Shape.Extrusions[0].nLineSegments == 1)
                        {
                            feature_type = clsLanguage.langStr(1571);
                        }
                        else
                        {
                            feature_type = clsLanguage.langStr(1572);
                        }
                        // A non-empty customName becomes both caption and tooltip. Otherwise both
                        // are the feature word plus nodeSuffix, so a suffix of 3 gives the feature
                        // word, a space and 3.
                        if (objCurrentRevision.objECAD.Boards[0].PlatedHoles[cpt - 1].customName == null || objCurrentRevision.objECAD.Boards[0].PlatedHoles[cpt - 1].customName == "")
                        {
                            childnode.Text = feature_type + " " + nodeSuffix.ToString();
                            childnode.ToolTipText = feature_type + " " + nodeSuffix.ToString();
                        }
                        else
                        {
                            childnode.Text = objCurrentRevision.objECAD.Boards[0].PlatedHoles[cpt - 1].customName;
                            childnode.ToolTipText = objCurrentRevision.objECAD.Boards[0].PlatedHoles[cpt - 1].customName;
                        }
                        // The first list entry with a non-empty userDefinedName, include set, and
                        // CircuitWorksFeatureName equal to the caption built above replaces the
                        // caption. The tooltip keeps the earlier name, and the match is done on
                        // the caption text, so it depends on the naming above.
                        for (int i = 0; i < objTreeViewHolesList.listPlatedHoles.Count; i++)
                        {
                            if ((!string.IsNullOrEmpty(objTreeViewHolesList.listPlatedHoles[i].userDefinedName) && objTreeViewHolesList.listPlatedHoles[i].include) && childnode.Text == objTreeViewHolesList.listPlatedHoles[i].CircuitWorksFeatureName)
                            {
                                childnode.Text = objTreeViewHolesList.listPlatedHoles[i].userDefinedName;
                                break;
                            }
                        }
                        // Notes are appended with a leading newline so they sit below the name
                        // already in the tooltip.
                        childnode.ToolTipText += GetTooltipTextFromNotes(objCurrentRevision.objECAD.Boards[0].PlatedHoles[cpt - 1].Instances[0], true);
                    }
                }
                else
                {
                    if (lShowRevisions)
                    {
                        // Group node with revision display: all plated holes approved gives icon
                        // 65, rejected gives 66 with grey text, and any other result gives 10.
                        // Only the rejected branch touches ForeColor.
                        switch (objCurrentRevision.AreAllHolesAccepted(true))
                        {
                            case clsInstance.RevisionStatus.REVISIONSTATUS_APPROVED:
                                childnode.ImageIndex = 65;
                                childnode.SelectedImageIndex = 65;
                                break;

                            case clsInstance.RevisionStatus.REVISIONSTATUS_REJECTED:
                                childnode.ImageIndex = 66;
                                childnode.SelectedImageIndex = 66;
                                childnode.ForeColor = Color.Gray;
                                break;

                            default:
                                childnode.ImageIndex = 10;
                                childnode.SelectedImageIndex = 10;
                                break;
                        }
                    }
                    else
                    {
                        // Without revision display, the group icon is 16 when every plated hole is
                        // filtered out and 10 otherwise.
                        if (objCurrentRevision.objECAD.Boards[0].AreAllHolesFilteredOut(true))
                        {
                            childnode.ImageIndex = 16;
                            childnode.SelectedImageIndex = 16;
                        }
                        else
                        {
                            childnode.ImageIndex = 10;
                            childnode.SelectedImageIndex = 10;
                        }
                    }
                    if (refreshNames)
                    {
                        // The group caption carries the plated hole count of the first board only.
                        childnode.Text = clsLanguage.langStr(579) + " (" + objCurrentRevision.objECAD.Boards[0].nPlatedHoles.ToString() + ")";
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Returns the instance's change note and response note as tooltip lines. It returns "" for
        /// a null instance or when both notes are null or empty. For example, notes "A" and "B"
        /// with addNewLine true give newline, "Note: A", newline, "Response: B". With addNewLine
        /// false the result has no leading newline.
        /// </summary>
        private string GetTooltipTextFromNotes(clsInstance instance, bool addNewLine)
        {
            string strToolTip = "";
            if (instance == null)
                return "";
            if (!string.IsNullOrEmpty(instance.EDMDChangeNote))
            {
                // The leading newline is added only when a change note exists, so a lone response
                // note is handled by the separator logic below.
                if (addNewLine)
                    strToolTip = Environment.NewLine;
                strToolTip = strToolTip + "Note: " + instance.EDMDChangeNote;
            }
            if (!string.IsNullOrEmpty(instance.EDMDResponseNote))
            {
                // A newline goes before the response when a note line is already present or the
                // caller asked for a leading break. This keeps the two notes on separate lines and
                // keeps a lone response off the end of the caller's text.
                if (!string.IsNullOrEmpty(strToolTip) || addNewLine)
                {
                    strToolTip += Environment.NewLine;
                }
                strToolTip = strToolTip + "Response: " + instance.EDMDResponseNote;
            }
            return strToolTip;
        }

        /// <summary>
        /// Mirrors RefreshPlatedHoleNode for non-plated holes with its own icon set. cpt is a
        /// one-based index into Boards[0].NonPlatedHoles, zero marks the group node, and only the
        /// first instance is read.
        /// </summary>
        private void RefreshNonPlatedHoleNode(clsRevision objCurrentRevision, int cpt, TreeNode childnode, bool refreshNames, int nodeSuffix)
        {
            try
            {
                if (cpt > 0)
                {
                    if (lShowRevisions)
                    {
                        // Under REVISIONSTATUS_NONE, created gives 48, deleted 47, changed 49, and
                        // none or other 11. A rejected status gives 58, and any other status gives
                        // 59.
                        switch (objCurrentRevision.objECAD.Boards[0].NonPlatedHoles[cpt - 1].Instances[0].Status)
                        {
                            case clsInstance.RevisionStatus.REVISIONSTATUS_NONE:
                                switch (objCurrentRevision.objECAD.Boards[0].NonPlatedHoles[cpt - 1].Instances[0].Changed)
                                {
                                    case clsInstance.InstanceChanged.INSTANCECHANGED_CREATED:
                                        childnode.ImageIndex = 48;
                                        childnode.SelectedImageIndex = 48;
                                        break;

                                    case clsInstance.InstanceChanged.INSTANCECHANGED_DELETED:
                                        childnode.ImageIndex = 47;
                                        childnode.SelectedImageIndex = 47;
                                        break;

                                    case clsInstance.InstanceChanged.INSTANCECHANGED_CHANGED:
                                        childnode.ImageIndex = 49;
                                        childnode.SelectedImageIndex = 49;
                                        break;

                                    case clsInstance.InstanceChanged.INSTANCECHANGED_NONE:
                                        childnode.ImageIndex = 11;
                                        childnode.SelectedImageIndex = 11;
                                        break;

                                    default:
                                        childnode.ImageIndex = 11;
                                        childnode.SelectedImageIndex = 11;
                                        break;
                                }
                                break;

                            case clsInstance.RevisionStatus.REVISIONSTATUS_REJECTED:
                                childnode.ImageIndex = 58;
                                childnode.SelectedImageIndex = 58;
                                break;

                            default:
                                childnode.ImageIndex = 59;
                                childnode.SelectedImageIndex = 59;
                                break;
                        }
                    }
                    else
                    {
                        // Without revision display, filtered-out holes get icon 13 and the rest
                        // get 11.
                        if (objCurrentRevision.objECAD.Boards[0].NonPlatedHoles[cpt - 1].IsFilteredOut())
                        {
                            childnode.ImageIndex = 13;
                            childnode.SelectedImageIndex = 13;
                        }
                        else
                        {
                            childnode.ImageIndex = 11;
                            childnode.SelectedImageIndex = 11;
                        }
                    }
                    if (refreshNames)
                    {
                        string feature_type;
                        // Uses the same one-segment test on the first extrusion as for plated
                        // holes to choose between langStr(1571) and langStr(1572).
                        if (objCurrentRevision.objECAD.Boards[0].NonPlatedHoles[cpt - 1].Shape.Extrusions[0].nLineSegments == 1)
                        {
                            feature_type = clsLanguage.langStr(1571);
                        }
                        else
                        {
                            feature_type = clsLanguage.langStr(1572);
                        }

                        // A non-empty customName is used for caption and tooltip. Otherwise the
                        // feature word plus nodeSuffix is used.
                        if (objCurrentRevision.objECAD.Boards[0].NonPlatedHoles[cpt - 1].customName == null || objCurrentRevision.objECAD.Boards[0].NonPlatedHoles[cpt - 1].customName == "")
                        {
                            childnode.Text = feature_type + " " + nodeSuffix.ToString();
                            childnode.ToolTipText = feature_type + " " + nodeSuffix.ToString();
                        }
                        else
                        {
                            childnode.Text = objCurrentRevision.objECAD.Boards[0].NonPlatedHoles[cpt - 1].customName;
                            childnode.ToolTipText = objCurrentRevision.objECAD.Boards[0].NonPlatedHoles[cpt - 1].customName;
                        }
                        // Unlike the plated list, entries here are matched without checking
                        // include. A match replaces the tooltip as well as the caption.
                        for (int i = 0; i < objTreeViewHolesList.listNonPlatedHoles.Count; i++)
                        {
                            if (!string.IsNullOrEmpty(objTreeViewHolesList.listNonPlatedHoles[i].userDefinedName) && childnode.Text == objTreeViewHolesList.listNonPlatedHoles[i].CircuitWorksFeatureName)
                            {
                                childnode.Text = objTreeViewHolesList.listNonPlatedHoles[i].userDefinedName;
                                childnode.ToolTipText = objTreeViewHolesList.listNonPlatedHoles[i].userDefinedName;
                                break;
                            }
                        }
                        // Change and response notes from the first instance go below the name in
                        // the tooltip.
                        childnode.ToolTipText += GetTooltipTextFromNotes(objCurrentRevision.objECAD.Boards[0].NonPlatedHoles[cpt - 1].Instances[0], true);
                    }
                }
                else
                {
                    if (lShowRevisions)
                    {
                        // Group node with revision display: all non-plated holes approved gives
                        // 68, rejected gives 67 with grey text, and anything else gives 9.
                        switch (objCurrentRevision.AreAllHolesAccepted(false))
                        {
                            case clsInstance.RevisionStatus.REVISIONSTATUS_APPROVED:
                                childnode.ImageIndex = 68;
                                childnode.SelectedImageIndex = 68;
                                break;

                            case clsInstance.RevisionStatus.REVISIONSTATUS_REJECTED:
                                childnode.ImageIndex = 67;
                                childnode.SelectedImageIndex = 67;
                                childnode.ForeColor = Color.Gray;
                                break;

                            default:
                                childnode.ImageIndex = 9;
                                childnode.SelectedImageIndex = 9;
                                break;
                        }
                    }
                    else
                    {
                        // Without revision display, the group icon is 15 when every non-plated
                        // hole is filtered out and 9 otherwise.
                        if (objCurrentRevision.objECAD.Boards[0].AreAllHolesFilteredOut(false))
                        {
                            childnode.ImageIndex = 15;
                            childnode.SelectedImageIndex = 15;
                        }
                        else
                        {
                            childnode.ImageIndex = 9;
                            childnode.SelectedImageIndex = 9;
                        }
                    }
                    if (refreshNames)
                    {
                        // The group caption carries the non-plated hole count of the first board
                        // only.
                        childnode.Text = clsLanguage.langStr(580) + " (" + objCurrentRevision.objECAD.Boards[0].nNonPlatedHoles.ToString() + ")";
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }
    }
}
