/*
 * Drives the tree control's context-menu commands and tree-view events: it enables or disables
 * menu items from revision and keepout or hole state, filters selected items in or out, and
 * accepts, rejects or undoes revision changes. It also edits reference designators and hole names
 * and runs find and zoom. Most handlers act on tvECAD when it is visible and fall back to
 * tvECADFiltered otherwise. They read the selection either from objRevisions.selectedItems or by
 * parsing the selected node's Tag with GetInfoFromTag, change the matching object in objRevisions,
 * then call RefreshTree and raise the control's events. Revision numbers follow one scheme: 0, 1
 * and 2 are special, and higher numbers index objRevisions.Revisions at number minus 2. Item IDs
 * from the tree are one-based, and 0 stands for the whole group.
 */
#define trace
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Text.RegularExpressions;
using cwOPTDEF;
using cwUDTDEF;
using cwLanguage;

namespace cwUDTTree
{
    public partial class ctlUDTTree : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Only ever switches mnuAcceptChange and mnuRejectChange off, never on, so when no
        /// disabling branch is hit they keep whatever state they had before the call.
        /// </summary>
        private void SetMenuForRevision(cwUDTDEF.clsECADRevisions objRevisions, int rev)
        {
            // rev follows the tree's numbering: 0, 1 and 2 are fixed entries, and any higher value
            // is a concrete revision held at Revisions[rev - 2].
            switch (rev)
            {
                case 0: //"Proposed";
                    mnuAcceptChange.Enabled = false;
                    mnuRejectChange.Enabled = false;
                    break;
                case 1: //"Original";
                    mnuAcceptChange.Enabled = false;
                    mnuRejectChange.Enabled = false;
                    break;
                case 2: //"Latest";
                    // On the latest entry the two items stay untouched only while objRevisions
                    // reports at least one proposed change.
                    if (!(objRevisions.AnyChangesOfType(clsRevision.RevisionStatus.eProposed, false)))
                    {
                        mnuAcceptChange.Enabled = false;
                        mnuRejectChange.Enabled = false;
                    }
                    break;
                default: //"rN";
                    // Example: rev 5 reads Revisions[3]; only when that revision is still proposed
                    // can the items keep their state, since any other status disables them in the
                    // else branch.
                    if (objRevisions.Revisions[rev - 2].GetRevisionStatus(clsOptions.Instance.UseNewIDX3Project) == clsRevision.RevisionStatus.eProposed)
                    {
                        // If the revision just before it (Revisions[rev - 3]) is also proposed,
                        // this one is locked, so in a run of consecutive proposed revisions only
                        // the earliest keeps the items; rev 3 skips this check, so Revisions[0] is
                        // never consulted as a predecessor.
                        if (rev > 3 && objRevisions.Revisions[rev - 3].GetRevisionStatus(clsOptions.Instance.UseNewIDX3Project) == clsRevision.RevisionStatus.eProposed)
                        {
                            mnuAcceptChange.Enabled = false;
                            mnuRejectChange.Enabled = false;
                        }
                        else if (objRevisions.Revisions[rev - 2].Owner == clsRevision.RevisionOwner.eECADTool)
                        {
                            mnuAcceptChange.Enabled = false;
                            mnuRejectChange.Enabled = false;
                        }
                    }
                    else
                    {
                        mnuAcceptChange.Enabled = false;
                        mnuRejectChange.Enabled = false;
                    }
                    break;
            }
        }

        /// <summary>
        /// KeepoutNo is one-based and 0 means the group node for the whole array, so a single
        /// keepout is objKeepouts[KeepoutNo - 1]; RevNo only gates accept and reject for a single
        /// keepout.
        /// </summary>
        private void SetMenuForKeepout(clsKeepout[] objKeepouts, int RevNo, int KeepoutNo)
        {
            // With revisions shown, accept and reject track proposed status; with them hidden only
            // zoom is decided here, and accept and reject are left as they were.
            if (lShowRevisions)
            {
                if (KeepoutNo > 0)
                {
                    // A single keepout can be accepted or rejected only when RevNo is above 1 and
                    // its first instance is proposed; Instances[0] is the only instance whose
                    // status is read.
                    if (RevNo > 1)
                    {
                        if (objKeepouts[KeepoutNo - 1].Instances[0].Status == clsInstance.RevisionStatus.eProposed)
                        {
                            mnuAcceptChange.Enabled = true;
                            mnuRejectChange.Enabled = true;
                        }
                        else
                        {
                            mnuAcceptChange.Enabled = false;
                            mnuRejectChange.Enabled = false;
                        }
                    }
                    else
                    {
                        mnuAcceptChange.Enabled = false;
                        mnuRejectChange.Enabled = false;
                    }
                    mnuZoomSelection.Enabled = true;
                }
                else
                {
                    // On the group node, the items are enabled if any keepout's first instance is
                    // proposed, whatever RevNo is.
                    if (AreAnyProposed(objKeepouts))
                    {
                        mnuAcceptChange.Enabled = true;
                        mnuRejectChange.Enabled = true;
                    }
                    else
                    {
                        mnuAcceptChange.Enabled = false;
                        mnuRejectChange.Enabled = false;
                    }
                    mnuZoomSelection.Enabled = false;
                }
            }
            else
            {
                if (KeepoutNo > 0)
                {
                    // With revisions hidden, zooming to a single keepout is offered only when
                    // lShowninCW is set; group nodes never get zoom.
                    if (lShowninCW)
                    {
                        mnuZoomSelection.Enabled = true;
                    }
                    else
                    {
                        mnuZoomSelection.Enabled = false;
                    }
                }
                else
                {
                    mnuZoomSelection.Enabled = false;
                }
            }
            // These four items are disabled on every path through the method, whatever the
            // revision or selection.
            mnuBuildinCAD.Enabled = false;
            mnuUndoChange.Enabled = false;
            mnuAssociate.Enabled = false;
            mnuDisassociate.Enabled = false;
        }

        /// <summary>
        /// Same decision tree as SetMenuForKeepout with HoleNo one-based and 0 for the group,
        /// except there is no revision-number gate and mnuAnimate is also disabled while revisions
        /// are shown.
        /// </summary>
        private void SetMenuForHoles(clsHole[] objHoles, int HoleNo)
        {
            if (lShowRevisions)
            {
                if (HoleNo > 0)
                {
                    // Only the first instance's status decides whether the selected hole can be
                    // accepted or rejected.
                    if (objHoles[HoleNo - 1].Instances[0].Status == clsInstance.RevisionStatus.eProposed)
                    {
                        mnuAcceptChange.Enabled = true;
                        mnuRejectChange.Enabled = true;
                    }
                    else
                    {
                        mnuAcceptChange.Enabled = false;
                        mnuRejectChange.Enabled = false;
                    }
                    mnuZoomSelection.Enabled = true;
                }
                else
                {
                    if (AreAnyProposed(objHoles))
                    {
                        mnuAcceptChange.Enabled = true;
                        mnuRejectChange.Enabled = true;
                    }
                    else
                    {
                        mnuAcceptChange.Enabled = false;
                        mnuRejectChange.Enabled = false;
                    }
                    mnuZoomSelection.Enabled = false;
                }
                mnuAnimate.Enabled = false;
            }
            else
            {
                if (HoleNo > 0)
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
                else
                {
                    mnuZoomSelection.Enabled = false;
                }
            }
            mnuBuildinCAD.Enabled = false;
            mnuUndoChange.Enabled = false;
            mnuAssociate.Enabled = false;
            mnuDisassociate.Enabled = false;
        }

        /// <summary>
        /// Returns true for an empty array, because the loop never finds an entry that is still
        /// filtered in.
        /// </summary>
        private bool AreAllFilteredOut(clsKeepout[] objKeepouts)
        {
            foreach (clsKeepout objKeepout in objKeepouts)
            {
                if (!objKeepout.IsFilteredOut())
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Same rule as the keepout overload: true on an empty array, false at the first hole that
        /// is not filtered out.
        /// </summary>
        private bool AreAllFilteredOut(clsHole[] objHoles)
        {
            foreach (clsHole objHole in objHoles)
            {
                if (!objHole.IsFilteredOut())
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Stops at the first keepout whose first instance is proposed; an empty array yields
        /// false.
        /// </summary>
        private bool AreAnyProposed(clsKeepout[] objKeepouts)
        {
            foreach (clsKeepout objKeepout in objKeepouts)
            {
                if (objKeepout.Instances[0].Status == clsInstance.RevisionStatus.eProposed)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Same early exit as the keepout overload, reading only Instances[0] of each hole; an
        /// empty array yields false.
        /// </summary>
        private bool AreAnyProposed(clsHole[] objHoles)
        {
            foreach (clsHole objHole in objHoles)
            {
                if (objHole.Instances[0].Status == clsInstance.RevisionStatus.eProposed)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Filtering runs against whichever of the two trees is showing; the tree passed in only
        /// decides whether something is selected, while the items come from
        /// objRevisions.selectedItems.
        /// </summary>
        private void mnuFilterOut_Click(System.Object sender, System.EventArgs e)
        {
            if (tvECAD.Visible)
            {
                FilterVisibleTreeViewNodes(true, tvECAD);
            }
            else
            {
                FilterVisibleTreeViewNodes(true, tvECADFiltered);
            }
        }

        /// <summary>
        /// Mirror of mnuFilterOut_Click with FilterOut set to false, which makes the selected items
        /// visible again.
        /// </summary>
        private void mnuFilterIn_Click(System.Object sender, System.EventArgs e)
        {
            if (tvECAD.Visible)
            {
                FilterVisibleTreeViewNodes(false, tvECAD);
            }
            else
            {
                FilterVisibleTreeViewNodes(false, tvECADFiltered);
            }
        }

        /// <summary>
        /// Only the first selected item's component ID is passed on, even when several items are
        /// selected.
        /// </summary>
        private void mnuAssociate_Click(System.Object sender, System.EventArgs e)
        {
            if (tvECAD.Visible)
            {
                if ((tvECAD.SelectedNode != null) && objRevisions.nSelectedItems > 0)
                {
                    Associate?.Invoke(objRevisions.selectedItems[0].cptID);
                }
            }
            else
            {
                // The filtered tree may not exist yet, so it is null-checked before its selection
                // is read.
                if ((tvECADFiltered != null) && (tvECADFiltered.SelectedNode != null) && objRevisions.nSelectedItems > 0)
                {
                    Associate?.Invoke(objRevisions.selectedItems[0].cptID);
                }
            }
        }

        /// <summary>
        /// Like mnuAssociate_Click, this raises Disassociate with the component ID of the first
        /// selected item only.
        /// </summary>
        private void mnuDisassociate_Click(System.Object sender, System.EventArgs e)
        {
            if (tvECAD.Visible)
            {
                if ((tvECAD.SelectedNode != null) && objRevisions.nSelectedItems > 0)
                {
                    Disassociate?.Invoke(objRevisions.selectedItems[0].cptID);
                }
            }
            else
            {
                if ((tvECADFiltered != null) && (tvECADFiltered.SelectedNode != null) && objRevisions.nSelectedItems > 0)
                {
                    Disassociate?.Invoke(objRevisions.selectedItems[0].cptID);
                }
            }
        }

        /// <summary>
        /// For each selected item, picks the revision object, maps the two-letter node type to a
        /// board call that filters either the whole group (component ID 0) or one zero-based
        /// element, and refreshes that branch of the tree. IDs from the selection are one-based, so
        /// each index is the ID minus 1.
        /// </summary>
        private void FilterVisibleTreeViewNodes(bool FilterOut, TreeView visibleTreeView)
        {
            cwUDTDEF.clsRevision objThisRevision;
            int revisionId = 0;
            string nodeType = "";
            int componentId = 0;
            int instanceId = 0;
            int polygonId = 0;

            // The wait cursor is restored at the end only on the path that reaches it.
            Cursor.Current = Cursors.WaitCursor;

            // With no selected node nothing is filtered and DataChange is not raised.
            if (visibleTreeView.SelectedNode != null)
            {
                for (int i = 0; i <= objRevisions.nSelectedItems - 1; i++)
                {
                    revisionId = objRevisions.selectedItems[i].revisionID;
                    nodeType = objRevisions.selectedItems[i].nodeType;
                    componentId = objRevisions.selectedItems[i].cptID;
                    instanceId = objRevisions.selectedItems[i].instID;
                    polygonId = objRevisions.selectedItems[i].extrudeID;

                    // Revision IDs 0 and 1 act on objRevisions.latest; 2 and above index Revisions
                    // at revisionId - 2, so 2 maps to Revisions[0] and 4 to Revisions[2].
                    if (revisionId < 2)
                    {
                        objThisRevision = objRevisions.latest;
                    }
                    else
                    {
                        objThisRevision = objRevisions.Revisions[revisionId - 2];
                    }

                    // Every case below acts on Boards[0] only; a node type not listed is ignored,
                    // but DataChange still fires after the loop.
                    switch (nodeType)
                    {
                        case "BO":
                            // Only extrusions from index 1 up are filtered: polygonId 3 filters
                            // Extrusions[2], while polygonId 0 or 1 changes nothing but still
                            // refreshes the BO branch.
                            if (polygonId > 1)
                            {
                                if (FilterOut)
                                {
                                    objThisRevision.objECAD.Boards[0].Shape.Extrusions[polygonId - 1].FilterOut();
                                }
                                else
                                {
                                    objThisRevision.objECAD.Boards[0].Shape.Extrusions[polygonId - 1].FilterIn();
                                }
                            }
                            RefreshTree("BO", false, false);
                            break;
                        case "CO":
                            // Three levels: component ID 0 filters every component; instance 0
                            // filters a whole component, with -1 passed as the instance; otherwise
                            // one instance. Example: component 4, instance 2 becomes
                            // FilterCptInstance(3, 1, FilterOut).
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterAllComponents(FilterOut);
                            }
                            else if (instanceId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterCptInstance(componentId - 1, -1, FilterOut);
                            }
                            else
                            {
                                objThisRevision.objECAD.Boards[0].FilterCptInstance(componentId - 1, instanceId - 1, FilterOut);
                            }
                            RefreshTree("CO", false, false);
                            break;
                        // The first argument to FilterAllHoles separates the two hole lists: false
                        // here for non-plated, true in the PH case for plated.
                        case "NH":
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterAllHoles(false, FilterOut);
                            }
                            else
                            {
                                if (FilterOut)
                                {
                                    objThisRevision.objECAD.Boards[0].NonPlatedHoles[componentId - 1].FilterOut();
                                }
                                else
                                {
                                    objThisRevision.objECAD.Boards[0].NonPlatedHoles[componentId - 1].FilterIn();
                                }
                            }
                            RefreshTree("NH", false, false);
                            break;
                        case "PH":
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterAllHoles(true, FilterOut);
                            }
                            else
                            {
                                if (FilterOut)
                                {
                                    objThisRevision.objECAD.Boards[0].PlatedHoles[componentId - 1].FilterOut();
                                }
                                else
                                {
                                    objThisRevision.objECAD.Boards[0].PlatedHoles[componentId - 1].FilterIn();
                                }
                            }
                            RefreshTree("PH", false, false);
                            break;
                        // This case and the keepout-like cases after it share one pattern and
                        // differ only in the ComponentType passed: ID 0 goes to FilterAllKeepouts,
                        // any other ID to FilterKeepout with a zero-based index.
                        case "CK":
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterAllKeepouts(clsBaseComponent.ComponentType.eComponent, FilterOut);
                            }
                            else
                            {
                                objThisRevision.objECAD.Boards[0].FilterKeepout(clsBaseComponent.ComponentType.eComponent, componentId - 1, FilterOut);
                            }
                            RefreshTree("CK", false, false);
                            break;
                        case "RK":
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterAllKeepouts(clsBaseComponent.ComponentType.eRoute, FilterOut);
                            }
                            else
                            {
                                objThisRevision.objECAD.Boards[0].FilterKeepout(clsBaseComponent.ComponentType.eRoute, componentId - 1, FilterOut);
                            }
                            RefreshTree("RK", false, false);
                            break;
                        case "VK":
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterAllKeepouts(clsBaseComponent.ComponentType.eVia, FilterOut);
                            }
                            else
                            {
                                objThisRevision.objECAD.Boards[0].FilterKeepout(clsBaseComponent.ComponentType.eVia, componentId - 1, FilterOut);
                            }
                            RefreshTree("VK", false, false);
                            break;
                        case "TK":
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterAllKeepouts(clsBaseComponent.ComponentType.ePad, FilterOut);
                            }
                            else
                            {
                                objThisRevision.objECAD.Boards[0].FilterKeepout(clsBaseComponent.ComponentType.ePad, componentId - 1, FilterOut);
                            }
                            RefreshTree("TK", false, false);
                            break;
                        case "PK":
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterAllKeepouts(clsBaseComponent.ComponentType.eFill, FilterOut);
                            }
                            else
                            {
                                objThisRevision.objECAD.Boards[0].FilterKeepout(clsBaseComponent.ComponentType.eFill, componentId - 1, FilterOut);
                            }
                            RefreshTree("PK", false, false);
                            break;
                        case "SK":
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterAllKeepouts(clsBaseComponent.ComponentType.eVoid, FilterOut);
                            }
                            else
                            {
                                objThisRevision.objECAD.Boards[0].FilterKeepout(clsBaseComponent.ComponentType.eVoid, componentId - 1, FilterOut);
                            }
                            RefreshTree("SK", false, false);
                            break;
                        case "HK":
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterAllKeepouts(clsBaseComponent.ComponentType.eHole, FilterOut);
                            }
                            else
                            {
                                objThisRevision.objECAD.Boards[0].FilterKeepout(clsBaseComponent.ComponentType.eHole, componentId - 1, FilterOut);
                            }
                            RefreshTree("HK", false, false);
                            break;
                        case "SM":
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterAllKeepouts(clsBaseComponent.ComponentType.eSolderMask, FilterOut);
                            }
                            else
                            {
                                objThisRevision.objECAD.Boards[0].FilterKeepout(clsBaseComponent.ComponentType.eSolderMask, componentId - 1, FilterOut);
                            }
                            RefreshTree("SM", false, false);
                            break;
                        case "CI":
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterAllKeepouts(clsBaseComponent.ComponentType.eComponentInsert, FilterOut);
                            }
                            else
                            {
                                objThisRevision.objECAD.Boards[0].FilterKeepout(clsBaseComponent.ComponentType.eComponentInsert, componentId - 1, FilterOut);
                            }
                            RefreshTree("CI", false, false);
                            break;
                        case "RI":
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterAllKeepouts(clsBaseComponent.ComponentType.eRouteInsert, FilterOut);
                            }
                            else
                            {
                                objThisRevision.objECAD.Boards[0].FilterKeepout(clsBaseComponent.ComponentType.eRouteInsert, componentId - 1, FilterOut);
                            }
                            RefreshTree("RI", false, false);
                            break;
                        case "CG":
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterAllKeepouts(clsBaseComponent.ComponentType.eComponentGroup, FilterOut);
                            }
                            else
                            {
                                objThisRevision.objECAD.Boards[0].FilterKeepout(clsBaseComponent.ComponentType.eComponentGroup, componentId - 1, FilterOut);
                            }
                            RefreshTree("CG", false, false);
                            break;
                        case "OO":
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterAllKeepouts(clsBaseComponent.ComponentType.eOblong, FilterOut);
                            }
                            else
                            {
                                objThisRevision.objECAD.Boards[0].FilterKeepout(clsBaseComponent.ComponentType.eOblong, componentId - 1, FilterOut);
                            }
                            RefreshTree("OO", false, false);
                            break;
                        // Traces, pads, areas and vias each have their own whole-group and
                        // single-item filter calls instead of the keepout pair.
                        case "TR":
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterAllTraces(FilterOut);
                            }
                            else
                            {
                                objThisRevision.objECAD.Boards[0].FilterTrace(componentId - 1, FilterOut);
                            }
                            RefreshTree("TR", false, false);
                            break;
                        case "PD":
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterAllPads(FilterOut);
                            }
                            else
                            {
                                objThisRevision.objECAD.Boards[0].FilterPad(componentId - 1, FilterOut);
                            }
                            RefreshTree("PD", false, false);
                            break;
                        case "FA":
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterAllAreas(FilterOut);
                            }
                            else
                            {
                                objThisRevision.objECAD.Boards[0].FilterArea(componentId - 1, FilterOut);
                            }
                            RefreshTree("FA", false, false);
                            break;
                        case "VA":
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterAllVias(FilterOut);
                            }
                            else
                            {
                                objThisRevision.objECAD.Boards[0].FilterVia(componentId - 1, FilterOut);
                            }
                            RefreshTree("VA", false, false);
                            break;
                        // Notes, like single holes, are filtered by calling FilterOut or FilterIn
                        // on the element itself.
                        case "NN":
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.Boards[0].FilterAllNotes(FilterOut);
                            }
                            else
                            {
                                if (FilterOut)
                                {
                                    objThisRevision.objECAD.Boards[0].Notes[componentId - 1].FilterOut();
                                }
                                else
                                {
                                    objThisRevision.objECAD.Boards[0].Notes[componentId - 1].FilterIn();
                                }
                            }
                            RefreshTree("NN", false, false);
                            break;
                        // Layers work on visibility, the inverse of filtering: filtering out sets
                        // visible to false, and ID 0 shows or hides every layer through
                        // ShowAllLayers.
                        case "LY":
                            if (componentId == 0)
                            {
                                objThisRevision.objECAD.ShowAllLayers(!FilterOut);
                            }
                            else
                            {
                                objThisRevision.objECAD.Layers[componentId - 1].visible = !FilterOut;
                            }
                            RefreshTree("LY", false, false);
                            break;
                    }
                }
                // Raised once after the loop, carrying the node type of the last selected item
                // processed.
                DataChange?.Invoke(nodeType);
            }

            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// Only the filtered-tree branch also checks that tree's Visible flag before raising
        /// ZoomSelected.
        /// </summary>
        private void mnuZoomSelection_Click(System.Object sender, System.EventArgs e)
        {
            if (tvECAD.Visible)
            {
                if (tvECAD.SelectedNode != null)
                {
                    ZoomSelected?.Invoke();
                }
            }
            else
            {
                if ((tvECADFiltered != null) && tvECADFiltered.Visible)
                {
                    if (tvECADFiltered.SelectedNode != null)
                    {
                        ZoomSelected?.Invoke();
                    }
                }
            }
        }

        /// <summary>
        /// ZoomExtents is checked for subscribers before it is raised.
        /// </summary>
        private void mnuZoomFit_Click(System.Object sender, System.EventArgs e)
        {
            if (ZoomExtents != null)
            {
                ZoomExtents();
            }
        }

        /// <summary>
        /// Collects a name and current reference designator for every instance of every component
        /// on Boards[0] of the latest revision, lets the user edit them in a dialog, and on OK
        /// writes back each non-empty new value.
        /// </summary>
        private void mnuEditRedDesignator_Click(System.Object sender, System.EventArgs e)
        {
            // The list is cleared first so it holds only the instances that exist now.
            objRefDesInfoList.Clear();
            for (int i = 0; i < objRevisions.latest.objECAD.Boards[0].nComponents; i++)
            {
                for (int j = 0; j < objRevisions.latest.objECAD.Boards[0].Components[i].nInstances; j++)
                {
                    RefDesInformation objRefDesInfo = new RefDesInformation();
                    objRefDesInfo.componentName = objRevisions.latest.objECAD.Boards[0].Components[i].Name;
                    objRefDesInfo.oldRefDes = objRevisions.latest.objECAD.Boards[0].Components[i].Instances[j].RefDes;
                    objRefDesInfoList.Add(objRefDesInfo);
                }
            }

            // The list is handed over by ref, and newRefDes is read from its entries after the
            // dialog closes.
            RefDesignatorEditForm objRefDesignatorEditForm = new RefDesignatorEditForm(ref objRefDesInfoList);
            if (DialogResult.OK == objRefDesignatorEditForm.ShowDialog())
            {
                for (int i = 0; i < objRefDesInfoList.Count; i++)
                {
                    for (int j = 0; j < objRevisions.latest.objECAD.Boards[0].nComponents; j++)
                    {
                        for (int k = 0; k < objRevisions.latest.objECAD.Boards[0].Components[j].nInstances; k++)
                        {
                            // An entry matches an instance only when both the old designator and
                            // the component name agree, so equal designators under different
                            // components are told apart. Example: an entry for component "C0805"
                            // with old "R1" and new "R10" renames only that component's R1.
                            if ((objRefDesInfoList[i].oldRefDes == objRevisions.latest.objECAD.Boards[0].Components[j].Instances[k].RefDes &&
                                objRefDesInfoList[i].componentName == objRevisions.latest.objECAD.Boards[0].Components[j].Name) &&
                                !(string.IsNullOrEmpty(objRefDesInfoList[i].newRefDes)))
                            {
                                // The old-to-new pair is recorded before the instance is
                                // overwritten, because the key is read from the instance itself.
                                RefDesPairList.Add(objRevisions.latest.objECAD.Boards[0].Components[j].Instances[k].RefDes, objRefDesInfoList[i].newRefDes);
                                objRevisions.latest.objECAD.Boards[0].Components[j].Instances[k].RefDes = objRefDesInfoList[i].newRefDes;
                                // This break leaves only the instance loop, so the search still
                                // goes on through the remaining components for the same entry.
                                break;
                            }
                        }
                    }
                }

                // Raised only when the dialog returned OK.
                UpdateRefDes?.Invoke();
            }
        }

        private void mnuSortAsc_Click(System.Object sender, System.EventArgs e)
        {
            SortAscending();
        }

        private void mnuSortDsc_Click(System.Object sender, System.EventArgs e)
        {
            SortDescending();
        }

        /// <summary>
        /// A find dialog is created only when none exists or the last one was disposed; a reused
        /// dialog keeps the tree it was created with, even if the other tree is now the visible
        /// one.
        /// </summary>
        private void mnuFind_Click(System.Object sender, System.EventArgs e)
        {
            if (tvECAD.Visible)
            {
                if (findDlg == null || findDlg.IsDisposed)
                {
                    findDlg = new frmFind("CircuitWorks", tvECAD);
                }
            }
            else
            {
                if (findDlg == null || findDlg.IsDisposed)
                {
                    findDlg = new frmFind("CircuitWorks", tvECADFiltered);
                }
            }
            findDlg.Show();
        }

        /// <summary>
        /// Properties is raised only when the visible tree has a selected node; the filtered tree
        /// is null-checked first.
        /// </summary>
        private void mnuProperties_Click(System.Object sender, System.EventArgs e)
        {
            if (tvECAD.Visible)
            {
                if (tvECAD.SelectedNode != null)
                {
                    Properties?.Invoke();
                }
            }
            else
            {
                if (tvECADFiltered != null)
                {
                    if (tvECADFiltered.SelectedNode != null)
                    {
                        Properties?.Invoke();
                    }
                }
            }
        }

        /// <summary>
        /// Same gating as mnuProperties_Click, but raises BuildinCAD.
        /// </summary>
        private void mnuBuildinCAD_Click(System.Object sender, System.EventArgs e)
        {
            if (tvECAD.Visible)
            {
                if (tvECAD.SelectedNode != null)
                {
                    BuildinCAD?.Invoke();
                }
            }
            else
            {
                if ((tvECADFiltered != null))
                {
                    if (tvECADFiltered.SelectedNode != null)
                    {
                        BuildinCAD?.Invoke();
                    }
                }
            }
        }

        /// <summary>
        /// Decodes the selected node's Tag into revision, type and one-based IDs, then passes
        /// zero-based IDs and revisionID - 2 to objRevisions. Example: revision 4, component 3,
        /// instance 1 becomes AcceptRejectChange(type, 2, 2, 0, true, ...).
        /// </summary>
        private void mnuAcceptChange_Click(System.Object sender, System.EventArgs e)
        {
            int revisionID = 0;
            string cptType = "";
            int cptID = 0;
            int instID = 0;
            int extrudeID = 0;

            if (tvECAD.Visible)
            {
                // SelectedNode is read without a null check here.
                GetInfoFromTag(Convert.ToString(tvECAD.SelectedNode.Tag), ref revisionID, ref cptType, ref cptID, ref instID, ref extrudeID);
            }
            else if (tvECADFiltered != null)
            {
                GetInfoFromTag(Convert.ToString(tvECADFiltered.SelectedNode.Tag), ref revisionID, ref cptType, ref cptID, ref instID, ref extrudeID);
            }

            // Only a concrete revision (above 2) is accepted; for 0, 1 or 2 nothing changes, but
            // the tree is still refreshed and both events below still fire.
            if (revisionID > 2) // 0=Proposed, 1=Original, 2=Latest
            {
                // An RV node accepts the whole revision; the longer overload with the IDX3
                // arguments is used only when UseNewIDX3Project is on.
                if (cptType == "RV")
                {
                    if (clsOptions.Instance.UseNewIDX3Project)
                    {
                        objRevisions.AcceptRejectRevision(revisionID - 2, true, true, false, true, clsOptions.Instance.UseNewIDX3Project, false, clsOptions.Instance.NewIDX3ECADPARTNER);
                    }
                    else
                    {
                        objRevisions.AcceptRejectRevision(revisionID - 2, true, true, false, true);
                    }
                }
                else if (cptType == "BO")
                {
                    objRevisions.AcceptRejectChange(cptType, revisionID - 2, cptID - 1, instID - 1, true, false, true, true, clsOptions.Instance.UseNewIDX3Project, extrudeID);
                }
                else if (clsOptions.Instance.UseParentChildAssociation)
                {
                    bool isParentChildAssoication;
                    isParentChildAssoication = objRevisions.CheckParentChildAssociation(cptType, revisionID - 2,
                        cptID - 1, instID - 1, true);
                    if (isParentChildAssoication)
                    {
                        objRevisions.AcceptRejectChange(cptType, revisionID - 2, cptID - 1, instID - 1, true, false, true, true,
                                                        clsOptions.Instance.UseNewIDX3Project, -1, isParentChildAssoication,
                                                        clsOptions.Instance.NewIDX3ECADPARTNER);
                    }

                }
                else
                {
                    objRevisions.AcceptRejectChange(cptType, revisionID - 2, cptID - 1, instID - 1, true, false, true, true, clsOptions.Instance.UseNewIDX3Project);
                }
            }
            // The tree is rebuilt in full, with an empty type, because accepting can change any
            // branch.
            RefreshTree("", false, false);
            DataMajorChange?.Invoke();
            ChangeAccepted?.Invoke(revisionID);
        }

        /// <summary>
        /// Same decoding and branch structure as mnuAcceptChange_Click with the accept flag false.
        /// Here the RV case always uses the IDX3 overload, and DataMajorChange is not raised.
        /// </summary>
        private void mnuRejectChange_Click(System.Object sender, System.EventArgs e)
        {
            int revisionID = 0;
            string cptType = "";
            int cptID = 0;
            int instID = 0;
            int extrudeID = 0;

            if (tvECAD.Visible)
            {
                GetInfoFromTag(Convert.ToString(tvECAD.SelectedNode.Tag), ref revisionID, ref cptType, ref cptID, ref instID, ref extrudeID);
            }
            else if (tvECADFiltered != null)
            {
                GetInfoFromTag(Convert.ToString(tvECADFiltered.SelectedNode.Tag), ref revisionID, ref cptType, ref cptID, ref instID, ref extrudeID);
            }

            // Nothing is rejected unless the node belongs to a concrete revision; the refresh and
            // ChangeRejected still run either way.
            if (revisionID > 2) // 0=Proposed, 1=Original, 2=Latest, else rNNN
            {
                if (cptType == "RV")
                {
                    objRevisions.AcceptRejectRevision(revisionID - 2, false, true, false, true, clsOptions.Instance.UseNewIDX3Project, false, clsOptions.Instance.NewIDX3ECADPARTNER);
                }
                else if (cptType == "BO")
                {
                    objRevisions.AcceptRejectChange(cptType, revisionID - 2, cptID - 1, instID - 1, false, false, true, true, clsOptions.Instance.UseNewIDX3Project, extrudeID);
                }
                else if (clsOptions.Instance.UseParentChildAssociation)
                {
                    bool isParentChildAssoication;
                    isParentChildAssoication = objRevisions.CheckParentChildAssociation(cptType, revisionID - 2,
                        cptID - 1, instID - 1, false);
                    if (isParentChildAssoication)
                    {
                        objRevisions.AcceptRejectChange(cptType, revisionID - 2, cptID - 1, instID - 1, false, false, true, true,
                                                        clsOptions.Instance.UseNewIDX3Project, -1, isParentChildAssoication,
                                                        clsOptions.Instance.NewIDX3ECADPARTNER);
                    }

                }
                else
                {
                    objRevisions.AcceptRejectChange(cptType, revisionID - 2, cptID - 1, instID - 1, false, false, true, true, clsOptions.Instance.UseNewIDX3Project);
                }
            }
            RefreshTree("", false, false);

            ChangeRejected?.Invoke(revisionID);
        }

        /// <summary>
        /// Only a concrete revision can be undone, and the refresh and both events happen only when
        /// UndoChange reports success.
        /// </summary>
        private void mnuUndoChange_Click(System.Object sender, System.EventArgs e)
        {
            int revisionID = 0;
            string cptType = "";
            int cptID = 0;
            int instID = 0;
            int extrudeID = 0;

            if (tvECAD.Visible)
            {
                GetInfoFromTag(Convert.ToString(tvECAD.SelectedNode.Tag), ref revisionID, ref cptType, ref cptID, ref instID, ref extrudeID);
            }
            else if (tvECADFiltered != null)
            {
                GetInfoFromTag(Convert.ToString(tvECADFiltered.SelectedNode.Tag), ref revisionID, ref cptType, ref cptID, ref instID, ref extrudeID);
            }

            if (revisionID > 2) // 0=Proposed, 1=Original, 2=Latest, else rNNN
            {
                if (objRevisions.UndoChange(revisionID - 2))
                {
                    RefreshTree("", false, false);
                    DataMajorChange?.Invoke();
                    ChangeUndone?.Invoke(revisionID);
                }
            }
        }

        /// <summary>
        /// Unlike the accept, reject and undo handlers, this one checks for a selected node before
        /// decoding the tag.
        /// </summary>
        private void mnuAnimate_Click(System.Object sender, System.EventArgs e)
        {
            int revisionID = 0;
            string cptType = "";
            int cptID = 0;
            int instID = 0;
            int extrudeID = 0;

            if (tvECAD.Visible)
            {
                if (tvECAD.SelectedNode != null)
                {
                    GetInfoFromTag(Convert.ToString(tvECAD.SelectedNode.Tag), ref revisionID, ref cptType, ref cptID, ref instID, ref extrudeID);
                }
            }
            else
            {
                if (tvECADFiltered.SelectedNode != null)
                {
                    GetInfoFromTag(Convert.ToString(tvECADFiltered.SelectedNode.Tag), ref revisionID, ref cptType, ref cptID, ref instID, ref extrudeID);
                }
            }

            // Only the revision is shifted to zero-based; the component and instance IDs are
            // passed on one-based as they came from the tag.
            if ((Animate != null) && revisionID > 2)
            {
                Animate(revisionID - 2, cptType, cptID, instID);
            }
        }

        /// <summary>
        /// Cancels label editing except on three kinds of node: a component instance (instance ID
        /// above 0) with revision ID below 2, or a single non-plated or plated hole in any
        /// revision.
        /// </summary>
        private void tvECAD_BeforeLabelEdit(System.Object sender, System.Windows.Forms.NodeLabelEditEventArgs e)
        {
            int revisionID = 0;
            string cptType = "";
            int cptID = 0;
            int instID = 0;
            int extrudeID = 0;

            GetInfoFromTag(e.Node.Tag.ToString(), ref revisionID, ref cptType, ref cptID, ref instID, ref extrudeID);
            if (!((cptType == "CO") && (instID > 0) && (revisionID < 2)))
            {
                if (!((cptType == "NH") && cptID > 0))
                {
                    if (!((cptType == "PH") && cptID > 0))
                        e.CancelEdit = true;
                }
            }
        }

        /// <summary>
        /// Validates and applies a finished label edit: component instances get a new reference
        /// designator, and single holes get a custom name. Any exception inside is swallowed.
        /// </summary>
        private void tvECAD_AfterLabelEdit(System.Object sender, System.Windows.Forms.NodeLabelEditEventArgs e)
        {
            string strRefDes = null;

            try
            {
                // A null Label means no new text came back from the edit, so nothing is applied.
                if (e.Label != null)
                {
                    int revisionID = 0;
                    string cptType = "";
                    int cptID = 0;
                    int instID = 0;
                    int extrudeID = 0;

                    GetInfoFromTag(Convert.ToString(e.Node.Tag), ref revisionID, ref cptType, ref cptID, ref instID, ref extrudeID);

                    // Labels are stored upper-cased, so "r12" becomes "R12".
                    strRefDes = e.Label.ToUpper();

                    if (!(string.IsNullOrEmpty(strRefDes)))
                    {
                        if (cptType == "CO")
                        {
                            // A designator counts as usual when it is one letter followed only by
                            // digits and is at least two characters long: "R12" passes, while "R"
                            // (too short) and "U1A" (letter after digits) need confirmation, with
                            // No as the default button.
                            if (((!Regex.IsMatch(strRefDes, "^[A-Z][0-9]*$")) || (strRefDes.Length < 2)))
                            {
                                if (DialogResult.Yes != MessageBox.Show(this, clsLanguage.langStr(clsLanguage.StringID.IStringConfirmUnusualRefDes, ref strRefDes), "CircuitWorks", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2))
                                {
                                    e.CancelEdit = true;
                                    return;
                                }
                            }
                            // The edit is always written to the latest revision, which matches
                            // BeforeLabelEdit only allowing component edits with revision ID below
                            // 2.
                            objRevisions.latest.objECAD.Boards[0].Components[cptID - 1].Instances[instID - 1].RefDes = strRefDes;

                            NodeChanged?.Invoke(revisionID, cptType, cptID, instID);
                        }
                        else if (cptType == "NH")
                        {
                            objRevisions.latest.objECAD.Boards[0].NonPlatedHoles[cptID - 1].customName = strRefDes;
                            // After a hole's custom name changes, UpdateHoleNames runs.
                            UpdateHoleNames();
                        }
                        else if (cptType == "PH")
                        {
                            objRevisions.latest.objECAD.Boards[0].PlatedHoles[cptID - 1].customName = strRefDes;
                            UpdateHoleNames();
                        }
                    }
                    else
                    {
                        // An empty name is refused with a warning and the edit is cancelled.
                        MessageBox.Show(this, clsLanguage.langStr(clsLanguage.StringID.IStringNameCannotBeEmpty), "CircuitWorks", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        e.CancelEdit = true;
                    }
                }
            }
            catch
            {
                // handle known issue with the label and text getting jumbled after editing
            }
        }

        /// <summary>
        /// F3 steps forward and Shift+F3 backward through the shared find results, and the node
        /// found is selected in tvECAD. Modifiers must be exactly Shift, so Ctrl+Shift+F3 steps
        /// forward.
        /// </summary>
        private void tvECAD_KeyUp(System.Object sender, System.Windows.Forms.KeyEventArgs e)
        {
            try
            {
                if (e.KeyCode == Keys.F3)
                {
                    TreeNode tvNode = null;
                    if (e.Modifiers == Keys.Shift)
                        tvNode = frmFind.GetPreviousResult();
                    else
                        tvNode = frmFind.GetNextResult();
                    if (tvNode != null)
                        tvECAD.SelectedNode = tvNode;
                }
            }
            catch
            {
                // handle issue with tag coming back empty, seems to happen sometimes if you try to browse multiple find results too quickly
            }
        }

        /// <summary>
        /// A right click first selects the node under the pointer, so the menu commands act on that
        /// node; a click on empty space passes null from GetNodeAt.
        /// </summary>
        private void tvECAD_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                rightButtonClicked = true;
                tvECAD.SelectedNode = tvECAD.GetNodeAt(e.X, e.Y);

            }
            else
            {
                rightButtonClicked = false;
            }
        }

        /// <summary>
        /// Handles Ctrl-click deselection for the multi-select set m_coll. The modifier tests use
        /// equality, so Ctrl+Shift counts as neither Ctrl nor Shift.
        /// </summary>
        private void tvECAD_BeforeSelect(object sender, TreeViewCancelEventArgs e)
        {
            bool ctrlPressed = (Control.ModifierKeys == Keys.Control) ? true : false;
            bool shiftPressed = (Control.ModifierKeys == Keys.Shift) ? true : false;

            // Ctrl-clicking a node already in m_coll while lShowninCW is set cancels the
            // selection, clears the painted highlight, drops the node from the set and repaints
            // the rest.
            if (lShowninCW == true && ctrlPressed == true)
            {
                if (m_coll.Contains(e.Node))
                {
                    e.Cancel = true;
                    removePaintFromNodes();
                    m_coll.Remove(e.Node);
                    paintSelectedNodes(true);
                    return;
                }
            }
            // m_lastNode always follows the clicked node, while m_firstNode changes only when
            // Shift is not held, so a Shift-click keeps the earlier first node.
            m_lastNode = e.Node;
            if (shiftPressed == false)
                m_firstNode = e.Node;
            doubleSelect = false;
        }
    }
}
