/*
 * Updates the images and labels of tree nodes from the first board of a revision's ECAD model,
 * with one method for each kind of node: components and their placements, the board and its
 * extrusions, keepouts of each type, traces, and pads. Each method takes the revision, the node to
 * update and one or two indices, where 0 marks a group node and any other value is a 1-based
 * position in the matching list. The shared lShowRevisions flag chooses between images that show
 * review state and images that show filter state. Every image is written to both ImageIndex and
 * SelectedImageIndex, so a node looks the same whether or not it is selected. Labels change only
 * when the caller passes refreshNames or refreshRefDes. Any exception inside a method is caught
 * and shown in a message box.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using DevComponents.DotNetBar;
using cwLanguage;
using cwUDTDEF;
using cwOPTDEF;

namespace cwUDTTree
{
	//********************************************************************************
	public partial class ctlUDTTree : UserControl
	{
        #region "Private Methods"
        //----------------------------------------------------------------------------
        private void RefreshComponentNode(clsRevision objCurrentRevision, int cpt, int inst, System.Windows.Forms.TreeNode childnode, bool refreshNames, bool refreshRefDes)
        {
            // The cpt and inst arguments are 1-based positions in the board's component list and
            // in that component's instances; 0 means the node is the level above, so 0/0 is the
            // group node that counts all components. Only Boards[0] is ever read.
            try
            {
                // An inst of 0 means the node is a component or the component group; any other
                // value means it is a placement (instance) node under component cpt.
                if (inst == 0)//Component node
                {
                    // This branch calls only summary methods on the revision and on Boards[0] and
                    // never reads Components[cpt - 1], so it needs no null guard.
                    if (cpt == 0)//Count component node
                    {
                        // In revision mode the icon shows the review state over every component.
                        // Otherwise it shows whether the filter hides all components.
                        if (lShowRevisions)
                        {
                            // The review summary comes from the revision object, while the filter
                            // summary below comes from Boards[0]. Only the two all-or-nothing
                            // results have images of their own. A mix of accepted and rejected
                            // components, or an unreviewed list, falls through to the plain
                            // Component image.
                            switch (objCurrentRevision.AreAllComponentsAccepted())
                            {
                                case clsInstance.RevisionStatus.ALL_ACCEPTED:
                                    {
                                        childnode.ImageIndex = (int)ctlUDTTree.enmImages.ComponentAcceptedAll;
                                        childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.ComponentAcceptedAll;
                                        break;
                                    }
                                case clsInstance.RevisionStatus.ALL_REJECTED:
                                    {
                                        childnode.ImageIndex = (int)ctlUDTTree.enmImages.ComponentRejectedAll;
                                        childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.ComponentRejectedAll;
                                        // ForeColor is set to gray here but never set back in this
                                        // method, so a node stays gray after its state changes
                                        // until something else resets it.
                                        childnode.ForeColor = Color.Gray;
                                        break;
                                    }
                                default:
                                    {
                                        childnode.ImageIndex = (int)ctlUDTTree.enmImages.Component;
                                        childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.Component;
                                        break;
                                    }
                            }
                        }
                        else
                        {
                            // In filter mode review state is ignored. A true result swaps in the
                            // all-filtered image. Partial filtering, or none at all, keeps the
                            // plain Component image, so the group gives no sign that only some
                            // components are hidden.
                            if (objCurrentRevision.objECAD.Boards[0].AreAllComponentsFiltered() == true)
                            {
                                childnode.ImageIndex = (int)ctlUDTTree.enmImages.ComponentAllFiltered;
                                childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.ComponentAllFiltered;
                            }
                            else
                            {
                                childnode.ImageIndex = (int)ctlUDTTree.enmImages.Component;
                                childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.Component;
                            }
                        }

                        // The number comes from the board's nComponentInstances call. The text is
                        // assigned whenever refreshNames is true, without comparing it to the
                        // current text. For example, a result of 12 gives the localized caption
                        // followed by " (12)".
                        if (refreshNames)
                        { childnode.Text = cwLanguage.clsLanguage.langStr(581) + " (" + objCurrentRevision.objECAD.Boards[0].nComponentInstances().ToString() + ")"; }

                    }
                    else//Component node
                    {
                        // s is assigned and read only inside the refreshNames block below, so
                        // nothing outside that block depends on it.
                        string s;

                        // Leaves the node unchanged when the component slot is still empty, before
                        // the icon or label is touched.
                        if (objCurrentRevision.objECAD.Boards[0].Components[cpt - 1] == null)//should only happen if designer pays around with the tree before we create it
                        { return; }

                        // A zero height takes priority over build status. Such a component gets
                        // the no-height icon whatever its build status is.
                        if (objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Height == 0)
                        {
                            // Every component image comes in a pair: COMPONENT_3D picks the 3D
                            // variant and any other type picks the flat one. The same pairing
                            // repeats in each build-status case and again in the filter block. A
                            // new type that needs its own images therefore has to be handled in
                            // each of those places.
                            if (objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Type == clsBaseComponent.ComponentType.COMPONENT_3D)
                            {
                                childnode.ImageIndex = (int)ctlUDTTree.enmImages.Component3DPlaced_NoHeight;
                                childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.Component3DPlaced_NoHeight;
                            }
                            else
                            {
                                childnode.ImageIndex = (int)ctlUDTTree.enmImages.ComponentPlaced_NoHeight;
                                childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.ComponentPlaced_NoHeight;
                            }
                        }
                        else
                        {
                            // This build-status icon is only a base. The revision or filter block
                            // below may replace it, so that block has to stay after this one.
                            switch (objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Buildstatus)
                            {
                                // NOT_PRESSENT shows the deleted image, PRESSENT the placed image,
                                // and any other status the unknown-placement image. For example, a
                                // flat component with height 5 and status NOT_PRESSENT gets
                                // ComponentDeleted, unless the review or filter block below
                                // replaces it.
                                case clsBaseComponent.enmBuildStatus.NOT_PRESSENT:
                                    {
                                        if (objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Type == clsBaseComponent.ComponentType.COMPONENT_3D)
                                        {
                                            childnode.ImageIndex = (int)ctlUDTTree.enmImages.Component3DDeleted;
                                            childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.Component3DDeleted;
                                        }
                                        else
                                        {
                                            childnode.ImageIndex = (int)ctlUDTTree.enmImages.ComponentDeleted;
                                            childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.ComponentDeleted;
                                        }
                                        break;
                                    }
                                case clsBaseComponent.enmBuildStatus.PRESSENT:
                                    {
                                        if (objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Type == clsBaseComponent.ComponentType.COMPONENT_3D)
                                        {
                                            childnode.ImageIndex = (int)ctlUDTTree.enmImages.Component3DPlaced;
                                            childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.Component3DPlaced;
                                        }
                                        else
                                        {
                                            // A present flat component reuses the plain Component
                                            // image, which the group node also uses, instead of
                                            // having a placed image of its own.
                                            childnode.ImageIndex = (int)ctlUDTTree.enmImages.Component;
                                            childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.Component;
                                        }
                                        break;
                                    }
                                // The default catches UNKNOWN and any status other than the two
                                // named cases, so a value added to enmBuildStatus lands here with
                                // no further change.
                                default:
                                    {
                                        if (objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Type == clsBaseComponent.ComponentType.COMPONENT_3D)
                                        {
                                            childnode.ImageIndex = (int)ctlUDTTree.enmImages.Component3DPlacedUnknown;
                                            childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.Component3DPlacedUnknown;
                                        }
                                        else
                                        {
                                            childnode.ImageIndex = (int)ctlUDTTree.enmImages.ComponentPlacedUnknown;
                                            childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.ComponentPlacedUnknown;
                                        }
                                        break;
                                    }
                            }
                        }

                        // Label rule: TreeDisplayPrimary 1 puts the part number first and any
                        // other value puts the name first. TreeDisplaySecondary 0 adds nothing, 1
                        // adds the name, and any other value adds the part number.
                        if (refreshNames)
                        {
                            //build up the string, there's two parts, primary and secondary and the
                            //delimited thing
                            if (clsLocalOptions.Instance.TreeDisplayPrimary == 1)//part number
                            { s = objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].PartNumber; }
                            else
                            { s = objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Name; }

                            // With secondary 0 the label is only the primary field; for example,
                            // the name "R1" alone when primary is anything but 1. The options are
                            // read from the shared clsLocalOptions.Instance on every call, so a
                            // change to them shows on the next refresh that has refreshNames set.
                            if (clsLocalOptions.Instance.TreeDisplaySecondary != 0)//none
                            {
                                // Delimiter codes are 1 hyphen, 2 parentheses, 3 brackets, 4 space
                                // and 5 none; any other value uses an underscore. For example,
                                // part number "R0603", name "R1", primary 1, secondary 1 and
                                // delimiter 2 give "R0603 (R1)".
                                switch (clsLocalOptions.Instance.TreeDisplayDelimiter)
                                {
                                    // Every delimiter case repeats the same choice between Name
                                    // and PartNumber. A change to which field the secondary
                                    // setting adds has to be made in all six cases.
                                    case 1://hyphen
                                        {
                                            // Secondary 1 appends the name, and any other non-zero
                                            // value appends the part number. With primary 0,
                                            // secondary 2 and this hyphen case, name "R1" and part
                                            // number "R0603" give "R1-R0603".
                                            if (clsLocalOptions.Instance.TreeDisplaySecondary == 1)//name
                                            { s += "-" + objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Name; }
                                            else
                                            { s += "-" + objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].PartNumber; }
                                            break;
                                        }
                                    case 2://parenthesis
                                        {
                                            // Parentheses carry a leading space, so the same
                                            // fields give "R1 (R0603)".
                                            if (clsLocalOptions.Instance.TreeDisplaySecondary == 1)
                                            { s += " (" + objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Name + ")"; }
                                            else
                                            { s += " (" + objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].PartNumber + ")"; }
                                            break;
                                        }
                                    case 3://brackets
                                        {
                                            // Brackets follow the parenthesis pattern, so the same
                                            // fields give "R1 [R0603]".
                                            if (clsLocalOptions.Instance.TreeDisplaySecondary == 1)
                                            { s += " [" + objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Name + "]"; }
                                            else
                                            { s += " [" + objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].PartNumber + "]"; }
                                            break;
                                        }
                                    case 4://space
                                        {
                                            // A single space joins the fields, which gives "R1
                                            // R0603".
                                            if (clsLocalOptions.Instance.TreeDisplaySecondary == 1)
                                            { s += " " + objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Name; }
                                            else
                                            { s += " " + objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].PartNumber; }
                                            break;
                                        }
                                    case 5://no delimiter
                                        {
                                            // With no delimiter the fields run together, which
                                            // gives "R1R0603".
                                            if (clsLocalOptions.Instance.TreeDisplaySecondary == 1)
                                            { s += objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Name; }
                                            else
                                            { s += objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].PartNumber; }
                                            break;
                                        }
                                    default:
                                        {
                                            // The underscore covers 0, any negative value and any
                                            // value above 5, which gives "R1_R0603" for the same
                                            // fields.
                                            if (clsLocalOptions.Instance.TreeDisplaySecondary == 1)
                                            { s += "_" + objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Name; }
                                            else
                                            { s += "_" + objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].PartNumber; }
                                            break;
                                        }
                                }
                            }

                            // The text is assigned only when it differs, so an unchanged label
                            // leaves the node alone.
                            if (childnode.Text != s)
                            {
                                // A refresh with refreshNames on an unchanged model therefore
                                // makes no Text assignment for component nodes, while the group
                                // node above is reassigned every time.
                                childnode.Text = s;
                            }
                        }

                        // This runs after the build-status icon. ALL_ACCEPTED and ALL_REJECTED
                        // replace that icon, and any other review state keeps it.
                        if (lShowRevisions)
                        {
                            // The per-component summary comes from the component's own
                            // AreAllInstancesAccepted. Because this block runs after the height
                            // check, a component with height 0 whose placements are all accepted
                            // shows the accepted image, not the no-height image.
                            switch (objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].AreAllInstancesAccepted())
                            {
                                case clsInstance.RevisionStatus.ALL_ACCEPTED:
                                    {
                                        // Accepted components use the same accepted-all image as
                                        // the component group node.
                                        childnode.ImageIndex = (int)ctlUDTTree.enmImages.ComponentAcceptedAll;
                                        childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.ComponentAcceptedAll;
                                        break;
                                    }
                                case clsInstance.RevisionStatus.ALL_REJECTED:
                                    {
                                        childnode.ImageIndex = (int)ctlUDTTree.enmImages.ComponentRejectedAll;
                                        childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.ComponentRejectedAll;
                                        // As on the group node, the all-rejected state is the only
                                        // one that changes the label color.
                                        childnode.ForeColor = Color.Gray;
                                        break;
                                    }
                                default:
                                    {
                                        break;
                                    }
                            }
                        }
                        else
                        {
                            // In filter mode the icon changes only when every instance of this
                            // component is filtered out. Otherwise the build-status icon chosen
                            // above stays. UNKNOWN build status gets its own filtered icon.
                            if (objCurrentRevision.objECAD.Boards[0].AreCptInstancesFiltered(cpt - 1) == true)
                            {
                                // The filtered image also replaces the zero-height image, so a
                                // component with height 0 whose instances are all filtered out
                                // shows as filtered. AreCptInstancesFiltered is given the 0-based
                                // cpt - 1, not the 1-based cpt this method receives.
                                if (objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Type == clsBaseComponent.ComponentType.COMPONENT_3D)
                                {
                                    // Only UNKNOWN has its own filtered variant. PRESSENT and
                                    // NOT_PRESSENT both map to the ordinary all-filtered image, so
                                    // a fully filtered component no longer shows whether it was
                                    // deleted.
                                    if (objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Buildstatus == clsBaseComponent.enmBuildStatus.UNKNOWN)
                                    {
                                        childnode.ImageIndex = (int)ctlUDTTree.enmImages.Component3DAllFiltered_Unknown;
                                        childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.Component3DAllFiltered_Unknown;
                                    }
                                    else
                                    {
                                        childnode.ImageIndex = (int)ctlUDTTree.enmImages.Component3DAllFiltered;
                                        childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.Component3DAllFiltered;
                                    }
                                }
                                else
                                {
                                    // The flat branch mirrors the 3D one with flat images and
                                    // applies the same UNKNOWN test to Buildstatus.
                                    if (objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Buildstatus == clsBaseComponent.enmBuildStatus.UNKNOWN)
                                    {
                                        childnode.ImageIndex = (int)ctlUDTTree.enmImages.ComponentAllFiltered_UNKNOWN;
                                        childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.ComponentAllFiltered_UNKNOWN;
                                    }
                                    else
                                    {
                                        childnode.ImageIndex = (int)ctlUDTTree.enmImages.ComponentAllFiltered;
                                        childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.ComponentAllFiltered;
                                    }
                                }
                            }
                        }
                    }
                }
                else//Instance node
                {
                    // Instance icons depend only on the instance's own state, not on the
                    // component's build status or height.
                    if (lShowRevisions)
                    {
                        // An instance node needs both indices in range: cpt - 1 into Components
                        // and inst - 1 into that component's Instances. An index that does not fit
                        // throws, and the catch below reports it in a message box before any image
                        // is changed.
                        switch (objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Instances[inst - 1].Status)
                        {
                            // While an instance is still unreviewed, the icon shows what kind of
                            // change it carries. CHANGED and ROTATED share the plain instance
                            // icon.
                            case clsInstance.RevisionStatus.UNKNOWN:
                                {
                                    // The change kind is read only while the status is UNKNOWN.
                                    // Once an instance is accepted or rejected, its image shows
                                    // only that decision, whatever kind of change it carries.
                                    switch (objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Instances[inst - 1].Changed)
                                    {
                                        case clsInstance.InstanceChanged.NEW:
                                            {
                                                childnode.ImageIndex = (int)ctlUDTTree.enmImages.InstanceNew;
                                                childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.InstanceNew;
                                                break;
                                            }
                                        case clsInstance.InstanceChanged.Changed:
                                            {
                                                childnode.ImageIndex = (int)ctlUDTTree.enmImages.Instance;
                                                childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.Instance;
                                                break;
                                            }
                                        case clsInstance.InstanceChanged.MOVED:
                                            {
                                                childnode.ImageIndex = (int)ctlUDTTree.enmImages.InstanceMoved;
                                                childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.InstanceMoved;
                                                break;
                                            }
                                        case clsInstance.InstanceChanged.ROTATED:
                                            {
                                                childnode.ImageIndex = (int)ctlUDTTree.enmImages.Instance;
                                                childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.Instance;
                                                break;
                                            }
                                        // A change kind with no case of its own shows the
                                        // Component image rather than an instance image.
                                        default:
                                            {
                                                childnode.ImageIndex = (int)ctlUDTTree.enmImages.Component;
                                                childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.Component;
                                                break;
                                            }
                                    }
                                    break;
                                }
                            // A rejected instance uses the same rejected image as a rejected
                            // component. Unlike rejected component and keepout nodes, its label is
                            // not grayed.
                            case clsInstance.RevisionStatus.ALL_REJECTED:
                                {
                                    childnode.ImageIndex = (int)ctlUDTTree.enmImages.ComponentRejectedAll;
                                    childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.ComponentRejectedAll;
                                    break;
                                }
                            // Every state other than UNKNOWN and ALL_REJECTED shows as accepted.
                            default:
                                {
                                    childnode.ImageIndex = (int)ctlUDTTree.enmImages.ComponentAcceptedAll;
                                    childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.ComponentAcceptedAll;
                                    break;
                                }
                        }

                        // The tooltip is refreshed only in revision mode. In filter mode the
                        // previous tooltip stays.
                        childnode.ToolTipText = GetTooltipTextFromNotes(objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Instances[inst - 1], false);
                    }
                    else
                    {
                        // In filter mode the component's Type chooses between the 3D and flat
                        // images, and the instance's own IsFilteredOut chooses between the
                        // filtered and plain images.
                        if (objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Type == clsBaseComponent.ComponentType.COMPONENT_3D)
                        {
                            if (objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Instances[inst - 1].IsFilteredOut() == true)
                            {
                                childnode.ImageIndex = (int)ctlUDTTree.enmImages.Instance3DIsFiltered;
                                childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.Instance3DIsFiltered;
                            }
                            else
                            {
                                childnode.ImageIndex = (int)ctlUDTTree.enmImages.Instance3D;
                                childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.Instance3D;
                            }
                        }
                        else
                        {
                            if (objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Instances[inst - 1].IsFilteredOut() == true)
                            {
                                childnode.ImageIndex = (int)ctlUDTTree.enmImages.InstanceIsFiltered;
                                childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.InstanceIsFiltered;
                            }
                            else
                            {
                                // An unfiltered flat instance shows the plain Instance image, the
                                // same one that unreviewed Changed and ROTATED instances get in
                                // revision mode.
                                childnode.ImageIndex = (int)ctlUDTTree.enmImages.Instance;
                                childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.Instance;
                            }
                        }
                    }

                    // The label is the reference designator and is written only when refreshRefDes
                    // is set and the text differs.
                    if (refreshRefDes == true && childnode.Text != objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Instances[inst - 1].RefDes)
                    { childnode.Text = objCurrentRevision.objECAD.Boards[0].Components[cpt - 1].Instances[inst - 1].RefDes; }
                }
            }
            catch (Exception ex)
            { MessageBox.Show("Error in tree ctlUDTTree RefreshComponentNode: " + ex.ToString()); }
        }
        //----------------------------------------------------------------------------
        private void RefreshBoardNode(clsRevision objCurrentRevision, int ext, System.Windows.Forms.TreeNode childnode)
        {
            // ext 0 means the board node itself, and any other value is read as a 1-based position
            // in Boards[0].Shape.Extrusions. This method takes no refreshNames flag and never
            // changes the node's text, color or tooltip; it changes only the images.
            try
            {
                if (ext == 0)//Board node
                {
                    if (lShowRevisions)
                    {
                        var status1 = objCurrentRevision.objECAD.Boards[0].Status;
                        if (objCurrentRevision.objECAD.Boards[0].Shape.nExtrusions == 1)
                        {
                            if (objCurrentRevision.objECAD.Boards[0].Shape.Extrusions[0].SingleInstance != null)
                            {
                                var status2 = objCurrentRevision.objECAD.Boards[0].Shape.Extrusions[0].SingleInstance.Status;
                            }
                        }

                        // The board node's review icon comes only from the board-level Status.
                        switch (objCurrentRevision.objECAD.Boards[0].Status)
                        {
                            // The board node has board-specific images. Any status other than all
                            // accepted or all rejected, such as an unreviewed board, shows the
                            // plain Board image.
                            case clsInstance.RevisionStatus.ALL_ACCEPTED:
                                {
                                    childnode.ImageIndex = (int)ctlUDTTree.enmImages.BoardAcceptedAll;
                                    childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.BoardAcceptedAll;
                                    break;
                                }
                            case clsInstance.RevisionStatus.ALL_REJECTED:
                                {
                                    childnode.ImageIndex = (int)ctlUDTTree.enmImages.BoardRejectedAll;
                                    childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.BoardRejectedAll;
                                    break;
                                }
                            default:
                                {
                                    childnode.ImageIndex = (int)ctlUDTTree.enmImages.Board;
                                    childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.Board;
                                    break;
                                }
                        }
                    }
                    else
                    {
                        // In filter mode a zero height is checked first. An UNKNOWN build status
                        // then shows the deleted icon.
                        if (objCurrentRevision.objECAD.Boards[0].Height == 0)
                        {
                            // In filter mode the board image depends only on height and build
                            // status, with no filter test. A board with height 0 shows the
                            // no-height image whatever its build status.
                            childnode.ImageIndex = (int)ctlUDTTree.enmImages.BoardPlaced_NoHeight;
                            childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.BoardPlaced_NoHeight;
                        }
                        else if (objCurrentRevision.objECAD.Boards[0].Buildstatus == clsBaseComponent.enmBuildStatus.UNKNOWN)
                        {
                            childnode.ImageIndex = (int)ctlUDTTree.enmImages.BoardDeleted;
                            childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.BoardDeleted;
                        }
                        else
                        {
                            // A nonzero height with any build status other than UNKNOWN ends here.
                            childnode.ImageIndex = (int)ctlUDTTree.enmImages.Board;
                            childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.Board;
                        }
                    }
                }
                else//board layer - Extrusion
                {
                    // The board status and each extrusion's SingleInstance status are both
                    // RevisionStatus values, so either one can feed the single switch below.
                    if (lShowRevisions)
                    {
                        // The board status is the fallback. An extrusion's own SingleInstance
                        // status is used only when that instance exists.
                        clsInstance.RevisionStatus status = objCurrentRevision.objECAD.Boards[0].Status;

                        // With several extrusions the node's own extrusion (ext-1) is used. With
                        // exactly one, entry 0 is used.
                        if (objCurrentRevision.objECAD.Boards[0].Shape.nExtrusions > 1 && ext > 0)
                        {
                            // For example, with three extrusions and ext 2,
                            // Extrusions[1].SingleInstance supplies the status when it exists.
                            // When it is null, the board status taken above stays.
                            if (objCurrentRevision.objECAD.Boards[0].Shape.Extrusions[ext - 1].SingleInstance != null)
                            {
                                status = objCurrentRevision.objECAD.Boards[0].Shape.Extrusions[ext - 1].SingleInstance.Status;
                            }
                        }
                        else if (objCurrentRevision.objECAD.Boards[0].Shape.nExtrusions == 1)
                        {
                            // When nExtrusions is 0 or less, neither branch runs and the board
                            // status is used unchanged.
                            if (objCurrentRevision.objECAD.Boards[0].Shape.Extrusions[0].SingleInstance != null)
                            {
                                status = objCurrentRevision.objECAD.Boards[0].Shape.Extrusions[0].SingleInstance.Status;
                            }
                        }

                        // status now holds the extrusion's own state if one was found, and the
                        // board's state otherwise. ALL_ACCEPTED and ALL_REJECTED map to extrusion
                        // images of their own, and every other value goes on to the change-kind
                        // check.
                        switch (status)
                        {
                            case clsInstance.RevisionStatus.ALL_ACCEPTED:
                                {
                                    // Extrusion images are separate from board images. An
                                    // extrusion whose SingleInstance is accepted shows as accepted
                                    // even when the board itself is unreviewed.
                                    childnode.ImageIndex = (int)ctlUDTTree.enmImages.ExtrusionAcceptedAll;
                                    childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.ExtrusionAcceptedAll;
                                    break;
                                }
                            case clsInstance.RevisionStatus.ALL_REJECTED:
                                {
                                    childnode.ImageIndex = (int)ctlUDTTree.enmImages.ExtrusionRejectedAll;
                                    childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.ExtrusionRejectedAll;
                                    break;
                                }
                            default:
                                {
                                    // Change-type icons are shown only when the revision has both
                                    // a change object and transaction IDs. Otherwise the plain
                                    // extrusion icon is used.
                                    if (objCurrentRevision.EDMDChangeObject != null && objCurrentRevision.TransactionIDS != null &&
                                        objCurrentRevision.objECAD.Boards[0].Shape.Extrusions[ext - 1].SingleInstance != null)
                                    {
                                        // The change kind is read from Extrusions[ext - 1], the
                                        // node's own entry, even in the single-extrusion case
                                        // where the status came from entry 0. With ext 1, both are
                                        // the same entry.
                                        switch (objCurrentRevision.objECAD.Boards[0].Shape.Extrusions[ext - 1].SingleInstance.Changed)
                                        {
                                            case clsInstance.InstanceChanged.NEW:
                                                {
                                                    childnode.ImageIndex = (int)ctlUDTTree.enmImages.ExtrusionNew;
                                                    childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.ExtrusionNew;
                                                    break;
                                                }
                                            case clsInstance.InstanceChanged.MOVED:
                                                {
                                                    childnode.ImageIndex = (int)ctlUDTTree.enmImages.ExtrusionMoved;
                                                    childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.ExtrusionMoved;
                                                    break;
                                                }
                                            case clsInstance.InstanceChanged.Changed:
                                                {
                                                    childnode.ImageIndex = (int)ctlUDTTree.enmImages.ExtrusionChanged;
                                                    childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.ExtrusionChanged;
                                                    break;
                                                }
                                            case clsInstance.InstanceChanged.ROTATED:
                                                {
                                                    childnode.ImageIndex = (int)ctlUDTTree.enmImages.ExtrusionNew;
                                                    childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.ExtrusionNew;
                                                    break;
                                                }
                                            // A change kind with no case of its own shows the
                                            // plain extrusion image, the same image used when the
                                            // revision lacks a change object or transaction IDs.
                                            default:
                                                {
                                                    childnode.ImageIndex = (int)ctlUDTTree.enmImages.BoardExtrusion;
                                                    childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.BoardExtrusion;
                                                    break;
                                                }
                                        }
                                    }
                                    else
                                    {
                                        childnode.ImageIndex = (int)ctlUDTTree.enmImages.BoardExtrusion;
                                        childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.BoardExtrusion;
                                    }
                                    break;
                                }
                        }
                    }
                    else
                    {
                        // In filter mode only the extrusion's own filter flag counts. Board-level
                        // filtering does not affect it.
                        if (objCurrentRevision.objECAD.Boards[0].Shape.Extrusions[ext - 1].IsFilteredOut())
                        {
                            // The filter state is tested on the extrusion object itself, so
                            // Extrusions[ext - 1] must exist for every ext passed in filter mode.
                            childnode.ImageIndex = (int)ctlUDTTree.enmImages.BoardIsFiltered;
                            childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.BoardIsFiltered;
                        }
                        else
                        {
                            childnode.ImageIndex = (int)ctlUDTTree.enmImages.BoardExtrusion;
                            childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.BoardExtrusion;
                        }
                    }
                }
            }
            catch (Exception ex)
            { System.Windows.Forms.MessageBox.Show(ex.Message); }

        }
        //----------------------------------------------------------------------------
        private void RefreshKeepoutNode(clsRevision objCurrentRevision, cwUDTDEF.clsBaseComponent.ComponentType keepoutType, int cpt, System.Windows.Forms.TreeNode childNode, bool refreshNames)
        {
            // keepoutType chooses both the caption and the list an item is read from. cpt follows
            // the rule used elsewhere: 0 for the group node of that type, otherwise a 1-based
            // position in that type's list. COMPONENT_GROUP nodes are refreshed through this same
            // method.
            try
            {
                if (cpt == 0)
                {
                    if (lShowRevisions)
                    {
                        // The group icon sums up the review state of every keepout of this type.
                        // Only an all-rejected state grays the label.
                        switch (objCurrentRevision.AreAllKeepoutsAccepted(keepoutType))
                        {
                            case clsInstance.RevisionStatus.ALL_ACCEPTED:
                                {
                                    // The group uses the same accepted and rejected images as the
                                    // individual keepout nodes, so group and items look alike when
                                    // every keepout has the same review result.
                                    childNode.ImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea_AccceptedAll;
                                    childNode.SelectedImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea_AccceptedAll;
                                    break;
                                }
                            case clsInstance.RevisionStatus.ALL_REJECTED:
                                {
                                    childNode.ImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea_RejectedAll;
                                    childNode.SelectedImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea_RejectedAll;
                                    childNode.ForeColor = Color.Gray;
                                    break;
                                }
                            // Mixed or unreviewed keepouts of this type leave the group with the
                            // plain keepout image and its label color unchanged.
                            default:
                                {
                                    childNode.ImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea;
                                    childNode.SelectedImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea;
                                    break;
                                }
                        }
                    }
                    else
                    {
                        // The filter summary comes from Boards[0], while the review summary above
                        // comes from the revision object.
                        if (objCurrentRevision.objECAD.Boards[0].AreAllKeepoutsFiltered(keepoutType) == true)
                        {
                            childNode.ImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea_AllFiltered;
                            childNode.SelectedImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea_AllFiltered;
                        }
                        else
                        {
                            childNode.ImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea;
                            childNode.SelectedImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea;
                        }
                    }

                    if (refreshNames)
                    {
                        // cnt is passed by reference because nComponentsOfType needs it. The label
                        // uses only the value it returns.
                        int cnt = 0;
                        string s = "";
                        // Each keepout type has its own localized caption. Any type not listed
                        // falls back to the generic caption.
                        switch (keepoutType)
                        {
                            // Each case reads one localized string by its number. The count
                            // appended below is whatever nComponentsOfType returns for the same
                            // type.
                            case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_GROUP:
                                {
                                    s = cwLanguage.clsLanguage.langStr(1144);
                                    break;
                                }
                            case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_KEEPOUT:
                                {
                                    s = cwLanguage.clsLanguage.langStr(582);
                                    break;
                                }
                            case cwUDTDEF.clsBaseComponent.ComponentType.HOLE_KEEPOUT:
                                {
                                    s = cwLanguage.clsLanguage.langStr(588);
                                    break;
                                }
                            case cwUDTDEF.clsBaseComponent.ComponentType.OTHER_OUTLINE:
                                {
                                    s = cwLanguage.clsLanguage.langStr(591);
                                    break;
                                }
                            case cwUDTDEF.clsBaseComponent.ComponentType.ROUTING_KEEPIN:
                                {
                                    s = cwLanguage.clsLanguage.langStr(590);
                                    break;
                                }
                            case cwUDTDEF.clsBaseComponent.ComponentType.ROUTING_KEEPOUT:
                                {
                                    s = cwLanguage.clsLanguage.langStr(583);
                                    break;
                                }
                            case cwUDTDEF.clsBaseComponent.ComponentType.SILKSCREEN_KEEPOUT:
                                {
                                    s = cwLanguage.clsLanguage.langStr(587);
                                    break;
                                }
                            case cwUDTDEF.clsBaseComponent.ComponentType.TEST_POINT_KEEPOUT:
                                {
                                    s = cwLanguage.clsLanguage.langStr(586);
                                    break;
                                }
                            case cwUDTDEF.clsBaseComponent.ComponentType.TRACE_KEEPOUT:
                                {
                                    s = cwLanguage.clsLanguage.langStr(585);
                                    break;
                                }
                            case cwUDTDEF.clsBaseComponent.ComponentType.VIA_KEEPOUT:
                                {
                                    s = cwLanguage.clsLanguage.langStr(584);
                                    break;
                                }
                            case cwUDTDEF.clsBaseComponent.ComponentType.SOLDERMASK_KEEPOUT:
                                {
                                    s = cwLanguage.clsLanguage.langStr(2711); //'Solder Mask'
                                    break;
                                }
                            // The fallback caption covers exactly the types that read CompKeepIns
                            // in the item branch below, because both switches name the same eleven
                            // types.
                            default:
                                {
                                    s = cwLanguage.clsLanguage.langStr(589);
                                    break;
                                }
                        }
                        // The group label is the caption plus the count, for example "<caption>
                        // (3)" for three keepouts of this type.
                        childNode.Text = s + " (" + objCurrentRevision.objECAD.Boards[0].nComponentsOfType(keepoutType, ref cnt) + ")";
                    }
                }
                else
                {
                    //We need to do some funky things here, because unlike component
                    //nodes the keepout's are handle differently for the filter
                    //and revision sections, because the old tree form had the keepouts
                    //all variables in an array and loop functions so it was easier to obtain
                    //the instance
                    cwUDTDEF.clsKeepout tmp;
                    // Selects the list that holds keepouts of this type. Any type not listed reads
                    // from CompKeepIns, so the caller's cpt must index that list.
                    switch (keepoutType)
                    {
                        // Each case indexes a different Boards[0] list with cpt - 1, so cpt must
                        // be in range for the list that matches keepoutType. A type added to the
                        // caption switch above also needs a case here, or its items will read
                        // CompKeepIns.
                        case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_GROUP:
                            {
                                tmp = objCurrentRevision.objECAD.Boards[0].CompGroups[cpt - 1];
                                break;
                            }
                        case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENT_KEEPOUT:
                            {
                                tmp = objCurrentRevision.objECAD.Boards[0].CompKeepOuts[cpt - 1];
                                break;
                            }
                        case cwUDTDEF.clsBaseComponent.ComponentType.HOLE_KEEPOUT:
                            {
                                tmp = objCurrentRevision.objECAD.Boards[0].HoleKeepOuts[cpt - 1];
                                break;
                            }
                        case cwUDTDEF.clsBaseComponent.ComponentType.OTHER_OUTLINE:
                            {
                                tmp = objCurrentRevision.objECAD.Boards[0].OtherOutlines[cpt - 1];
                                break;
                            }
                        case cwUDTDEF.clsBaseComponent.ComponentType.ROUTING_KEEPIN:
                            {
                                tmp = objCurrentRevision.objECAD.Boards[0].RouteKeepIns[cpt - 1];
                                break;
                            }
                        case cwUDTDEF.clsBaseComponent.ComponentType.ROUTING_KEEPOUT:
                            {
                                tmp = objCurrentRevision.objECAD.Boards[0].RouteKeepOuts[cpt - 1];
                                break;
                            }
                        case cwUDTDEF.clsBaseComponent.ComponentType.SILKSCREEN_KEEPOUT:
                            {
                                tmp = objCurrentRevision.objECAD.Boards[0].SilkKeepOuts[cpt - 1];
                                break;
                            }
                        case cwUDTDEF.clsBaseComponent.ComponentType.SOLDERMASK_KEEPOUT:
                            {
                                tmp = objCurrentRevision.objECAD.Boards[0].SoldermaskKeepOuts[cpt - 1];
                                break;
                            }
                        case cwUDTDEF.clsBaseComponent.ComponentType.TEST_POINT_KEEPOUT:
                            {
                                tmp = objCurrentRevision.objECAD.Boards[0].TestPKeepOuts[cpt - 1];
                                break;
                            }
                        case cwUDTDEF.clsBaseComponent.ComponentType.TRACE_KEEPOUT:
                            {
                                tmp = objCurrentRevision.objECAD.Boards[0].TraceKeepOuts[cpt - 1];
                                break;
                            }
                        case cwUDTDEF.clsBaseComponent.ComponentType.VIA_KEEPOUT:
                            {
                                tmp = objCurrentRevision.objECAD.Boards[0].ViaKeepOuts[cpt - 1];
                                break;
                            }
                        default:
                            {
                                tmp = objCurrentRevision.objECAD.Boards[0].CompKeepIns[cpt - 1];
                                break;
                            }
                    }

                    // Because tmp is a clsKeepout, every list indexed above holds entries
                    // assignable to clsKeepout, including CompGroups and OtherOutlines.
                    if (lShowRevisions)
                    {
                        // A keepout's review state and change type are taken from its first
                        // instance only. Each keepout must have at least one instance.
                        switch (tmp.Instances[0].Status)
                        {
                            // Accepted and rejected keepouts use the same images as the keepout
                            // group node, and only the rejected one grays its label.
                            case clsInstance.RevisionStatus.ALL_ACCEPTED:
                                {
                                    childNode.ImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea_AccceptedAll;
                                    childNode.SelectedImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea_AccceptedAll;
                                    break;
                                }
                            case clsInstance.RevisionStatus.ALL_REJECTED:
                                {
                                    childNode.ImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea_RejectedAll;
                                    childNode.SelectedImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea_RejectedAll;
                                    childNode.ForeColor = Color.Gray;
                                    break;
                                }
                            default:
                                {
                                    // Under any other status, the first instance's change kind
                                    // chooses the image; NEW, MOVED and Changed each have their
                                    // own keepout image.
                                    switch (tmp.Instances[0].Changed)
                                    {
                                        case clsInstance.InstanceChanged.NEW:
                                            {
                                                childNode.ImageIndex = (int)ctlUDTTree.enmImages.KeepOutNew;
                                                childNode.SelectedImageIndex = (int)ctlUDTTree.enmImages.KeepOutNew;
                                                break;
                                            }
                                        case clsInstance.InstanceChanged.MOVED:
                                            {
                                                childNode.ImageIndex = (int)ctlUDTTree.enmImages.KeepOutMoved;
                                                childNode.SelectedImageIndex = (int)ctlUDTTree.enmImages.KeepOutMoved;
                                                break;
                                            }
                                        case clsInstance.InstanceChanged.Changed:
                                            {
                                                childNode.ImageIndex = (int)ctlUDTTree.enmImages.KeepOutChanged;
                                                childNode.SelectedImageIndex = (int)ctlUDTTree.enmImages.KeepOutChanged;
                                                break;
                                            }
                                        // A rotated keepout gets no icon of its own and looks the
                                        // same as one with no change.
                                        case clsInstance.InstanceChanged.ROTATED:
                                            {
                                                childNode.ImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea;
                                                childNode.SelectedImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea;
                                                break;
                                            }
                                        // Any other change kind, including no change, shows the
                                        // plain keepout image.
                                        default:
                                            {
                                                childNode.ImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea;
                                                childNode.SelectedImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea;
                                                break;
                                            }


                                    }
                                    break;
                                }
                        }

                        // The tooltip holds the notes of the first instance and is refreshed only
                        // in revision mode.
                        childNode.ToolTipText = GetTooltipTextFromNotes(tmp.Instances[0], false);
                    }
                    else
                    {
                        // Filter mode asks the keepout itself through IsFilteredOut, not its first
                        // instance as the revision branch does, and it leaves the tooltip as it
                        // was.
                        if (tmp.IsFilteredOut() == true)
                        {
                            childNode.ImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea_IsFiltered;
                            childNode.SelectedImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea_IsFiltered;
                        }
                        else
                        {
                            childNode.ImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea;
                            childNode.SelectedImageIndex = (int)ctlUDTTree.enmImages.KeepOutArea;
                        }

                    }

                    // The item label is the keepout's Name. It is assigned whenever refreshNames
                    // is true, without the comparison used for component, trace and pad labels.
                    if (refreshNames == true)
                    { childNode.Text = tmp.Name; }
                }
            }
            catch (Exception ex)
            { System.Windows.Forms.MessageBox.Show(ex.Message); }
        }
        //----------------------------------------------------------------------------
        private void RefreshTraceNode(clsRevision objCurrentRevision, int cpt, System.Windows.Forms.TreeNode childnode, bool refreshNames)
        {
            // Traces are not split by type: cpt 0 is the trace group node, and any other value is
            // a 1-based position in Boards[0].Traces.
            try
            {
                // cpt 0 is the trace group node. Its icon shows only the filter state, even in
                // revision mode.
                if (cpt == 0)
                {
                    if (objCurrentRevision.objECAD.Boards[0].AreAllTracesFilteredOut() == true)
                    {
                        childnode.ImageIndex = (int)ctlUDTTree.enmImages.TraceAllFiltered;
                        childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.TraceAllFiltered;
                    }
                    else
                    {
                        childnode.ImageIndex = (int)ctlUDTTree.enmImages.Trace;
                        childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.Trace;
                    }

                    // nTraces is read as a property, not called. With nTraces 40 the result is the
                    // localized caption followed by " (40)", assigned without comparing it to the
                    // current text.
                    if (refreshNames)
                    {
                        // Text and tooltip are both set to the caption plus the trace count.
                        childnode.Text = cwLanguage.clsLanguage.langStr(592) + " (" + objCurrentRevision.objECAD.Boards[0].nTraces.ToString() + ")";

                        childnode.ToolTipText = cwLanguage.clsLanguage.langStr(592) + " (" + objCurrentRevision.objECAD.Boards[0].nTraces.ToString() + ")";
                    }
                }
                else
                {
                    if (lShowRevisions)
                    {
                        // Every review state maps to the same trace icon, so review state has no
                        // visible effect on individual traces.
                        switch (objCurrentRevision.objECAD.Boards[0].Traces[cpt - 1].Instances[0].Status)
                        {
                            // The revision branch reads Traces[cpt - 1].Instances[0], so the trace
                            // needs at least one instance for this branch to finish.
                            case clsInstance.RevisionStatus.ALL_ACCEPTED:
                                {
                                    childnode.ImageIndex = (int)ctlUDTTree.enmImages.TraceInstance;
                                    childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.TraceInstance;
                                    break;
                                }
                            case clsInstance.RevisionStatus.ALL_REJECTED:
                                {
                                    childnode.ImageIndex = (int)ctlUDTTree.enmImages.TraceInstance;
                                    childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.TraceInstance;
                                    break;
                                }
                            default:
                                {
                                    //There isn't any appetite to get memory usage down enough to change image to indicate new,
                                    //changed or moved traces
                                    childnode.ImageIndex = (int)ctlUDTTree.enmImages.TraceInstance;
                                    childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.TraceInstance;
                                    break;
                                }
                        }
                    }
                    else
                    {
                        // In filter mode the trace's own filter flag decides the icon.
                        if (objCurrentRevision.objECAD.Boards[0].Traces[cpt - 1].IsFilteredOut())
                        {
                            // The filtered image replaces TraceInstance only while IsFilteredOut
                            // is true. The group's all-filtered image is set separately, when the
                            // group node itself is refreshed.
                            childnode.ImageIndex = (int)ctlUDTTree.enmImages.TraceIsFiltered;
                            childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.TraceIsFiltered;
                        }
                        else
                        {
                            childnode.ImageIndex = (int)ctlUDTTree.enmImages.TraceInstance;
                            childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.TraceInstance;
                        }
                    }

                    // Name and tooltip are kept the same and written only when the label differs.
                    if (refreshNames == true && childnode.Text != objCurrentRevision.objECAD.Boards[0].Traces[cpt - 1].Name)
                    {
                        // Text and ToolTipText change together, but only when the name differs
                        // from the current label, so a tooltip set elsewhere stays while the name
                        // is unchanged. For example, renaming a trace from "N1" to "GND" updates
                        // both on the next refresh with refreshNames.
                        childnode.Text = objCurrentRevision.objECAD.Boards[0].Traces[cpt - 1].Name;
                        childnode.ToolTipText = objCurrentRevision.objECAD.Boards[0].Traces[cpt - 1].Name;
                    }
                }
            }
            catch (Exception ex)
            { MessageBox.Show(ex.Message); }

        }
        //----------------------------------------------------------------------------
        private void RefreshPadNode(clsRevision objCurrentRevision, int cpt, System.Windows.Forms.TreeNode childnode, bool refreshNames)
        {
            // Pads use the same layout as traces: cpt 0 is the pad group node and any other value
            // is a 1-based position in Boards[0].Pads, whose Instances[0] must exist for the
            // revision branch.
            try
            {
                // cpt 0 is the pad group node. Its icon shows only whether all pads are filtered
                // out, even in revision mode.
                if (cpt == 0)
                {
                    if (objCurrentRevision.objECAD.Boards[0].AreAllPadsFilteredOut() == true)
                    {
                        childnode.ImageIndex = (int)ctlUDTTree.enmImages.PadAllFiltered;
                        childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.PadAllFiltered;
                    }
                    else
                    {
                        childnode.ImageIndex = (int)ctlUDTTree.enmImages.Pad;
                        childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.Pad;
                    }

                    // nPads is read as a property. With nPads 128 the result is the localized
                    // caption followed by " (128)", assigned without comparing it to the current
                    // text.
                    if (refreshNames)
                    {
                        // Text and tooltip are both set to the caption plus the pad count.
                        childnode.Text = cwLanguage.clsLanguage.langStr(593) + " (" + objCurrentRevision.objECAD.Boards[0].nPads.ToString() + ")";

                        childnode.ToolTipText = cwLanguage.clsLanguage.langStr(593) + " (" + objCurrentRevision.objECAD.Boards[0].nPads.ToString() + ")";
                    }
                }
                else
                {
                    if (lShowRevisions)
                    {
                        // Every review state maps to the same pad icon, so review state has no
                        // visible effect on individual pads.
                        switch (objCurrentRevision.objECAD.Boards[0].Pads[cpt - 1].Instances[0].Status)
                        {
                            case clsInstance.RevisionStatus.ALL_ACCEPTED:
                                {
                                    childnode.ImageIndex = (int)ctlUDTTree.enmImages.PadInstance;
                                    childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.PadInstance;
                                    break;
                                }
                            case clsInstance.RevisionStatus.ALL_REJECTED:
                                {
                                    childnode.ImageIndex = (int)ctlUDTTree.enmImages.PadInstance;
                                    childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.PadInstance;
                                    break;
                                }
                            default:
                                {
                                    //There isn't any appetite to get memory usage down enough to change image to indicate new,
                                    //changed or moved pads
                                    childnode.ImageIndex = (int)ctlUDTTree.enmImages.PadInstance;
                                    childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.PadInstance;
                                    break;
                                }
                        }
                    }
                    else
                    {
                        // In filter mode the pad's own filter flag decides the icon.
                        if (objCurrentRevision.objECAD.Boards[0].Pads[cpt - 1].IsFilteredOut())
                        {
                            // In filter mode the pad's own IsFilteredOut swaps PadInstance for
                            // PadIsFiltered, and review state plays no part.
                            childnode.ImageIndex = (int)ctlUDTTree.enmImages.PadIsFiltered;
                            childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.PadIsFiltered;
                        }
                        else
                        {
                            childnode.ImageIndex = (int)ctlUDTTree.enmImages.PadInstance;
                            childnode.SelectedImageIndex = (int)ctlUDTTree.enmImages.PadInstance;
                        }
                    }

                    // Name and tooltip are kept the same and written only when the label differs.
                    if (refreshNames == true && childnode.Text != objCurrentRevision.objECAD.Boards[0].Pads[cpt - 1].Name)
                    {
                        // As with traces, text and tooltip change together and only when the pad's
                        // Name differs from the current label, so a tooltip set elsewhere stays
                        // while the name is unchanged.
                        childnode.Text = objCurrentRevision.objECAD.Boards[0].Pads[cpt - 1].Name;
                        childnode.ToolTipText = objCurrentRevision.objECAD.Boards[0].Pads[cpt - 1].Name;
                    }
                }
            }
            catch (Exception ex)
            { MessageBox.Show(ex.Message); }
        }
        //----------------------------------------------------------------------------
        #endregion
    }
}
