/*
 * Translates between the EDMD body and the UDT board model in both directions.
 * FromUDTComponents_New walks the first board's component instances that are not filtered out. For
 * each one it works out an owner string and, for response messages, the matching transaction in
 * the revision's stored change object, then hands it to AddChangedCompItem to build EDMD change
 * entries. ToUDTKeepout goes the other way: it reads keep-in, keep-out and room shapes from the
 * body and turns each into a clsKeepout with metric heights and per-instance change state measured
 * against previous revisions. Both methods rely on class state such as mChanges and mUnits, and
 * ToUDTKeepout also writes hasRejections and revStatus as it runs.
 */
using System;
using System.Linq;
using System.Xml.Serialization;

using cwUDTDEF;
using System.Windows.Forms;

namespace LORRELIO
{
    /// <summary>
    /// Represents the EDMD Body section
    /// </summary>
    /// <remarks>The main section of the EDMD Data Structure.  This is where all the data is stored</remarks>
    public partial class EDMDDataSetBody : EDMDBase
    {

        /// <summary>
        /// Builds EDMD component change entries for each instance that IsFilteredOut reports as
        /// kept, in component order and then instance order. In a baseline run every kept instance
        /// is forced to ADDED and sent as a Change message. Otherwise the instance's own Changed
        /// state is used, and a Response message also carries the transaction ID, change id and
        /// history records found in objRev.EDMDChangeObject. When changes comes in null for a
        /// non-baseline run it is created here, so the caller reads the filled object back through
        /// the ref.
        /// </summary>
        public void FromUDTComponents_New(clsRevision objRev,
                                          EDMDItem brdAssyItem,
                                          EDMDBase.UnitsEnum units,
                                          EDMDBase.AngularUnitsEnum angUnits,
                                          bool baseLine,
                                          String scope,
                                          ref EDMDChanges changes,
                                          string msgType = "")
        {
            // Only the first board of the revision's ECAD data is read; any further boards are not
            // visited, and an empty Boards collection fails here before any entry is built.
            clsBoard board = objRev.objECAD.Boards[0];

            // changeCounter is 0 for a baseline and 1 otherwise, but only the Response call below
            // passes it on; the other two calls pass a literal 0.
            int changeCounter = 0;
            if (baseLine == false)
            {
                changeCounter = 1;
            }

            // A baseline run can leave changes null, because the object is only created here when
            // baseLine is false.
            if (changes == null && baseLine == false)
            {
                changes = new EDMDChanges();
            }

            // A null component list adds nothing; changes keeps only what the caller or the step
            // above put in it.
            if (board.Components != null)
            {
                // idx numbers kept instances across all components, not per component: components
                // with three and two kept instances give idx values 1 to 5 in turn.
                int idx = 1;
                foreach (clsComponent comp in board.Components)
                {
                    // Components whose instances are all filtered out are skipped before the inner
                    // loop starts.
                    if (HasUnfilteredInstances(comp.Instances) == true)
                    {
                        int idx3 = 1;
                        foreach (clsInstance inst in comp.Instances)
                        {
                            if (inst.IsFilteredOut() == false)
                            {
                                // These values stay false, null or empty unless the Response
                                // lookup below finds a matching change, and foundAssemblyID also
                                // ends the search loops early.
                                bool foundAssemblyID = false;
                                EDMDHistoryRecord[] historyRecords = null;
                                string idx_transactionID = "";
                                string change_TID = "";
                                string transType = "";

                                // Maps the instance's change state to the transaction type that
                                // selects a lookup path; any other state, such as Unknown, leaves
                                // transType empty, so neither path runs.
                                if (inst.Changed == clsInstance.InstanceChanged.Modified)
                                {
                                    transType = "IDX_TRANSACTION_TYPE_MODIFY";
                                }
                                else if (inst.Changed == clsInstance.InstanceChanged.Deleted)
                                {
                                    transType = "IDX_TRANSACTION_TYPE_DELETE";
                                }
                                else if (inst.Changed == clsInstance.InstanceChanged.ADDED)
                                {
                                    transType = "IDX_TRANSACTION_TYPE_ADD";
                                }
                                
                                // Only Response messages search the previously stored change
                                // object, and the cast requires objRev.EDMDChangeObject to hold an
                                // EDMDChanges.
                                if (msgType == "Response")
                                {
                                    var oldChanges = (EDMDChanges)objRev.EDMDChangeObject;
                                    if (oldChanges.AbstractChanges != null)
                                    {
                                        foreach (EDMDTransaction trans in oldChanges.AbstractChanges)
                                        {
                                            if (trans.Change != null)
                                            {
                                                // Deleted instances are matched through
                                                // DeletedInstanceName, comparing its object name
                                                // with inst.ID.
                                                if (transType == "IDX_TRANSACTION_TYPE_DELETE")
                                                {
                                                    foreach (EDMDChange change in trans.Change)
                                                    {
                                                        if (change.DeletedInstanceName != null)
                                                        {
                                                            if(change.DeletedInstanceName.ObjectName == inst.ID)
                                                            {
                                                                // A name match alone is enough for mechanical
                                                                // components. Other components also need a REFDES
                                                                // user property equal to inst.RefDes, and only the
                                                                // first REFDES property is checked, because the
                                                                // break ends the scan whether or not its value
                                                                // matched.
                                                                bool test = false;
                                                                if(inst.isMechComp)
                                                                {
                                                                    test = true;
                                                                }
                                                                else if (change.DeletedInstanceName.UserProperty != null)
                                                                {
                                                                    foreach (EDMDUserProperty att in change.DeletedInstanceName.UserProperty)
                                                                    {
                                                                        if (att.Key.ObjectName.ToUpper() == "REFDES")
                                                                        {
                                                                            if (att.GetValue() == inst.RefDes)
                                                                            {
                                                                                test = true;
                                                                            }
                                                                            break;
                                                                        }
                                                                    }
                                                                }

                                                                // On a match the change id is kept and
                                                                // foundAssemblyID is set even when the change has no
                                                                // IDX_TRANSACTION_ID property; in that case
                                                                // idx_transactionID stays empty and historyRecords
                                                                // stays null.
                                                                if (test)
                                                                {
                                                                    foundAssemblyID = true;
                                                                    change_TID = change.id;

                                                                    foreach(EDMDUserProperty att in change.UserProperty)
                                                                    {
                                                                        if(att.Key.ObjectName.ToUpper() == "IDX_TRANSACTION_ID")
                                                                        {
                                                                            idx_transactionID = att.GetValue();
                                                                            historyRecords = change.GetHistoryRecords();
                                                                            break;
                                                                        }
                                                                    }

                                                                    // Stops at the first matching change in this
                                                                    // transaction, and the check after both paths then
                                                                    // ends the transaction loop as well.
                                                                    break;
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                                else if (transType == "IDX_TRANSACTION_TYPE_MODIFY" ||
                                                    transType == "IDX_TRANSACTION_TYPE_ADD")
                                                {
                                                    // Added and modified instances are matched by the
                                                    // new item's number against the instance's EDMD
                                                    // assembly ID, compared case-insensitively.
                                                    foreach (EDMDChange change in trans.Change)
                                                    {
                                                        if (change.NewItem != null)
                                                        {
                                                            string changeAssemblyID = change.NewItem.Number;
                                                            if (String.Compare(changeAssemblyID, inst.EDMDAssemblyID, true) == 0)
                                                            {
                                                                // Unlike the delete path, a match here only counts
                                                                // when the change has an IDX_TRANSACTION_ID user
                                                                // property; without one the search moves on to the
                                                                // next change.
                                                                foreach (EDMDUserProperty att in change.UserProperty)
                                                                {
                                                                    if (att.Key.ObjectName.ToUpper() == "IDX_TRANSACTION_ID")
                                                                    {
                                                                        foundAssemblyID = true;
                                                                        change_TID = change.id;
                                                                        idx_transactionID = att.GetValue();
                                                                        historyRecords = change.GetHistoryRecords();
                                                                        break;
                                                                    }
                                                                }
                                                            }

                                                            if (foundAssemblyID)
                                                            {
                                                                break;
                                                            }
                                                        }
                                                    }
                                                }

                                                // The first transaction that yields a match ends the
                                                // search, so later transactions for the same
                                                // instance are ignored.
                                                if (foundAssemblyID)
                                                {
                                                    break;
                                                }
                                            }
                                        }
                                    }
                                }

                                // The owner comes from the component's first instance, not from
                                // inst, so every instance of a component gets the same value: MCAD
                                // gives MCADSYSTEM, ECAD gives ECADSYSTEM, and anything else gives
                                // COMMON.
                                String owner = "";
                                if (clsInstance.InstanceOwner.MCAD == comp.Instances[0].Owner)
                                {
                                    owner = "MCADSYSTEM";
                                }
                                else if (comp.Instances[0].Owner == clsInstance.InstanceOwner.ECAD)
                                {
                                    owner = "ECADSYSTEM";
                                }
                                else
                                {
                                    owner = "COMMON";
                                }

                                // A baseline with MCADSYSTEM scope overrides the owner and also
                                // writes MCAD back onto the first instance, so the change remains
                                // in the UDT model after the call.
                                if (baseLine == true && scope == "MCADSYSTEM")
                                {
                                    comp.Instances[0].Owner = clsInstance.InstanceOwner.MCAD;
                                    owner = scope;
                                }

                                if (!baseLine)
                                {
                                    if (msgType == "Response")
                                    {
                                        // Response calls pass changeCounter, which is 1 here, plus
                                        // the transaction data found above; that data stays empty
                                        // or null when no matching change was found.
                                        AddChangedCompItem(comp,
                                                       inst,
                                                       ref brdAssyItem,
                                                       units,
                                                       angUnits,
                                                       baseLine,
                                                       owner,
                                                       "CMP",
                                                       null,
                                                       changeCounter,
                                                       true,
                                                       ref changes,
                                                       ref board.parentobjECAD.Layers,
                                                       idx,
                                                       inst,
                                                       msgType,
                                                       idx_transactionID,
                                                       change_TID,
                                                       historyRecords);
                                    }
                                    else
                                    {
                                        // Non-response change messages pass a counter of 0 and no
                                        // transaction data.
                                        AddChangedCompItem(comp,
                                                              inst,
                                                              ref brdAssyItem,
                                                              units,
                                                              angUnits,
                                                              baseLine,
                                                              owner,
                                                              "CMP",
                                                              null,
                                                              0,
                                                              true,
                                                              ref changes,
                                                              ref board.parentobjECAD.Layers,
                                                              idx,
                                                              inst,
                                                              msgType);
                                    }
                                }
                                else
                                {
                                    // Baseline output treats every kept instance as newly added,
                                    // and the ADDED state is stored on the instance itself.
                                    // msgType is reassigned for this and every later iteration,
                                    // which only affects this path because baseLine is fixed for
                                    // the whole loop.
                                    inst.Changed = clsInstance.InstanceChanged.ADDED;
                                    msgType = "Change";
                                    AddChangedCompItem(comp,
                                                              inst,
                                                              ref brdAssyItem,
                                                              units,
                                                              angUnits,
                                                              baseLine,
                                                              owner,
                                                              "CMP",
                                                              null,
                                                              0,
                                                              true,
                                                              ref changes,
                                                              ref board.parentobjECAD.Layers,
                                                              idx,
                                                              inst,
                                                              msgType);

                                }
                                    idx3++;
                                // idx advances once per kept instance, after that instance's entry
                                // has been requested.
                                idx++;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Converts the body's keep-in, keep-out and room shapes into UDT keepouts and returns them
        /// in one array: keep-ins first, then keep-outs, then whatever
        /// AddDeletedKOFromECADChangeFile leaves, then room shapes. prevRevs drives each instance's
        /// Changed state, and isChangeFile is passed to the status lookup.
        /// </summary>
        public clsKeepout[] ToUDTKeepout(EDMDMain.EDMDBoardInfo boardInfo, clsECADRevisions prevRevs, ref clsImportError[] importErrs, bool isChangeFile, string msgType = "")
        {
            EDMDItem item = default(EDMDItem);
            EDMDCompositeCurve[] curves = null;
            EDMDCurveSet2d curveSet = default(EDMDCurveSet2d);
            EDMDItemInstance[] instances = null;
            clsKeepout keepout = null;
            clsBaseGeometry stretch = null;
            // keepouts starts null and grows by one slot per append through Array.Resize, which
            // creates the array on the first append.
            clsKeepout[] keepouts = null;
            clsInstance instance = null;
            clsInstance prevInst = null;
            // deleted and doit are reset at the start of every shape element; where each one is
            // set is noted below.
            bool deleted = false;
            bool doit = true;
            // nKeepout numbers the default names and is reset only before the keep-out pass, while
            // nKeepin is the running length of keepouts across all three passes.
            int nKeepout = 0;
            int nKeepin = 0;

            // A shape whose item is missing from latestItems is treated as deleted and looked up
            // again in the full item list.
            EDMDItem[] latestItems = GetLatestItems(mChanges == null, Items());

            if (KeepIns() != null)
            {
                foreach (EDMDKeepIn element in KeepIns())
                {
                    doit = true;
                    deleted = false;
                    // An element whose item is found only in Items() is flagged deleted, and an
                    // element found in neither list is skipped entirely.
                    item = GetItemByShapeId(element.id, latestItems);
                    if (item == null)
                    {
                        deleted = true;
                        item = GetItemByShapeId(element.id, Items());
                    }
                    if (item != null)
                    {
                        bool needsPreviousRevItem = false;
                        // Instances are gathered by the item's id from the full item list and then
                        // narrowed by GetLatestInstances, which may leave null.
                        instances = GetItemInstancesByItemName(item.id, Items());
                        // The element's shape element is resolved to its defining curve set; the
                        // composite curves give the outline and the curve set's bounds give the
                        // heights.
                        curveSet = GetDefiningShape(GetShapeById(element.ShapeElement));
                        curves = GetCompositeCurves(curveSet);
                        instances = GetLatestInstances(instances);
                        if (curves != null)
                        {
                            nKeepout++;
                            // Keep-ins get default names KeepIn 1, KeepIn 2 and so on in element
                            // order, which each instance below overwrites.
                            keepout = GetKeepoutFromCurves(curves, element.ToUDTGeometryType(), element.ToUDTKeepoutType(), "KeepIn " + nKeepout.ToString(), false);
                            // Heights are converted from the body's mUnits to metric, with the
                            // upper bound going to zMax and the lower bound to zMin.
                            keepout.Shape.Extrusions[0].zMax = EDMDBase.ConvertUnits(StringToDouble(curveSet.UpperBound.Value), mUnits, EDMDBase.UnitsEnum.Metric);
                            keepout.Shape.Extrusions[0].zMin = EDMDBase.ConvertUnits(StringToDouble(curveSet.LowerBound.Value), mUnits, EDMDBase.UnitsEnum.Metric);
                            // The keepout's owner comes from the item's system scope through
                            // GetUDTOwner, cast to the keepout owner enum; each instance later
                            // gets its own owner from the instance's scope.
                            keepout.Owner = (cwUDTDEF.clsKeepout.KeepoutOwner)(GetUDTOwner(item.Identifier.SystemScope));
                            if (instances != null)
                            {
                                foreach (EDMDItemInstance inst in instances)
                                {
                                    instance = keepout.AddInstance();
                                    // An upper bound of zero or more marks the instance as on top,
                                    // so a keep-in spanning -1 to 0 still counts as top, while a
                                    // negative upper bound marks bottom.
                                    instance.OnTop = StringToDouble(curveSet.UpperBound.Value) >= 0;
                                    instance.ID = inst.InstanceName.ObjectName;
                                    instance.EDMDAssemblyID = GetItemByInstance(inst, Items()).Identifier.Number;
                                    // With several instances the name ends up as the last
                                    // instance's ID, unless the element has a non-empty name,
                                    // which always wins.
                                    keepout.Name = instance.ID;
                                    if(!String.IsNullOrEmpty(element.Name))
                                    {
                                        keepout.Name = element.Name;
                                    }
                                    if (needsPreviousRevItem)
                                    {
                                        instance.Status = inst.GetStatus(Items(), ref hasRejections, mChanges, false);
                                    }
                                    else
                                    {
                                        // hasRejections is passed by reference, so the status
                                        // lookup can change this class field while building each
                                        // instance.
                                        instance.Status = inst.GetStatus(Items(), ref hasRejections, mChanges, isChangeFile);
                                    }

                                    // stretch is passed by reference and read further down, and it
                                    // is declared once for the whole method rather than per
                                    // instance.
                                    prevInst = FindInstanceInPreviousRevision(boardInfo, keepout.Type, instance, prevRevs, ref stretch, msgType);  //previous value
                                    // The change state is chosen in this order: no previous
                                    // revisions gives Unknown, no previous instance gives ADDED, a
                                    // deleted instance gives Deleted, a response copies the
                                    // previous state, and anything else is Modified. For example,
                                    // a non-response instance that has a previous match and is not
                                    // deleted becomes Modified even if nothing moved.
                                    if (prevRevs == default(clsECADRevisions))
                                    {
                                        instance.Changed = clsInstance.InstanceChanged.Unknown;
                                    }
                                    else if (prevInst == default(clsInstance))
                                    {
                                        instance.Changed = clsInstance.InstanceChanged.ADDED;
                                    }
                                    else if (IsInstanceDeleted(instance))
                                    {
                                        instance.Changed = clsInstance.InstanceChanged.Deleted;
                                    }
                                    else if (IsResponse())
                                    {
                                        instance.Changed = prevInst.Changed;
                                    }
                                    else
                                    {
                                        instance.Changed = clsInstance.InstanceChanged.Modified;
                                    }

                                    // A shape found only in the full item list is dropped unless
                                    // its instance is Deleted, and once any instance clears doit
                                    // the whole keep-in is skipped.
                                    if (deleted == true && instance.Changed != clsInstance.InstanceChanged.Deleted)
                                    {
                                        doit = false;
                                    }

                                    // The extrusion takes the instance ID as its name, so with
                                    // several instances it ends with the last one's ID.
                                    keepout.Shape.Extrusions[0].Name = instance.ID;
                                    keepout.Shape.Extrusions[0].ExtrudeType = clsExtrusion.enmExtrudeType.ABSOLUTE;
                                    keepout.RoutingLayerType = inst.GetRoutingLayer();
                                    // The instance copies the shape's position before the shape is
                                    // moved to the origin after the loop, so the placement lives
                                    // on the instance and the outline stays relative to it.
                                    instance.Xpos = keepout.Shape.Xpos;
                                    instance.Ypos = keepout.Shape.Ypos;
                                    instance.Owner = GetUDTOwner(inst.InstanceName.SystemScope);

                                    if (mChanges != null)
                                    {
                                        // revStatus is a class field that each instance
                                        // overwrites, so it ends with the last instance's parent
                                        // status.
                                        revStatus = inst.GetParent().GetRevisionStatus(Items());
                                    }

                                    // When a previous revision supplied geometry, an outline with
                                    // no line segments is replaced by it. For a modified instance
                                    // dLocation is previous minus current, so a previous X of 10
                                    // and a current X of 7 give 3.
                                    if (stretch != null)
                                    {
                                        if(keepout.Shape.Extrusions[0].nLineSegments == 0)
                                        {
                                            keepout.Shape = stretch;
                                        }

                                        if(instance.Changed == clsInstance.InstanceChanged.Modified)
                                        {
                                            instance.dLocation.Xpos = prevInst.Xpos - instance.Xpos;
                                            instance.dLocation.Ypos = prevInst.Ypos - instance.Ypos;
                                        }
                                    }
                                    // The layer number comes from the stratum the instance names,
                                    // and an unknown stratum leaves Location.layer unchanged; only
                                    // the keep-in pass does this lookup.
                                    EDMDStratum stratum = GetStratumFromName(inst.GetStratumName());
                                    if (stratum != default(EDMDStratum))
                                    {
                                        instance.Location.layer = stratum.GetLayerNo();
                                    }
                                }
                            }
                        // Zeroing the position after the instance loop keeps the outline relative
                        // to the instance positions copied above.
                        keepout.Shape.Xpos = 0;
                        keepout.Shape.Ypos = 0;
                        }
                        // Keep-ins are appended even when they have no instances, as long as
                        // curves exist and doit is still set.
                        if(doit && curves != null)
                        {
                            nKeepin++;
                            Array.Resize(ref keepouts, nKeepin);
                            keepouts[nKeepin - 1] = keepout;
                        }
                    }
                    
                }
            }
            // Keep-out default names restart at KeepOut 1, and the room pass continues this same
            // numbering.
            nKeepout = 0;
            if (KeepOuts() != null)
            {
                // This pass follows the keep-in pass with four differences: a response can take
                // its heights from the previous component, OnTop follows the routing layer, change
                // or response notes are copied, and there is no stratum lookup.
                foreach (EDMDKeepOut element in KeepOuts())
                {
                    doit = true;
                    deleted = false;
                    item = GetItemByShapeId(element.id, latestItems);
                    if (item == null)
                    {
                        deleted = true;
                        item = GetItemByShapeId(element.id, Items());
                    }
                    if (item != null)
                    {
                        bool needsPreviousRevItem = false;
                        instances = GetItemInstancesByItemName(item.id, Items());
                        curveSet = GetDefiningShape(GetShapeById(element.ShapeElement));
                        curves = GetCompositeCurves(curveSet);
                        instances = GetLatestInstances(instances);
                        if (curves != null)
                        {
                            nKeepout++;
                            // Default keep-out names run KeepOut 1, KeepOut 2 and so on, and each
                            // instance below overwrites them.
                            keepout = GetKeepoutFromCurves(curves, element.ToUDTGeometryType(), element.ToUDTKeepoutType(), "KeepOut " + nKeepout.ToString(), false);
                            keepout.Shape.Extrusions[0].zMax = EDMDBase.ConvertUnits(StringToDouble(curveSet.UpperBound.Value), mUnits, EDMDBase.UnitsEnum.Metric);
                            keepout.Shape.Extrusions[0].zMin = EDMDBase.ConvertUnits(StringToDouble(curveSet.LowerBound.Value), mUnits, EDMDBase.UnitsEnum.Metric);
                            keepout.Owner = (cwUDTDEF.clsKeepout.KeepoutOwner)(GetUDTOwner(item.Identifier.SystemScope));
                            if (instances != null)
                            {
                                foreach (EDMDItemInstance inst in instances)
                                {
                                    instance = keepout.AddInstance();
                                    instance.OnTop = StringToDouble(curveSet.UpperBound.Value) >= 0;
                                    instance.ID = inst.InstanceName.ObjectName;
                                    instance.EDMDAssemblyID = GetItemByInstance(inst, Items()).Identifier.Number;
                                    keepout.Name = instance.ID;
                                    if (!String.IsNullOrEmpty(element.Name))
                                    {
                                        keepout.Name = element.Name;
                                    }
                                    if (needsPreviousRevItem)
                                    {
                                        instance.Status = inst.GetStatus(Items(), ref hasRejections, mChanges, false);
                                    }
                                    else
                                    {
                                        instance.Status = inst.GetStatus(Items(), ref hasRejections, mChanges, isChangeFile);
                                    }

                                    // This call passes msgType, as the keep-in pass does, so
                                    // previous-revision matching can depend on the message type.
                                    prevInst = FindInstanceInPreviousRevision(boardInfo, keepout.Type, instance, prevRevs, ref stretch, msgType);  //previous value
                                    if (prevRevs == default(clsECADRevisions))
                                    {
                                        instance.Changed = clsInstance.InstanceChanged.Unknown;
                                    }
                                    else if (prevInst == default(clsInstance))
                                    {
                                        instance.Changed = clsInstance.InstanceChanged.ADDED;
                                    }
                                    else if (IsInstanceDeleted(instance))
                                    {
                                        instance.Changed = clsInstance.InstanceChanged.Deleted;
                                    }
                                    else if (IsResponse())
                                    {
                                        instance.Changed = prevInst.Changed;



                                        // A response keep-out that came back flat, with zMax and
                                        // zMin both 0, takes the previous parent component's
                                        // heights when at least one of them is non-zero. For
                                        // example, a previous component with zMax 5 and zMin 0
                                        // gives this keep-out 5 and 0.
                                        if (keepout.Shape.Extrusions[0].zMax == 0 && keepout.Shape.Extrusions[0].zMin == 0)
                                        {
                                            if (prevInst != null && (prevInst.parentComponent.Shape.Extrusions[0].zMax != 0 || prevInst.parentComponent.Shape.Extrusions[0].zMin != 0))
                                            {
                                                keepout.Shape.Extrusions[0].zMax = prevInst.parentComponent.Shape.Extrusions[0].zMax;
                                                keepout.Shape.Extrusions[0].zMin = prevInst.parentComponent.Shape.Extrusions[0].zMin;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        instance.Changed = clsInstance.InstanceChanged.Modified;
                                    }

                                    // As in the keep-in pass, a shape found only in the full item
                                    // list is kept only when its instances are Deleted.
                                    if (deleted == true && instance.Changed != clsInstance.InstanceChanged.Deleted)
                                    {
                                        doit = false;
                                    }

                                    keepout.Shape.Extrusions[0].Name = instance.ID;
                                    keepout.Shape.Extrusions[0].ExtrudeType = clsExtrusion.enmExtrudeType.ABSOLUTE;
                                    keepout.RoutingLayerType = inst.GetRoutingLayer();
                                    instance.Xpos = keepout.Shape.Xpos;
                                    instance.Ypos = keepout.Shape.Ypos;
                                    instance.Owner = GetUDTOwner(inst.InstanceName.SystemScope);

                                    // This overrides the OnTop value set from the upper bound:
                                    // only inner-layer keep-outs count as not on top.
                                    if (keepout.RoutingLayerType == clsKeepout.RoutingLayers.INNER_LAYER)
                                    {
                                        instance.OnTop = false;
                                    }
                                    else
                                    {
                                        instance.OnTop = true;
                                    }

                                    if (mChanges != null)
                                    {
                                        revStatus = inst.GetParent().GetRevisionStatus(Items());
                                    }
                                    // The stretch handling matches the keep-in pass: an empty
                                    // outline is replaced, and for Modified instances dLocation is
                                    // previous minus current position.
                                    if (stretch != null)
                                    {
                                        if (keepout.Shape.Extrusions[0].nLineSegments == 0)
                                        {
                                            keepout.Shape = stretch;
                                        }
                                        if (instance.Changed == clsInstance.InstanceChanged.Modified)
                                        {
                                            instance.dLocation.Xpos = prevInst.Xpos - instance.Xpos;
                                            instance.dLocation.Ypos = prevInst.Ypos - instance.Ypos;
                                        }
                                    }
                                    // With change data loaded, a change message stores the
                                    // instance's change note and a response stores its response
                                    // note; both are read through GetChangeNote with the response
                                    // flag set to match.
                                    if (mChanges != null)
                                    {
                                        if (!IsResponse())
                                        {
                                            instance.EDMDChangeNote = inst.GetChangeNote(Items(), mChanges, false);
                                        }
                                        else
                                        {
                                            instance.EDMDResponseNote = inst.GetChangeNote(Items(), mChanges, true);
                                        }
                                    }
                                }
                            keepout.Shape.Xpos = 0;
                            keepout.Shape.Ypos = 0;

                            // Keep-outs are appended only inside the instance check, so a keep-out
                            // whose instance list is null is not returned, unlike a keep-in.
                            if(doit)
                            {
                                nKeepin++;
                                Array.Resize(ref keepouts, nKeepin);
                                keepouts[nKeepin - 1] = keepout;
                            }
                        }
                    }
                    }

                }
            }

            // keepouts and nKeepin are passed by reference, so this call can extend the array, and
            // the room pass below appends after whatever length it leaves in nKeepin.
            AddDeletedKOFromECADChangeFile(ref prevRevs, ref keepouts, ref nKeepin, msgType);


            if (RoomKeepouts() != null)
            {
                foreach (EDMDFunctionalItemShape element in RoomKeepouts())
                {
                    // Room shapes whose type contains condshape in any letter case are skipped,
                    // and the rest are converted like keep-outs.
                    if (!element.FunctionalItemShapeType.ToLower().Contains("condshape"))
                    {
                        doit = true;
                        deleted = false;
                        item = GetItemByShapeId(element.id, latestItems);
                        if (item == null)
                        {
                            deleted = true;
                            item = GetItemByShapeId(element.id, Items());
                        }

                        // As in the other passes, an element whose item is in neither item list
                        // produces no keepout.
                        if (item != default(EDMDItem))
                        {
                            curveSet = GetDefiningShape(GetShapeById(element.ShapeElement));
                            curves = GetCompositeCurves(curveSet);
                            instances = GetItemInstancesByItemName(item.id, Items());
                            instances = GetLatestInstances(instances);
                            if (curves != null)
                            {
                                nKeepout++;
                                // The room keepout type from ToUDTRoomKeepoutType is used as both
                                // the geometry type and the keepout type, and the names continue
                                // the KeepOut numbering from the previous pass.
                                keepout = GetKeepoutFromCurves(curves, element.ToUDTRoomKeepoutType(), element.ToUDTRoomKeepoutType(), "KeepOut " + nKeepout.ToString(), false);
                                keepout.Shape.Extrusions[0].zMax = EDMDBase.ConvertUnits(StringToDouble(curveSet.UpperBound.Value), mUnits, EDMDBase.UnitsEnum.Metric);
                                keepout.Shape.Extrusions[0].zMin = EDMDBase.ConvertUnits(StringToDouble(curveSet.LowerBound.Value), mUnits, EDMDBase.UnitsEnum.Metric);
                                keepout.Owner = (cwUDTDEF.clsKeepout.KeepoutOwner)(GetUDTOwner(item.Identifier.SystemScope));
                                if (instances != null)
                                {
                                    foreach (EDMDItemInstance inst in instances)
                                    {
                                        instance = keepout.AddInstance();
                                        instance.OnTop = StringToDouble(curveSet.UpperBound.Value) >= 0;
                                        instance.ID = inst.InstanceName.ObjectName;
                                        instance.EDMDAssemblyID = GetItemByInstance(inst, Items()).Identifier.Number;
                                        keepout.Name = instance.ID;
                                        if (!String.IsNullOrEmpty(element.Name))
                                        {
                                            keepout.Name = element.Name;
                                        }
                                        // Room instances always pass isChangeFile to the status
                                        // lookup, which may update hasRejections through the ref.
                                        instance.Status = inst.GetStatus(Items(), ref hasRejections, mChanges, isChangeFile);

                                        // Unlike the keep-in and keep-out passes, this call passes
                                        // no msgType.
                                        prevInst = FindInstanceInPreviousRevision(boardInfo, keepout.Type, instance, prevRevs, ref stretch);  //previous value
                                        if (prevRevs == default(clsECADRevisions))
                                        {
                                            instance.Changed = clsInstance.InstanceChanged.Unknown;
                                        }
                                        else if (prevInst == default(clsInstance))
                                        {
                                            instance.Changed = clsInstance.InstanceChanged.ADDED;
                                        }
                                        else if (IsInstanceDeleted(instance))
                                        {
                                            instance.Changed = clsInstance.InstanceChanged.Deleted;
                                        }
                                        else if (IsResponse())
                                        {
                                            instance.Changed = prevInst.Changed;
                                        }
                                        else
                                        {
                                            instance.Changed = clsInstance.InstanceChanged.Modified;
                                        }

                                        // A room shape found only in the full item list is dropped
                                        // unless its instances are Deleted.
                                        if (deleted == true && instance.Changed != clsInstance.InstanceChanged.Deleted)
                                        {
                                            doit = false;
                                        }

                                        keepout.Shape.Extrusions[0].Name = instance.ID;
                                        keepout.Shape.Extrusions[0].ExtrudeType = clsExtrusion.enmExtrudeType.ABSOLUTE;
                                        keepout.RoutingLayerType = inst.GetRoutingLayer();
                                        instance.Xpos = keepout.Shape.Xpos;
                                        instance.Ypos = keepout.Shape.Ypos;
                                        
                                        instance.Owner = GetUDTOwner(inst.InstanceName.SystemScope);

                                        // The routing layer again decides OnTop: only inner-layer
                                        // room keepouts are not on top.
                                        if (keepout.RoutingLayerType == clsKeepout.RoutingLayers.INNER_LAYER)
                                        {
                                            instance.OnTop = false;
                                        }
                                        else
                                        {
                                            instance.OnTop = true;
                                        }

                                        if (mChanges != null)
                                        {
                                            revStatus = inst.GetParent().GetRevisionStatus(Items());
                                        }

                                        // When a previous revision supplied geometry, an outline
                                        // with no line segments is replaced by it, and Modified
                                        // instances record previous minus current position in
                                        // dLocation.
                                        if (stretch != null)
                                        {
                                            if (keepout.Shape.Extrusions[0].nLineSegments == 0)
                                            {
                                                keepout.Shape = stretch;
                                            }
                                            if (instance.Changed == clsInstance.InstanceChanged.Modified)
                                            {
                                                instance.dLocation.Xpos = prevInst.Xpos - instance.Xpos;
                                                instance.dLocation.Ypos = prevInst.Ypos - instance.Ypos;
                                            }
                                        }
                                        // Change and response notes are copied the same way as in
                                        // the keep-out pass.
                                        if (mChanges != null)
                                        {
                                            if (!IsResponse())
                                            {
                                                instance.EDMDChangeNote = inst.GetChangeNote(Items(), mChanges, false);
                                            }
                                            else
                                            {
                                                instance.EDMDResponseNote = inst.GetChangeNote(Items(), mChanges, true);
                                            }
                                        }
                                    }
                                    keepout.Shape.Xpos = 0;
                                    keepout.Shape.Ypos = 0;

                                    // Like keep-outs, room shapes are only appended when their
                                    // instance list is not null.
                                    if (doit)
                                    {
                                        nKeepin++;
                                        Array.Resize(ref keepouts, nKeepin);
                                        keepouts[nKeepin - 1] = keepout;
                                    }
                                }
                            }
                        }

                    }
                }
            }
            // The result stays null if no pass appended anything and
            // AddDeletedKOFromECADChangeFile left keepouts null.
            return keepouts;
        }

    }
}
