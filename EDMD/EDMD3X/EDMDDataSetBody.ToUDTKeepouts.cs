/*
 * Converts the keep-in, keep-out and room-keepout shapes of this EDMD dataset into cwUDTDEF
 * keepouts, and its cutout inter-stratum features into holes on a board. Each pass follows the
 * same path: it finds the item that owns a shape, reads that shape's defining curve set, builds
 * geometry from the composite curves and converts the z bounds to metric. It then fills one
 * instance record per latest item instance and compares it with a previous revision to set its
 * change state. The passes share the fields mChanges, mUnits, hasRejections and revStatus. The
 * remaining helpers locate the board item, read its thickness and turn a list of points into
 * composite curves.
 */
using System;
using System.Linq;
using cwUDTDEF;
using cwOPTDEF;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace EDMD3X
{
    public partial class EDMDDataSetBody
    {
        /// <summary>
        /// Runs three passes in fixed order: keep-ins, then keep-outs, then room keepouts whose
        /// functional type does not contain "condshape". Every result is appended to one array, so
        /// keep-ins come first. The array starts as null and grows only through Array.Resize, so
        /// the method returns null when no shape produced an entry. boardInfo and prevRevs are used
        /// only for the previous-revision lookup of each instance. isChangeFile decides whether
        /// items with sequence 0 are filtered out and is passed on to the status lookup.
        /// </summary>
        public cwUDTDEF.clsKeepout[] ToUDTKeepout(EDMDMain.EDMDBoardInfo boardInfo, cwUDTDEF.clsECADRevisions prevRevs, ref cwUDTDEF.clsImportError[] importErrs, bool isChangeFile)
        {
            EDMDItem item = null;
            EDMDCompositeCurve[] comps = null;
            EDMDCurveSet2d def = null;
            EDMDItemInstance[] insts = null;
            // One keepOut variable is reused by all three passes. Each add stores the object that
            // is current at that moment, and the next GetKeepoutFromCurves call replaces the
            // reference with a new object.
            cwUDTDEF.clsKeepout keepOut = null;
            cwUDTDEF.clsBaseGeometry shape = null;
            // Stays null until the first add. Array.Resize on a null reference creates a new array
            // of length i, so the first add gives a one-element array.
            cwUDTDEF.clsKeepout[] keepOuts = null;
            cwUDTDEF.clsInstance ins = null;
            // Receives the matching instance from the previous revision, or null when it is not
            // found. The change-state logic and the position deltas both read it.
            cwUDTDEF.clsInstance prevIns = null;
            // Set when a shape's item is found only in the full item list and not in the latest
            // one. Such a keepout is kept only if every one of its instances ends up ICDeleted.
            bool isDeleted = false;
            bool continueLoop = true;
            // i counts entries across all passes and is never reset, which keeps keepOuts[i - 1]
            // on the newest slot. j numbers the default names and is reset only before the
            // keep-out pass, so room keepouts continue the keep-out numbering. With two keep-outs
            // that have curves, the first room keepout is named "KeepOut 3".
            int i = 0;
            int j = 0;
            // items is the latest-item view of the dataset, and the flag passed is true when there
            // is no change data. Shapes are looked up here first, and the full Items() list is the
            // fallback.
            EDMDItem[] items = GetLatestItems(mChanges == null, this.Items());

            if (KeepIns() != null)
            {
                foreach (EDMDKeepIn keepIn in KeepIns())
                {
                    continueLoop = true;
                    isDeleted = false;
                    item = GetItemByShapeId(keepIn.id, items);
                    // A shape whose item is not among the latest items belongs only to an older
                    // item. It is searched again in the full list and flagged as deleted. If
                    // neither list has the item, the shape is skipped without any entry.
                    if (item == null)
                    {
                        isDeleted = true;
                        item = GetItemByShapeId(keepIn.id, this.Items());
                    }
                    if (item != null)
                    {
                        bool doNotLookForMostRecentinst = false;
                        // Gets all instances of the item, unfiltered. The change-file check below
                        // reads the first entry of this list before GetLatestInstances narrows it.
                        insts = GetItemInstancesByItemName(item.id, this.Items());

                        // Under the new IDX3 option, an item with sequence 0 in a change file is
                        // processed only if some transaction names its first instance as a deleted
                        // instance. Otherwise the whole keep-in is skipped before any geometry is
                        // built, so j does not advance.
                        if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                        {
                            if (isChangeFile)   //if its a change file make sure there is data in the file, otherwise skip
                            {
                                if (item.Identifier.Sequence == 0)
                                {
                                    bool foundchange = false;
                                    if (mChanges != null && insts != null)
                                    {
                                        if (mChanges.AbstractChanges != null)
                                        {
                                            foreach (EDMDTransaction trans in mChanges.AbstractChanges)
                                            {
                                                if (trans.Change != null)
                                                {
                                                    foreach (EDMDChange change in trans.Change)
                                                    {
                                                        if (change.DeletedInstanceName != null)
                                                        {
                                                            if (change.DeletedInstanceName.ObjectName == insts[0].InstanceName.ObjectName)
                                                            {
                                                                foundchange = true;
                                                                // The break leaves only the inner change loop. The
                                                                // foundchange test after it then leaves the
                                                                // transaction loop as well.
                                                                break;
                                                            }
                                                        }
                                                    }
                                                }
                                                if (foundchange)
                                                    break;
                                            }
                                        }
                                    }

                                    // continue moves to the next keep-in, so a shape with no
                                    // matching deletion adds nothing to the result.
                                    if (!foundchange)
                                        continue;
                                }
                            }
                        }


                        // Resolves the chain from the ShapeElement id to the shape, then to its
                        // defining curve set (def), then to its composite curves. comps is null
                        // when the shape has no curves, and the keepout is not built in that case.
                        def = GetDefiningShape(GetShapeById(keepIn.ShapeElement));
                        comps = GetCompositeCurves(def);
                        // Narrows the instance list to the latest instances after the change-file
                        // test, which used the unfiltered list.
                        insts = GetLatestInstances(insts);

                        if (comps != null)
                        {
                            // j advances only for shapes that have curves, so default names stay
                            // consecutive among built keep-ins. For example, if the second keep-in
                            // has no curves, the third one is named "KeepIn 2".
                            j++;
                            keepOut = GetKeepoutFromCurves(comps, keepIn.ToUDTGeometryType(), keepIn.ToUDTKeepoutType(), "KeepIn " + j.ToString(), false);
                            // The upper and lower bounds of the curve set are strings in the
                            // dataset's units (mUnits). They are parsed and converted to metric,
                            // and become the top and bottom of the first extrusion.
                            keepOut.Shape.Extrusions[0].zMax = EDMDBase.ConvertUnits(StringToDouble(def.UpperBound.Value), mUnits, EDMDBase.UnitsEnum.Metric);
                            keepOut.Shape.Extrusions[0].zMin = EDMDBase.ConvertUnits(StringToDouble(def.LowerBound.Value), mUnits, EDMDBase.UnitsEnum.Metric);
                            // The item's system scope is mapped to an owner value and cast to the
                            // keepout owner enum. The cast relies on the two enums sharing their
                            // numeric values.
                            keepOut.Owner = (cwUDTDEF.clsKeepout.KeepoutOwner)(GetUDTOwner(item.Identifier.SystemScope));
                            if (insts != null)
                            {
                                foreach (EDMDItemInstance inst in insts)
                                {
                                    // Every latest instance adds its own instance record to the
                                    // same keepout. Fields set on the keepout itself inside this
                                    // loop, such as Name, the extrusion name and the routing
                                    // layer, keep the value from the last instance.
                                    ins = keepOut.AddInstance();
                                    // A keep-in is on top when its upper bound is zero or above.
                                    // For example, "-0.2" gives false and "0" gives true. Unlike
                                    // the other two passes, this value is not replaced later by
                                    // the routing layer.
                                    ins.OnTop = StringToDouble(def.UpperBound.Value) >= 0;
                                    ins.ID = inst.InstanceName.ObjectName;
                                    // The assembly ID is the number of the item that owns this
                                    // instance, looked up in the full item list.
                                    ins.EDMDAssemblyID = GetItemByInstance(inst, this.Items()).Identifier.Number;
                                    keepOut.Name = ins.ID;
                                    // A shape with its own name overrides the instance ID as the
                                    // keepout name.
                                    if (!string.IsNullOrEmpty(keepIn.Name))
                                        keepOut.Name = keepIn.Name;
                                    // hasRejections is updated by reference in every status call.
                                    // The last argument passes on the change-file flag, except on
                                    // the branch that forces false.
                                    if (doNotLookForMostRecentinst)
                                        ins.Status = inst.GetStatus(this.Items(), ref hasRejections, mChanges, false);
                                    else
                                        ins.Status = inst.GetStatus(this.Items(), ref hasRejections, mChanges, isChangeFile);
                                    // Looks up the same instance in the previous revisions by
                                    // keepout type. It also returns, through the shape reference,
                                    // the geometry that revision held.
                                    prevIns = FindInstanceInPreviousRevision(boardInfo, keepOut.Type, ins, prevRevs, ref shape);
                                    // Change state: with no previous revisions the instance is
                                    // ICUnchanged; if it is not found there it is ICAdded. A found
                                    // instance is ICDeleted when marked deleted. Otherwise a
                                    // response copies the previous state, and any other file marks
                                    // it ICModified even if nothing moved.
                                    if (prevRevs == null)
                                        ins.Changed = clsInstance.InstanceChanged.ICUnchanged;
                                    else if (prevIns == null)
                                        ins.Changed = clsInstance.InstanceChanged.ICAdded;
                                    else
                                    {
                                        if (IsInstanceDeleted(ins))
                                            ins.Changed = clsInstance.InstanceChanged.ICDeleted;
                                        else
                                        {
                                            if (IsResponse())
                                                ins.Changed = prevIns.Changed;
                                            else
                                                ins.Changed = clsInstance.InstanceChanged.ICModified;
                                        }
                                    }
                                    // For an item found only outside the latest items, a single
                                    // instance that is not ICDeleted is enough to clear
                                    // continueLoop and drop the whole keepout.
                                    if (isDeleted)
                                    {
                                        if (ins.Changed != clsInstance.InstanceChanged.ICDeleted)
                                            continueLoop = false;
                                    }

                                    keepOut.Shape.Extrusions[0].Name = ins.ID;
                                    keepOut.Shape.Extrusions[0].ExtrudeType = clsExtrusion.enmExtrudeType.etStandard;
                                    keepOut.RoutingLayerType = inst.GetRoutingLayer();
                                    // Each instance takes the shape's position before that
                                    // position is zeroed after the loop. The placement is then
                                    // carried by the instances rather than by the geometry.
                                    ins.Xpos = keepOut.Shape.Xpos;
                                    ins.Ypos = keepOut.Shape.Ypos;
                                    ins.Owner = GetUDTOwner(inst.InstanceName.SystemScope);
                                    // revStatus is a shared field that is overwritten for each
                                    // instance, so after the pass it holds the status of the last
                                    // instance's parent.
                                    if (mChanges != null)
                                        revStatus = inst.GetParent().GetRevisionStatus(this.Items());

                                    // When the curves produced no line segments, the previous
                                    // revision's geometry replaces the keepout shape. For a
                                    // modified instance, the offset is the previous position minus
                                    // the new one. For example, x moving from 10 to 12.5 gives
                                    // -2.5.
                                    if (shape != null)
                                    {
                                        if (keepOut.Shape.Extrusions[0].nLineSegments == 0)
                                            keepOut.Shape = shape;
                                        if (ins.Changed == clsInstance.InstanceChanged.ICModified)
                                        {
                                            ins.dLocation.Xpos = prevIns.Xpos - ins.Xpos;
                                            ins.dLocation.Ypos = prevIns.Ypos - ins.Ypos;
                                        }
                                    }
                                    // The layer number comes from the stratum named by the
                                    // instance. It is left unchanged when no stratum has that
                                    // name.
                                    EDMDStratum stratum = GetStratumFromName(inst.GetStratumName());
                                    if (stratum != null)
                                        ins.Location.layer = stratum.GetLayerNo();
                                }
                            }
                            // Zeroing the shape origin after the loop keeps the geometry relative
                            // to the placement stored in each instance.
                            keepOut.Shape.Xpos = 0;
                            keepOut.Shape.Ypos = 0;
                        }
                        // Unlike the keep-out and room passes, this add sits outside the curve
                        // block, so the curve check is repeated here. A shape with no curves adds
                        // nothing.
                        if (continueLoop && comps != null)
                        {
                            // i is incremented before the resize, so the new keepout goes in the
                            // last slot, index i - 1.
                            i++;
                            Array.Resize(ref keepOuts, i);
                            keepOuts[i - 1] = keepOut;
                        }
                    }
                }
            }

            // Restarts the default numbering for the keep-out pass. The room pass that follows
            // does not reset it.
            j = 0;

            if (KeepOuts() != null)
            {
                foreach (EDMDKeepOut keepOutr in KeepOuts())
                {
                    continueLoop = true;
                    isDeleted = false;
                    // Uses the same rule as the keep-in pass. A shape missing from the latest
                    // items is looked up in the full list and flagged deleted.
                    item = GetItemByShapeId(keepOutr.id, items);
                    if (item == null)
                    {
                        isDeleted = true;
                        item = GetItemByShapeId(keepOutr.id, Items());
                    }

                    if (item != null)
                    {
                        bool doNotLookForMostRecentinst = false;
                        insts = GetItemInstancesByItemName(item.id, Items());

                        // This change-file filter is the same as in the keep-in pass. Items with
                        // sequence 0 are skipped unless a transaction deletes an instance named
                        // like their first instance.
                        if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                        {
                            if (isChangeFile)   //if its a change file make sure there is data in the file, otherwise skip
                            {
                                if (item.Identifier.Sequence == 0)
                                {
                                    bool foundchange = false;
                                    if (mChanges != null && insts != null)
                                    {
                                        if (mChanges.AbstractChanges != null)
                                        {
                                            foreach (EDMDTransaction trans in mChanges.AbstractChanges)
                                            {
                                                if (trans.Change != null)
                                                {
                                                    foreach (EDMDChange change in trans.Change)
                                                    {
                                                        if (change.DeletedInstanceName != null)
                                                        {
                                                            if (change.DeletedInstanceName.ObjectName == insts[0].InstanceName.ObjectName)
                                                            {
                                                                foundchange = true;
                                                                break;
                                                            }
                                                        }
                                                    }
                                                }
                                                if (foundchange)
                                                    break;
                                            }
                                        }
                                    }
                                    if (!foundchange)
                                        continue;
                                }
                            }
                        }

                        // Same shape resolution as for keep-ins. The instance list is narrowed to
                        // the latest instances only after the filter above.
                        def = GetDefiningShape(GetShapeById(keepOutr.ShapeElement));
                        comps = GetCompositeCurves(def);
                        insts = GetLatestInstances(insts);

                        if (comps != null)
                        {
                            j++;
                            // Default names continue as "KeepOut 1", "KeepOut 2" and so on,
                            // counted only over shapes that have curves.
                            keepOut = GetKeepoutFromCurves(comps, keepOutr.ToUDTGeometryType(), keepOutr.ToUDTKeepoutType(), "KeepOut " + j.ToString(), false);
                            keepOut.Shape.Extrusions[0].zMax = EDMDBase.ConvertUnits(StringToDouble(def.UpperBound.Value), mUnits, EDMDBase.UnitsEnum.Metric);
                            keepOut.Shape.Extrusions[0].zMin = EDMDBase.ConvertUnits(StringToDouble(def.LowerBound.Value), mUnits, EDMDBase.UnitsEnum.Metric);
                            keepOut.Owner = (cwUDTDEF.clsKeepout.KeepoutOwner)(GetUDTOwner(item.Identifier.SystemScope));
                            if (insts != null)
                            {
                                foreach (EDMDItemInstance inst in insts)
                                {
                                    ins = keepOut.AddInstance();
                                    // This first on-top value from the upper bound is replaced
                                    // further down by the routing-layer rule.
                                    ins.OnTop = StringToDouble(def.UpperBound.Value) >= 0;
                                    ins.ID = inst.InstanceName.ObjectName;
                                    ins.EDMDAssemblyID = GetItemByInstance(inst, this.Items()).Identifier.Number;
                                    keepOut.Name = ins.ID;
                                    if (!string.IsNullOrEmpty(keepOutr.Name))
                                        keepOut.Name = keepOutr.Name;
                                    if (doNotLookForMostRecentinst)
                                        ins.Status = inst.GetStatus(this.Items(), ref hasRejections, mChanges, false);
                                    else
                                        ins.Status = inst.GetStatus(this.Items(), ref hasRejections, mChanges, isChangeFile);
                                    // The lookup and change-state rules match the keep-in pass.
                                    // The keepout type comes from this shape's own conversion.
                                    prevIns = FindInstanceInPreviousRevision(boardInfo, keepOut.Type, ins, prevRevs, ref shape);
                                    if (prevRevs == null)
                                        ins.Changed = clsInstance.InstanceChanged.ICUnchanged;
                                    else if (prevIns == null)
                                        ins.Changed = clsInstance.InstanceChanged.ICAdded;
                                    else
                                    {
                                        if (IsInstanceDeleted(ins))
                                            ins.Changed = clsInstance.InstanceChanged.ICDeleted;
                                        else
                                        {
                                            if (IsResponse())
                                                ins.Changed = prevIns.Changed;
                                            else
                                                ins.Changed = clsInstance.InstanceChanged.ICModified;
                                        }
                                    }
                                    if (isDeleted)
                                    {
                                        if (ins.Changed != clsInstance.InstanceChanged.ICDeleted)
                                            continueLoop = false;
                                    }

                                    keepOut.Shape.Extrusions[0].Name = ins.ID;
                                    keepOut.Shape.Extrusions[0].ExtrudeType = clsExtrusion.enmExtrudeType.etStandard;
                                    keepOut.RoutingLayerType = inst.GetRoutingLayer();
                                    ins.Xpos = keepOut.Shape.Xpos;
                                    ins.Ypos = keepOut.Shape.Ypos;
                                    ins.Owner = GetUDTOwner(inst.InstanceName.SystemScope);
                                    // For keep-outs the routing layer decides the side:
                                    // ComponentsOnly gives false, and every other layer gives
                                    // true. This replaces the value taken from the upper bound
                                    // above.
                                    if (keepOut.RoutingLayerType == clsKeepout.RoutingLayers.ComponentsOnly)
                                        ins.OnTop = false;
                                    else
                                        ins.OnTop = true;
                                    if (mChanges != null)
                                        revStatus = inst.GetParent().GetRevisionStatus(this.Items());
                                    // When the new curves have no segments, the previous
                                    // revision's geometry is reused. A modified instance stores
                                    // the previous position minus the current one.
                                    if (shape != null)
                                    {
                                        if (keepOut.Shape.Extrusions[0].nLineSegments == 0)
                                            keepOut.Shape = shape;
                                        if (ins.Changed == clsInstance.InstanceChanged.ICModified)
                                        {
                                            ins.dLocation.Xpos = prevIns.Xpos - ins.Xpos;
                                            ins.dLocation.Ypos = prevIns.Ypos - ins.Ypos;
                                        }
                                    }
                                    // Only change data gets notes. A request file fills the change
                                    // note and a response file fills the response note, both read
                                    // from the same instance.
                                    if (mChanges != null)
                                    {
                                        if (!IsResponse())
                                            ins.EDMDChangeNote = inst.GetChangeNote(this.Items(), mChanges, false);
                                        else
                                            ins.EDMDResponseNote = inst.GetChangeNote(this.Items(), mChanges, true);
                                    }
                                }
                                // This reset and the add both sit inside the instance block. A
                                // keep-out whose item has no latest instances is never added.
                                keepOut.Shape.Xpos = 0;
                                keepOut.Shape.Ypos = 0;
                                // continueLoop is false only for deleted-flagged items with an
                                // instance that is not ICDeleted. Such keepouts are left out.
                                if (continueLoop)
                                {
                                    i++;
                                    Array.Resize(ref keepOuts, i);
                                    keepOuts[i - 1] = keepOut;
                                }
                            }
                        }
                    }
                }
            }

            if (RoomKeepouts() != null)
            {
                foreach (EDMDFunctionalItemShape roomKeepOut in RoomKeepouts())
                {
                    // Shapes whose functional type contains "condshape", in any letter case, are
                    // skipped. This pass has no change-file filter and always passes isChangeFile
                    // to the status lookup.
                    if (!roomKeepOut.FunctionalItemShapeType.ToLower().Contains("condshape"))
                    {
                        continueLoop = true;
                        isDeleted = false;
                        // Uses the same latest-then-full item lookup as the other passes, with the
                        // same deleted flag.
                        item = GetItemByShapeId(roomKeepOut.id, items);
                        if (item == null)
                        {
                            isDeleted = true;
                            item = GetItemByShapeId(roomKeepOut.id, Items());
                        }
                        if (item != null)
                        {
                            def = GetDefiningShape(GetShapeById(roomKeepOut.ShapeElement));
                            comps = GetCompositeCurves(def);
                            // The instances are read and narrowed to the latest in one place,
                            // because this pass has no change-file test that needs the unfiltered
                            // list.
                            insts = GetItemInstancesByItemName(item.id, Items());
                            insts = GetLatestInstances(insts);

                            if (comps != null)
                            {
                                // j is not reset before this pass, so room keepouts share the
                                // "KeepOut n" numbering with the keep-out pass.
                                j++;
                                // The room conversion supplies both the geometry type and the
                                // keepout type, so both arguments take the same value.
                                keepOut = GetKeepoutFromCurves(comps, roomKeepOut.ToUDTRoomKeepoutType(), roomKeepOut.ToUDTRoomKeepoutType(), "KeepOut " + j.ToString(), false);
                                keepOut.Shape.Extrusions[0].zMax = EDMDBase.ConvertUnits(StringToDouble(def.UpperBound.Value), mUnits, EDMDBase.UnitsEnum.Metric);
                                keepOut.Shape.Extrusions[0].zMin = EDMDBase.ConvertUnits(StringToDouble(def.LowerBound.Value), mUnits, EDMDBase.UnitsEnum.Metric);
                                keepOut.Owner = (cwUDTDEF.clsKeepout.KeepoutOwner)(GetUDTOwner(item.Identifier.SystemScope));
                                if (insts != null)
                                {
                                    foreach (EDMDItemInstance inst in insts)
                                    {
                                        ins = keepOut.AddInstance();
                                        ins.OnTop = StringToDouble(def.UpperBound.Value) >= 0;
                                        ins.ID = inst.InstanceName.ObjectName;
                                        ins.EDMDAssemblyID = GetItemByInstance(inst, this.Items()).Identifier.Number;
                                        keepOut.Name = ins.ID;
                                        if (!string.IsNullOrEmpty(roomKeepOut.Name))
                                            keepOut.Name = roomKeepOut.Name;
                                        // No status branch is needed here because this pass has no
                                        // flag that forces false.
                                        ins.Status = inst.GetStatus(this.Items(), ref hasRejections, mChanges, isChangeFile);
                                        prevIns = FindInstanceInPreviousRevision(boardInfo, keepOut.Type, ins, prevRevs, ref shape);
                                        if (prevRevs == null)
                                            ins.Changed = clsInstance.InstanceChanged.ICUnchanged;
                                        else if (prevIns == null)
                                            ins.Changed = clsInstance.InstanceChanged.ICAdded;
                                        else
                                        {
                                            if (IsInstanceDeleted(ins))
                                                ins.Changed = clsInstance.InstanceChanged.ICDeleted;
                                            else
                                            {
                                                if (IsResponse())
                                                    ins.Changed = prevIns.Changed;
                                                else
                                                    ins.Changed = clsInstance.InstanceChanged.ICModified;
                                            }
                                        }
                                        if (isDeleted)
                                        {
                                            if (ins.Changed != clsInstance.InstanceChanged.ICDeleted)
                                                continueLoop = false;
                                        }

                                        keepOut.Shape.Extrusions[0].Name = ins.ID;
                                        keepOut.Shape.Extrusions[0].ExtrudeType = clsExtrusion.enmExtrudeType.etStandard;
                                        keepOut.RoutingLayerType = inst.GetRoutingLayer();
                                        ins.Xpos = keepOut.Shape.Xpos;
                                        ins.Ypos = keepOut.Shape.Ypos;
                                        ins.Owner = GetUDTOwner(inst.InstanceName.SystemScope);
                                        // Room keepouts take their side from the routing layer
                                        // just as keep-outs do: ComponentsOnly means not on top.
                                        if (keepOut.RoutingLayerType == clsKeepout.RoutingLayers.ComponentsOnly)
                                            ins.OnTop = false;
                                        else
                                            ins.OnTop = true;
                                        if (mChanges != null)
                                            revStatus = inst.GetParent().GetRevisionStatus(this.Items());
                                        // The geometry fallback and position delta follow the same
                                        // rule as the other passes.
                                        if (shape != null)
                                        {
                                            if (keepOut.Shape.Extrusions[0].nLineSegments == 0)
                                                keepOut.Shape = shape;
                                            if (ins.Changed == clsInstance.InstanceChanged.ICModified)
                                            {
                                                ins.dLocation.Xpos = prevIns.Xpos - ins.Xpos;
                                                ins.dLocation.Ypos = prevIns.Ypos - ins.Ypos;
                                            }
                                        }
                                        if (mChanges != null)
                                        {
                                            if (!IsResponse())
                                                ins.EDMDChangeNote = inst.GetChangeNote(this.Items(), mChanges, false);
                                            else
                                                ins.EDMDResponseNote = inst.GetChangeNote(this.Items(), mChanges, true);
                                        }
                                    }
                                    keepOut.Shape.Xpos = 0;
                                    keepOut.Shape.Ypos = 0;
                                    // The add uses the same rule as the keep-out pass: only
                                    // keepouts with instances, and only when no kept-alive
                                    // instance blocks a deleted item.
                                    if (continueLoop)
                                    {
                                        i++;
                                        Array.Resize(ref keepOuts, i);
                                        keepOuts[i - 1] = keepOut;
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // Holds the results of all three passes in order, or null when none was added.
            return keepOuts;
        }

        /// <summary>
        /// Adds one hole to brd for every latest instance of each inter-stratum feature typed
        /// CUTOUT or PLATEDCUTOUT, compared in upper case. Every other feature type, including an
        /// empty one, is skipped. Each hole carries exactly one instance at Instances[0], with a
        /// position in metric and a change state taken from prevRevs. Nothing is returned; the
        /// holes live on the board object.
        /// </summary>
        void ToUDTCutOuts(EDMDMain.EDMDBoardInfo boardInfo, cwUDTDEF.clsBoard brd, cwUDTDEF.clsECADRevisions prevRevs, bool isChangeFile)
        {
            EDMDCurveSet2d def = null;
            EDMDCompositeCurve[] comps = null;
            EDMDItem item = null;
            EDMDItemInstance[] insts = null;
            double x = 0;
            double y = 0;
            cwUDTDEF.clsBaseGeometry shape = null;
            // Chosen for each feature from its type text. It drives the plated flag, the hole type
            // and the previous-revision lookup.
            cwUDTDEF.clsBaseComponent.ComponentType type;
            EDMDCircleCenter circleCentre = null;
            EDMDCartesianPoint point = null;
            cwUDTDEF.clsInstance prevIns = null;

            if (InterStratumFeatures() != null)
            {
                foreach (EDMDInterStratumFeature iStFeature in InterStratumFeatures())
                {
                    // An empty type is skipped before the upper-case comparison.
                    if (iStFeature.InterStratumFeatureType != "")
                    {
                        if (iStFeature.InterStratumFeatureType.ToUpper() == "CUTOUT")
                            type = cwUDTDEF.clsBaseComponent.ComponentType.CWCutOut;
                        else if (iStFeature.InterStratumFeatureType.ToUpper() == "PLATEDCUTOUT")
                            type = cwUDTDEF.clsBaseComponent.ComponentType.CWPlatedCutOut;
                        else
                            continue;
                        // Unlike the keepout passes, the item is searched only in the full item
                        // list, and no deleted flag is kept.
                        item = GetItemByShapeId(iStFeature.id, Items());

                        if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                        {
                            if (isChangeFile)   //if its a change file make sure there is data in the file, otherwise skip
                            {
                                // This change-file filter compares deleted instance names with the
                                // item's identifier number rather than with an instance name. It
                                // applies only when an item was found.
                                if (item != null && item.Identifier.Sequence == 0)
                                {
                                    bool foundchange = false;
                                    if (mChanges != null)
                                    {
                                        if (mChanges.AbstractChanges != null)
                                        {
                                            foreach (EDMDTransaction trans in mChanges.AbstractChanges)
                                            {
                                                if (trans.Change != null)
                                                {
                                                    foreach (EDMDChange change in trans.Change)
                                                    {
                                                        if (change.DeletedInstanceName != null)
                                                        {
                                                            if (change.DeletedInstanceName.ObjectName == item.Identifier.Number)
                                                            {
                                                                foundchange = true;
                                                                break;
                                                            }
                                                        }
                                                    }
                                                }
                                                if (foundchange)
                                                    break;
                                            }
                                        }
                                    }
                                    if (!foundchange)
                                        continue;
                                }
                            }
                        }

                        // insts is cleared for each feature so a previous feature's instances
                        // cannot carry over.
                        insts = null;
                        if (item != null)
                        {
                            insts = GetItemInstancesByItemName(item.id, Items());
                            insts = GetLatestInstances(insts);
                        }
                        // insts is cleared per feature, so a feature without an item adds no
                        // holes.
                        if (insts != null)
                        {
                            foreach (EDMDItemInstance inst in insts)
                            {
                                // The instance position is converted from the dataset units to
                                // metric before it is stored or compared.
                                x = inst.GetX(mUnits, EDMDBase.UnitsEnum.Metric);
                                y = inst.GetY(mUnits, EDMDBase.UnitsEnum.Metric);
                                // These values are cleared for each instance so that the curves,
                                // circle and previous match of an earlier instance cannot leak
                                // into this hole.
                                comps = null;
                                circleCentre = null;
                                point = null;
                                prevIns = null;
                                if (mChanges != null)
                                    revStatus = inst.GetParent().GetRevisionStatus(this.Items());
                                def = GetDefiningShape(GetShapeById(iStFeature.ShapeElement));
                                if (def != null)
                                {
                                    comps = GetCompositeCurves(def);
                                    circleCentre = GetCircleCentre(def);
                                }
                                // A hole is created only when the feature has composite curves or
                                // a circle centre. Otherwise the instance adds nothing.
                                if (comps != null || circleCentre != null)
                                {
                                    // The circle centre's point is looked up by id among the
                                    // dataset's Cartesian points. A point that is found selects
                                    // the circle path below.
                                    if (circleCentre != null)
                                        point = GetPointById(circleCentre.Center, this.CartesianPoints());

                                    // The plated flag passed to AddHole follows the feature type:
                                    // true only for PLATEDCUTOUT.
                                    cwUDTDEF.clsHole hole = brd.AddHole(type == cwUDTDEF.clsBaseComponent.ComponentType.CWPlatedCutOut);
                                    cwUDTDEF.clsExtrusion ext = hole.Shape.AddExtrusion();
                                    hole.Type = type;
                                    ext.ExtrudeType = clsExtrusion.enmExtrudeType.etHole;

                                    if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                                    {
                                        // These bounds are parsed directly, without the tolerant
                                        // string conversion used for keepouts, and converted to
                                        // metric. They need a number the current culture can parse.
                                        ext.zMax = EDMDBase.ConvertUnits(double.Parse(def.UpperBound.Value), mUnits, EDMDBase.UnitsEnum.Metric);
                                        ext.zMin = EDMDBase.ConvertUnits(double.Parse(def.LowerBound.Value), mUnits, EDMDBase.UnitsEnum.Metric);
                                    }

                                    // The first user property keyed "CustomName" sets the hole's
                                    // custom name. Later ones are ignored.
                                    if (inst.UserProperty != null)
                                    {
                                        foreach (EDMDUserProperty prop in inst.UserProperty)
                                        {
                                            if (prop.Key.ObjectName == "CustomName")
                                            {
                                                hole.customName = prop.GetValue();
                                                break;
                                            }
                                        }
                                    }

                                    // On the circle path the centre point is turned into segments
                                    // at offset 0,0 and no rotation is applied. On the curve path
                                    // the extrusion is built from the composite curves and, when
                                    // the instance has a non-zero rotation, turned by that angle
                                    // in degrees about the extrusion's own centre.
                                    if (point != null)
                                        point.ToLineSegment(ext, circleCentre, 0, 0, mUnits);
                                    else
                                    {
                                        ShapeFromCompositeCurves(comps, ext);

                                        double rotation = 0;
                                        if (inst.Transformation != null)
                                            rotation = inst.Transformation.GetRotation(EDMDBase.AngularUnitsEnum.Degs);
                                        if (rotation != 0)
                                        {
                                            double cx, cy;
                                            cx = cy = 0;
                                            ext.GetCentre(ref cx, ref cy);
                                            ext.Rotate(rotation, cx, cy);
                                        }
                                    }
                                    // The hole ID and the instance ID both take the instance name,
                                    // which the previous-revision lookup below then matches on.
                                    hole.SetId(inst.InstanceName.ObjectName);
                                    hole.Instances[0].ID = inst.InstanceName.ObjectName;
                                    hole.Instances[0].EDMDAssemblyID = GetItemByInstance(inst, this.Items()).Identifier.Number;
                                    hole.Instances[0].Owner = GetUDTOwner(inst.InstanceName.SystemScope);
                                    // The hole owner is cast from the instance owner value. The
                                    // two enums must share their numeric values for this to hold.
                                    hole.HoleOwner = (cwUDTDEF.clsHole.enmHoleOwner)(hole.Instances[0].Owner);
                                    // Without previous revisions the hole is ICUnchanged. A
                                    // deleted instance becomes ICDeleted without any lookup, so
                                    // prevIns stays null for it. Any other hole starts as ICAdded
                                    // and turns into ICModified, or into the previous state in a
                                    // response, when a match is found.
                                    if (prevRevs == null)
                                        hole.Instances[0].Changed = clsInstance.InstanceChanged.ICUnchanged;
                                    else
                                    {
                                        if (IsInstanceDeleted(hole.Instances[0]))
                                            hole.Instances[0].Changed = clsInstance.InstanceChanged.ICDeleted;
                                        else
                                        {
                                            hole.Instances[0].Changed = clsInstance.InstanceChanged.ICAdded;

                                            prevIns = FindInstanceInPreviousRevision(boardInfo, type, hole.Instances[0], prevRevs, ref shape);
                                            if (prevIns != null)
                                            {
                                                if (IsResponse())
                                                    hole.Instances[0].Changed = prevIns.Changed;
                                                else
                                                    hole.Instances[0].Changed = clsInstance.InstanceChanged.ICModified;
                                                // The offset is the previous position minus the new
                                                // metric position. For example, a previous x of 5
                                                // and a new x of 3 give 2.
                                                hole.Instances[0].dLocation.Xpos = prevIns.Xpos - x;
                                                hole.Instances[0].dLocation.Ypos = prevIns.Ypos - y;
                                            }
                                        }
                                    }
                                    // The position is stored after the delta has used x and y.
                                    hole.Instances[0].Xpos = x;
                                    hole.Instances[0].Ypos = y;
                                    // A deleted hole gets its status with the last argument false,
                                    // and every other hole passes isChangeFile.
                                    if (hole.Instances[0].Changed == clsInstance.InstanceChanged.ICDeleted)
                                        hole.Instances[0].Status = inst.GetStatus(this.Items(), ref hasRejections, mChanges, false);
                                    else
                                        hole.Instances[0].Status = inst.GetStatus(this.Items(), ref hasRejections, mChanges, isChangeFile);
                                    hole.AssociatedPart = inst.AssociatedPart;

                                    hole.SWSketchId = iStFeature.GetSketchId();

                                    // When the feature has no sketch id, a matched previous hole
                                    // lends its own. The cast requires the previous instance's
                                    // parent to be a hole.
                                    if (string.IsNullOrEmpty(hole.SWSketchId) && prevIns != null)
                                        hole.SWSketchId = ((cwUDTDEF.clsHole)prevIns.parentComponent).SWSketchId;

                                    // The notes follow the same rule as for keepouts: the change
                                    // note outside responses, the response note inside them.
                                    if (mChanges != null)
                                    {
                                        if (!IsResponse())
                                            hole.Instances[0].EDMDChangeNote = inst.GetChangeNote(this.Items(), mChanges, false);
                                        else
                                            hole.Instances[0].EDMDResponseNote = inst.GetChangeNote(this.Items(), mChanges, true);
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }


        /// <summary>
        /// Looks for outline items first by the instance property TYPE equal to BOARDOUTLINE, then
        /// by the instance name BOARDOUTLINE. It returns the first item with a sequence above 0,
        /// else the first item found, and null when neither lookup returns anything.
        /// </summary>
        EDMDItem GetBoardItemFromExpedition()
        {
            EDMDItem[] items = GetItemsByInstanceProperty("TYPE", "BOARDOUTLINE", this.Items());
            if (items == null)
                items = GetItemsByInstanceName("BOARDOUTLINE", this.Items());
            if (items == null)
                return null;
            foreach (EDMDItem item in items)
            {
                if (item.Identifier.Sequence > 0)
                    return item;
            }
            return items[0];
        }

        /// <summary>
        /// Returns the first non-empty ICMIDX_ATTRIBUTE_NAME value found in the user properties of
        /// the external sources. Any exception is swallowed, so the caller gets the last value read
        /// before the failure, or an empty string.
        /// </summary>
        public string GetBoardNameProE()
        {
            string boardName = "";
            try
            {
                if (ExternalSources() != null)
                {
                    foreach (EDMDExternalSource externalSource in ExternalSources())
                    {
                        boardName = GetPropertyValueByName("ICMIDX_ATTRIBUTE_NAME", externalSource.UserProperty);
                        if (boardName != "")
                            break;
                    }
                }
            }
            catch { }
            return boardName;
        }

        /// <summary>
        /// Looks up the item whose instance property Name equals the external-source board name. It
        /// returns null when that name is empty or nothing matches.
        /// </summary>
        public EDMDItem GetBoardItemFromProE()
        {
            EDMDItem boardItem = null;
            string boardName = GetBoardNameProE();
            if (boardName != "")
            {
                boardItem = GetItemByInstanceProperty("Name", boardName, this.Items());
                if (boardItem != null)
                    GetItemById(boardItem.ItemInstance.Item, this.Items());
            }
            return boardItem;
        }

        /// <summary>
        /// Treats the points as a ring in which each point pairs with the next and the last pairs
        /// with the first. Runs of straight segments become one polyline. When the next point ends
        /// an arc or is a circle, the pending polyline is closed off and that arc or circle gets
        /// its own composite curve. Polylines are registered in PolyLine5. Composite curves go into
        /// CompositeCurve5 only when addToDataSet is set, but always into the result, which is null
        /// for null or empty input.
        /// </summary>
        public EDMDCompositeCurve[] CurvesFromPoints(EDMDCartesianPoint[] points, bool addToDataSet, string prefix, double thickness, EDMDBase.UnitsEnum units, bool closeLoop, string name)
        {
            EDMDCompositeCurve[] comps = null;
            EDMDCompositeCurve comp = null;
            EDMDPolyLine pLine = null;
            EDMDCartesianPoint currPoint = null;
            EDMDCartesianPoint nextPoint = null;
            bool isClosed = false;

            // An empty prefix becomes "POLYLINE" before it is passed on when polylines are
            // registered.
            if (prefix == "")
                prefix = "POLYLINE";

            if (points != null)
            {
                for (int i = 0; i < points.Length; i++)
                {
                    currPoint = points[i];
                    // The last index wraps to points[0] and sets isClosed, which marks the final
                    // iteration.
                    if (i < points.Length - 1)
                        nextPoint = points[i + 1];
                    else
                    {
                        nextPoint = points[0];
                        isClosed = true;
                    }
                    // The next point is a plain line end, so the segment joins the pending
                    // polyline. A new polyline starts at the current point.
                    if (nextPoint.GetEndArc() == null && nextPoint.GetCircle() == null)
                    {
                        if (pLine == null)
                        {
                            pLine = new EDMDPolyLine();
                            pLine.AddPoint(currPoint.id);
                            if (!cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                            {
                                // Thickness is set on the polyline only when the new IDX3 option
                                // is off.
                                pLine.SetThickness(thickness, units);
                            }
                            if (name != "")
                                pLine.Name = name;
                        }
                        // On the wrap step the segment back to the first point is added only when
                        // closeLoop is set. For straight points A, B, C this gives A-B-C-A with
                        // closeLoop and A-B-C without it.
                        if (closeLoop || !isClosed)
                            pLine.AddPoint(nextPoint.id);
                        // On the final step the pending polyline is registered and wrapped in a
                        // composite curve. For A straight, B ending an arc and C straight, the
                        // result is the arc's curve followed by polyline B-C(-A).
                        if (isClosed)
                        {
                            EDMD.Common.AddItem<EDMDPolyLine>(ref PolyLine5, pLine, prefix, true);
                            comp = new EDMDCompositeCurve("COMPOSITECURVE", pLine.id, name);
                            pLine = null;
                            if (addToDataSet)
                                EDMD.Common.AddItem<EDMDCompositeCurve>(ref CompositeCurve5, comp, "COMPOSITECURVE", true);
                            EDMD.Common.AddItem<EDMDCompositeCurve>(ref comps, comp, "", false);
                        }
                    }
                    else
                    {
                        // A pending polyline is closed off first, so the curves stay in the same
                        // order as the points.
                        if (pLine != null)
                        {
                            EDMD.Common.AddItem<EDMDPolyLine>(ref PolyLine5, pLine, prefix, true);
                            comp = new EDMDCompositeCurve("COMPOSITECURVE", pLine.id, name);
                            pLine = null;
                            if (addToDataSet)
                                EDMD.Common.AddItem<EDMDCompositeCurve>(ref CompositeCurve5, comp, "COMPOSITECURVE", true);
                            EDMD.Common.AddItem<EDMDCompositeCurve>(ref comps, comp, "", false);
                        }

                        // An arc end takes precedence over a circle when a point has both. A
                        // circle is also renamed to the given name.
                        if (nextPoint.GetEndArc() != null)
                            comp = new EDMDCompositeCurve("COMPOSITECURVE", nextPoint.GetEndArc().id, name);
                        else if (nextPoint.GetCircle() != null)
                        {
                            nextPoint.GetCircle().Name = name;
                            comp = new EDMDCompositeCurve("COMPOSITECURVE", nextPoint.GetCircle().id, name);
                        }
                        pLine = null;
                        if (addToDataSet)
                            EDMD.Common.AddItem<EDMDCompositeCurve>(ref CompositeCurve5, comp, "COMPOSITECURVE", true);
                        EDMD.Common.AddItem<EDMDCompositeCurve>(ref comps, comp, "", false);
                    }
                }
            }
            return comps;
        }

        /// <summary>
        /// The board item comes from the outline lookup, and from the external-source name if that
        /// finds nothing. Its THICKNESS instance property is parsed and returned as read, without
        /// the unit conversion applied to keepout bounds. The result is 0 when there is no item or
        /// the property is empty.
        /// </summary>
        public double GetBoardHeight()
        {
            string sVal = "";
            double height = 0;
            EDMDItem boardItem = GetBoardItemFromExpedition();
            if (boardItem == null)
                boardItem = GetBoardItemFromProE();
            if (boardItem != null)
            {
                sVal = GetPropertyValueByName("THICKNESS", boardItem.ItemInstance.UserProperty);
                // Either decimal mark is read, whatever the current culture.
                if (sVal != "")
                    height = EDMD.Common.ParseEitherMark(sVal);
            }
            return height;
        }
    }
}
