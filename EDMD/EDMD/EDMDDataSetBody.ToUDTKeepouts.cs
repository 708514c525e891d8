/*
 * Converts between the EDMD data set and the UDT board model in both directions. FromUDTComponents
 * adds board components as items under a board assembly item, and CurvesFromPoints turns a point
 * list into polylines and composite curves. ToUDTKeepout builds keepouts from keep-in and keep-out
 * elements, and ToUDTBoard builds the board outline, its thickness and its cutouts. The import
 * side compares each instance with earlier revisions through FindInstanceInPreviousRevision, and
 * with the deletion names in mChanges through IsInstanceDeleted, to set its Changed state. The
 * fields mChanges, mUnits, hasRejections and revStatus are shared across these methods. ToUDTBoard
 * creates the board first and then calls ToUDTCutOuts, which attaches holes to that board.
 */
using System;
using cwUDTDEF;
using Microsoft.Win32;
using System.IO;
using System.Windows.Forms;
using System.Xml.Serialization;


namespace EDMD
{
    public partial class EDMDDataSetBody : EDMDBase
    {

        /// <summary>
        /// Walks the board's components and adds items for them under the board assembly item.
        /// changes is passed by reference, so a change set created here reaches the caller even
        /// when no component is added.
        /// </summary>
        public void FromUDTComponents(clsBoard brd, EDMDItem brdAssyItem, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, bool baseLine, string scope, ref EDMDChanges changes)
        {
            int geometry = 0;

            // A baseline writes geometry 0 and any other export writes 1. A non-baseline export
            // also gets a change set created when the caller passed none.
            if (!baseLine)
                geometry = 1;

            if (changes == null && !baseLine)
                changes = new EDMDChanges();

            // A board with a null component array adds no items, but a non-baseline export has
            // still created a change set above.
            if (brd.Components != null)
            {
                foreach (clsComponent comp in brd.Components)
                {
                    // Only components with at least one unfiltered instance are exported.
                    if (HasUnfilteredInstances(comp.Instances))
                    {
                        // Non-baseline exports add each component twice: once with the extra true
                        // flag and geometry 0, then again with the geometry value.
                        if (!baseLine)
                            AddItem(comp, comp, ref brdAssyItem, units, angUnits, baseLine, scope, "CMP", null, 0, true, ref changes);

                        // A baseline export reaches only this call, and it passes geometry 0
                        // because geometry stays 0 when baseLine is true.
                        AddItem(comp, comp, ref brdAssyItem, units, angUnits, baseLine, scope, "CMP", null, geometry, ref changes);
                    }
                }
            }
        }

        /// <summary>
        /// Builds UDT keepouts from keep-in elements first and then keep-out elements, into one
        /// array that grows by one slot per accepted shape. Returns null when no shape qualifies.
        /// importErrs is passed by reference but is neither read nor set here.
        /// </summary>
        public clsKeepout[] ToUDTKeepout(EDMDMain.EDMDBoardInfo boardInfo, clsECADRevisions prevRevs, ref clsImportError[] importErrs)
        {
            EDMDItem item = null;
            EDMDCompositeCurve[] cCurves = null;
            EDMDCurveSet2d defShape = null;
            EDMDItemInstance[] insts = null;
            clsKeepout keepout = null;
            clsBaseGeometry prevShape = null;
            clsKeepout[] keepouts = null;
            clsInstance curInst = null;
            clsInstance prevInst = null;
            bool bAdd = false;
            // bIns decides for each shape whether the keepout built for it enters the result. It
            // and bAdd are reset at the start of every shape.
            bool bIns = true;
            // cnt counts the keepouts in the result across both loops. cnt2 numbers the default
            // names and restarts for keep-outs.
            int cnt = 0;
            int cnt2 = 0;
            // Items from the latest revision are tried first. When a shape is found only in the
            // full item list, bAdd marks it as an older item, and it is kept only if every
            // instance turns out Deleted.
            EDMDItem[] latestItems = GetLatestItems(mChanges == null, Items());

            // A null keep-in collection skips the keep-in pass, and the keep-out pass still runs.
            if (KeepIns() != null)
            {
                foreach (EDMDKeepIn ki in KeepIns())
                {
                    bIns = true;
                    bAdd = false;
                    // The keep-in's own id is used as the shape id for this lookup.
                    item = GetItemByShapeId(ki.id, latestItems);
                    if (item == null)
                    {
                        bAdd = true;
                        item = GetItemByShapeId(ki.id, Items());
                    }
                    // A keep-in with no item in either list is skipped. It gets no default number
                    // and adds nothing to the result.
                    if (item != null)
                    {
                        // The shape element reference leads to the defining curve set. Its
                        // composite curves give the outline, and its bounds give the height.
                        defShape = GetDefiningShape(GetShapeById(ki.ShapeElement));
                        cCurves = GetCompositeCurves(defShape);
                        insts = GetItemInstancesByItemName(item.id, Items());
                        // GetLatestInstances narrows the item's instances. When it returns null,
                        // the keep-in keepout has no instances but can still be added below.
                        insts = GetLatestInstances(insts);
                        if (cCurves != null)
                        {
                            // cnt2 rises only when curves exist, so the default names run KeepIn
                            // 1, KeepIn 2 and so on with no gaps for skipped shapes.
                            cnt2 += 1;
                            keepout = GetKeepoutFromCurves(cCurves, ki.ToUDTGeometryType(), ki.ToUDTKeepoutType(), "KeepIn " + cnt2, false);
                            // The bounds are stored as text. They are parsed, then converted from
                            // the file units to metric for the extrusion heights.
                            keepout.Shape.Extrusions[0].zMax = EDMDBase.ConvertUnits(StringToDouble(defShape.UpperBound.Value), mUnits, EDMDBase.UnitsEnum.Metric);
                            keepout.Shape.Extrusions[0].zMin = EDMDBase.ConvertUnits(StringToDouble(defShape.LowerBound.Value), mUnits, EDMDBase.UnitsEnum.Metric);
                            // The owner comes from the item's system scope and is cast to the
                            // keepout owner enum, so the cast relies on the two enums sharing
                            // numeric values.
                            keepout.Owner = (cwUDTDEF.clsKeepout.KeepoutOwner)(GetUDTOwner(item.Identifier.SystemScope));
                            if (insts != null)
                            {
                                foreach (EDMDItemInstance ii in insts)
                                {
                                    // Every latest instance adds one instance to the same keepout.
                                    // A shape placed three times therefore yields one keepout with
                                    // three instances, not three keepouts.
                                    curInst = keepout.AddInstance();
                                    // The instance is on top when the upper bound of the defining
                                    // shape is zero or above.
                                    curInst.OnTop = StringToDouble(defShape.UpperBound.Value) >= 0;
                                    curInst.ID = ii.InstanceName.ObjectName;
                                    // The assembly id is the number of the item that owns this
                                    // instance, looked up through Items().
                                    curInst.EDMDAssemblyID = GetItemByInstance(ii, Items()).Identifier.Number;
                                    // The keepout is first named after the instance, so with
                                    // several instances the last ID remains. A keep-in with a
                                    // non-empty name overrides it every time.
                                    keepout.Name = curInst.ID;
                                    if (!string.IsNullOrEmpty(ki.Name))
                                        keepout.Name = ki.Name;

                                    // GetStatus receives the shared hasRejections flag by
                                    // reference and may set it while reading the instance status.
                                    curInst.Status = ii.GetStatus(Items(), ref hasRejections, mChanges);
                                    // The order of these tests matters. With no previous revisions
                                    // nothing counts as changed. An instance unseen before is New,
                                    // and only then are the deletion list and response mode
                                    // consulted.
                                    prevInst = FindInstanceInPreviousRevision(boardInfo, keepout.Type, curInst, prevRevs, ref prevShape);
                                    if (prevRevs == null)
                                        curInst.Changed = clsInstance.InstanceChanged.NoChange;
                                    else if (prevInst == null)
                                        curInst.Changed = clsInstance.InstanceChanged.NEW;
                                    else if (IsInstanceDeleted(curInst))
                                        curInst.Changed = clsInstance.InstanceChanged.Deleted;
                                    else if (IsResponse())
                                        curInst.Changed = prevInst.Changed;
                                    else
                                        curInst.Changed = clsInstance.InstanceChanged.Revised;

                                    // An item found only outside the latest revision is dropped
                                    // from the result unless this instance is Deleted. This lets
                                    // deletions still reach the caller while stale items stay out.
                                    if (bAdd && curInst.Changed != clsInstance.InstanceChanged.Deleted)
                                        bIns = false;

                                    // The single extrusion is renamed after each instance, so
                                    // after the loop it carries the last instance's ID.
                                    keepout.Shape.Extrusions[0].Name = curInst.ID;
                                    keepout.Shape.Extrusions[0].ExtrudeType = clsExtrusion.enmExtrudeType.Path;
                                    keepout.RoutingLayerType = ii.GetRoutingLayer();
                                    // Every instance of the keepout gets the shape's position, so
                                    // all instances share one location and there is no
                                    // per-instance placement.
                                    curInst.Xpos = keepout.Shape.Xpos;
                                    curInst.Ypos = keepout.Shape.Ypos;
                                    curInst.Owner = GetUDTOwner(item.Identifier.SystemScope);

                                    // revStatus is a shared field that is overwritten for each
                                    // instance. After the loops it holds the value for the last
                                    // instance processed while a change set existed.
                                    if (mChanges != null)
                                        revStatus = ii.GetParent().GetRevisionStatus(Items());

                                    // prevShape is set by FindInstanceInPreviousRevision only when
                                    // a match is found, and it is cleared at the start of each
                                    // search. A new instance therefore never inherits an earlier
                                    // shape.
                                    if (prevShape != null)
                                    {
                                        // When the new curves produced no line segments, the
                                        // geometry from the previous revision stands in for the
                                        // shape.
                                        if (keepout.Shape.Extrusions[0].nLineSegments == 0)
                                            keepout.Shape = prevShape;
                                        if (curInst.Changed == clsInstance.InstanceChanged.Revised)
                                        {
                                            // dLocation is previous minus current, so previous X
                                            // 10 and current X 7 give 3.
                                            curInst.dLocation.Xpos = prevInst.Xpos - curInst.Xpos;
                                            curInst.dLocation.Ypos = prevInst.Ypos - curInst.Ypos;
                                        }
                                    }

                                    // The instance's stratum name picks the layer number. An
                                    // unknown name leaves the layer as AddInstance created it.
                                    EDMDStratum stratum = GetStratumFromName(ii.GetStratumName());
                                    if (stratum != null)
                                        curInst.Location.layer = stratum.GetLayerNo();

                                }
                            }
                            // The shape position is copied into each instance above and only then
                            // zeroed, so the shape stays relative to its instances.
                            keepout.Shape.Xpos = 0;
                            keepout.Shape.Ypos = 0;
                        }
                        // Keep-ins are appended after the instance branch, even when there are no
                        // instances. Keep-outs below are appended only inside that branch.
                        if (bIns && cCurves != null)
                        {
                            cnt += 1;
                            // Array.Resize on a null array creates one of the requested length, so
                            // the first accepted keepout starts the array.
                            Array.Resize(ref keepouts, cnt);
                            keepouts[cnt - 1] = keepout;
                        }
                    }
                }
            }
            // cnt2 is reset so the keep-out names start again at KeepOut 1, while cnt keeps
            // counting into the same result array.
            cnt2 = 0;
            if (KeepOuts() != null)
            {
                // Keep-outs follow the keep-in steps, except for the OnTop rule, the missing
                // stratum layer and where the append happens.
                foreach (EDMDKeepOut ko in KeepOuts())
                {
                    bIns = true;
                    bAdd = false;
                    item = GetItemByShapeId(ko.id, latestItems);
                    if (item == null)
                    {
                        bAdd = true;
                        item = GetItemByShapeId(ko.id, Items());
                    }
                    if (item != null)
                    {
                        defShape = GetDefiningShape(GetShapeById(ko.ShapeElement));
                        cCurves = GetCompositeCurves(defShape);
                        insts = GetItemInstancesByItemName(item.id, Items());
                        insts = GetLatestInstances(insts);
                        if (cCurves != null)
                        {
                            cnt2 += 1;
                            keepout = GetKeepoutFromCurves(cCurves, ko.ToUDTGeometryType(), ko.ToUDTKeepoutType(), "KeepOut " + cnt2, false);
                            keepout.Shape.Extrusions[0].zMax = EDMDBase.ConvertUnits(StringToDouble(defShape.UpperBound.Value), mUnits, EDMDBase.UnitsEnum.Metric);
                            keepout.Shape.Extrusions[0].zMin = EDMDBase.ConvertUnits(StringToDouble(defShape.LowerBound.Value), mUnits, EDMDBase.UnitsEnum.Metric);
                            keepout.Owner = (cwUDTDEF.clsKeepout.KeepoutOwner)(GetUDTOwner(item.Identifier.SystemScope));
                            if (insts != null)
                            {
                                foreach (EDMDItemInstance ii in insts)
                                {
                                    curInst = keepout.AddInstance();
                                    // This bound-based value is replaced further down by the
                                    // routing-layer rule, so for keep-outs only that later value
                                    // remains.
                                    curInst.OnTop = StringToDouble(defShape.UpperBound.Value) >= 0;
                                    curInst.ID = ii.InstanceName.ObjectName;
                                    curInst.EDMDAssemblyID = GetItemByInstance(ii, Items()).Identifier.Number;
                                    keepout.Name = curInst.ID;
                                    if (!string.IsNullOrEmpty(ko.Name))
                                        keepout.Name = ko.Name;

                                    curInst.Status = ii.GetStatus(Items(), ref hasRejections, mChanges);
                                    // The keepout's Type selects which list of the earlier boards
                                    // is searched for a matching instance ID.
                                    prevInst = FindInstanceInPreviousRevision(boardInfo, keepout.Type, curInst, prevRevs, ref prevShape);
                                    if (prevRevs == null)
                                        curInst.Changed = clsInstance.InstanceChanged.NoChange;
                                    else if (prevInst == null)
                                        curInst.Changed = clsInstance.InstanceChanged.NEW;
                                    else if (IsInstanceDeleted(curInst))
                                        curInst.Changed = clsInstance.InstanceChanged.Deleted;
                                    else if (IsResponse())
                                        curInst.Changed = prevInst.Changed;
                                    else
                                        curInst.Changed = clsInstance.InstanceChanged.Revised;

                                    // A single instance that is not Deleted is enough to drop a
                                    // keep-out that was found only outside the latest revision.
                                    if (bAdd && curInst.Changed != clsInstance.InstanceChanged.Deleted)
                                        bIns = false;

                                    keepout.Shape.Extrusions[0].Name = curInst.ID;
                                    keepout.Shape.Extrusions[0].ExtrudeType = clsExtrusion.enmExtrudeType.Path;
                                    keepout.RoutingLayerType = ii.GetRoutingLayer();
                                    curInst.Xpos = keepout.Shape.Xpos;
                                    curInst.Ypos = keepout.Shape.Ypos;
                                    curInst.Owner = GetUDTOwner(item.Identifier.SystemScope);
                                    // For keep-outs the routing layer overrides the bound-based
                                    // OnTop set earlier. A top routing layer gives false and any
                                    // other layer gives true.
                                    if (keepout.RoutingLayerType == clsKeepout.RoutingLayers.Top_Routing_Layer)
                                        curInst.OnTop = false;
                                    else
                                        curInst.OnTop = true;

                                    if (mChanges != null)
                                        revStatus = ii.GetParent().GetRevisionStatus(Items());

                                    // Unlike keep-ins, keep-outs set no stratum layer on their
                                    // instances. Their layer comes only through RoutingLayerType.
                                    if (prevShape != null)
                                    {
                                        if (keepout.Shape.Extrusions[0].nLineSegments == 0)
                                            keepout.Shape = prevShape;
                                        if (curInst.Changed == clsInstance.InstanceChanged.Revised)
                                        {
                                            curInst.dLocation.Xpos = prevInst.Xpos - curInst.Xpos;
                                            curInst.dLocation.Ypos = prevInst.Ypos - curInst.Ypos;
                                        }
                                    }
                                }
                                // The shape position is zeroed here only when instances were
                                // present, because this sits inside the instance branch.
                                keepout.Shape.Xpos = 0;
                                keepout.Shape.Ypos = 0;
                                // A keep-out whose latest instances are null is never added, even
                                // when it has curves. A keep-in in the same case is added.
                                if (bIns)
                                {
                                    cnt += 1;
                                    Array.Resize(ref keepouts, cnt);
                                    keepouts[cnt - 1] = keepout;
                                }
                            }
                        }
                    }
                }
            }
            // The result is null when no keep-in or keep-out qualified, so callers get null rather
            // than an empty array.
            return keepouts;
        }

        /// <summary>
        /// Adds one hole to brd for every latest instance of each cutout or plated cutout feature,
        /// so a feature placed twice gives two holes. Each hole gets its own extrusion, the
        /// instance position in metric, the change note or response note, and a Changed state taken
        /// from the previous revisions.
        /// </summary>
        private void ToUDTCutOuts(EDMDMain.EDMDBoardInfo boardInfo, clsBoard brd, clsECADRevisions prevRevs)
        {
            EDMDCurveSet2d defShape = null;
            EDMDCompositeCurve[] cCurves = null;
            EDMDItem item = null;
            EDMDItemInstance[] insts = null;
            double xpos = 0.0D;
            double ypos = 0.0D;
            clsBaseGeometry prevShape = null;
            clsBaseComponent.ComponentType compType;
            EDMDCircleCenter ctr = null;
            EDMDCartesianPoint geom = null;
            clsInstance prevInst = null;

            if (InterStratumFeatures() != null)
            {
                foreach (EDMDInterStratumFeature isf in InterStratumFeatures())
                {
                    if (isf.InterStratumFeatureType != "")
                    {
                        // The feature type is compared without regard to case. Only cutouts and
                        // plated cutouts become holes, and other features are skipped.
                        if (isf.InterStratumFeatureType.ToUpper() == "CUTOUT")
                            compType = clsBaseComponent.ComponentType.CutOut;
                        else if (isf.InterStratumFeatureType.ToUpper() == "PLATEDCUTOUT")
                            compType = clsBaseComponent.ComponentType.PlatedCutOut;
                        else
                            continue;
                        // insts is cleared for each feature, so a feature with no item does not
                        // reuse the previous feature's instances.
                        insts = null;
                        item = GetItemByShapeId(isf.id, Items());
                        if (item != null)
                        {
                            insts = GetItemInstancesByItemName(item.id, Items());
                            insts = GetLatestInstances(insts);
                        }
                        if (insts != null)
                        {
                            foreach (EDMDItemInstance ii in insts)
                            {
                                // Positions are read from the instance and converted from the file
                                // units to metric before any comparison with earlier revisions.
                                xpos = ii.GetX(mUnits, EDMDBase.UnitsEnum.Metric);
                                ypos = ii.GetY(mUnits, EDMDBase.UnitsEnum.Metric);
                                // The per-instance values are reset, so the curves, centre, point
                                // or match of the previous instance cannot leak into this one.
                                cCurves = null;
                                ctr = null;
                                geom = null;
                                prevInst = null;
                                if (mChanges != null)
                                    revStatus = ii.GetParent().GetRevisionStatus(Items());

                                // The defining shape depends only on the feature but is fetched
                                // again for each instance, so every hole gets its own outline from
                                // the same source.
                                defShape = GetDefiningShape(GetShapeById(isf.ShapeElement));
                                if (defShape != null)
                                {
                                    cCurves = GetCompositeCurves(defShape);
                                    ctr = GetCircleCentre(defShape);
                                }
                                // A hole is built when the shape has composite curves, a circle
                                // centre, or both.
                                if (cCurves != null | ctr != null)
                                {
                                    // The circle centre refers to a point by id. The id is
                                    // resolved against the data set's cartesian points, and if no
                                    // point is found the composite curves are used instead.
                                    if (ctr != null)
                                        geom = GetPointById(ctr.Center, CartesianPoints());
                                    // AddHole is told whether the hole is plated, and the hole's
                                    // extrusion is created right after it.
                                    clsHole holeComps = brd.AddHole(compType == clsBaseComponent.ComponentType.PlatedCutOut);
                                    clsExtrusion holeShape = holeComps.Shape.AddExtrusion();
                                    holeComps.Type = compType;
                                    holeShape.ExtrudeType = clsExtrusion.enmExtrudeType.Path;
                                    // defShape is non-null here, because the curves and the centre
                                    // are only ever set from it.
                                    holeShape.zMax = EDMDBase.ConvertUnits(defShape.GetUpperBound(), mUnits, EDMDBase.UnitsEnum.Metric);
                                    holeShape.zMin = EDMDBase.ConvertUnits(defShape.GetLowerBound(), mUnits, EDMDBase.UnitsEnum.Metric);
                                    // The hole takes its custom name from the instance's user
                                    // properties. Without one, customName is left as AddHole set
                                    // it.
                                    if (ii.UserProperty != null)
                                    {
                                        foreach (EDMDUserProperty up in ii.UserProperty)
                                        {
                                            // Only the first CustomName property is used.
                                            if (up.Key.ObjectName == "CustomName")
                                            {
                                                holeComps.customName = up.GetValue();
                                                break;
                                            }

                                        }

                                    }
                                    // A circle centre point takes precedence, and the hole is made
                                    // from it with no offset. Otherwise the outline comes from the
                                    // composite curves and is turned about its own centre by the
                                    // instance rotation.
                                    if (geom != null)
                                    {
                                        // The centre point draws the hole outline into the
                                        // extrusion with zero X and Y offsets, in the file units.
                                        geom.ToLineSegment(holeShape, ctr, 0, 0, mUnits);
                                    }
                                    else
                                    {
                                        ShapeFromCompositeCurves(cCurves, holeShape);
                                        // The instance rotation is read in degrees, and zero skips
                                        // the rotation entirely.
                                        double ang = ii.Transformation.GetRotation(EDMDBase.AngularUnitsEnum.Degs);
                                        if (0 != ang)
                                        {
                                            double x = 0.0f;
                                            double y = 0.0f;
                                            holeShape.GetCentre(ref x, ref y);
                                            holeShape.Rotate(ang, x, y);
                                        }

                                    }
                                    // The hole id and its first instance ID are both the instance
                                    // name. Instances[0] is the instance AddHole provides.
                                    holeComps.SetId(ii.InstanceName.ObjectName);
                                    holeComps.Instances[0].ID = ii.InstanceName.ObjectName;
                                    holeComps.Instances[0].EDMDAssemblyID = GetItemByInstance(ii, Items()).Identifier.Number;
                                    // Unlike keepouts, the owner comes from the instance's scope
                                    // rather than the item's. It is then cast to the hole owner
                                    // enum by numeric value.
                                    holeComps.Instances[0].Owner = GetUDTOwner(ii.InstanceName.SystemScope);
                                    holeComps.HoleOwner = (cwUDTDEF.clsHole.enmHoleOwner)(holeComps.Instances[0].Owner);
                                    // A deleted cutout is never looked up in earlier revisions.
                                    // Every other cutout starts as New and becomes Revised once a
                                    // previous instance is found.
                                    if (prevRevs == null)
                                        holeComps.Instances[0].Changed = clsInstance.InstanceChanged.NoChange;
                                    else if (IsInstanceDeleted(holeComps.Instances[0]))
                                        holeComps.Instances[0].Changed = clsInstance.InstanceChanged.Deleted;
                                    else
                                    {
                                        holeComps.Instances[0].Changed = clsInstance.InstanceChanged.NEW;
                                        prevInst = FindInstanceInPreviousRevision(boardInfo, compType, holeComps.Instances[0], prevRevs, ref prevShape);
                                    }
                                    // prevInst stays null for baseline imports and deleted holes,
                                    // so only a found match turns the state to Revised. For
                                    // example, previous X 12 and current X 10 give dLocation X 2.
                                    if (prevInst != null)
                                    {
                                        holeComps.Instances[0].Changed = clsInstance.InstanceChanged.Revised;
                                        holeComps.Instances[0].dLocation.Xpos = prevInst.Xpos - xpos;
                                        holeComps.Instances[0].dLocation.Ypos = prevInst.Ypos - ypos;
                                    }
                                    // The positions are stored after dLocation is worked out, and
                                    // that calculation used the local xpos and ypos.
                                    holeComps.Instances[0].Xpos = xpos;
                                    holeComps.Instances[0].Ypos = ypos;
                                    // hasRejections is shared by reference with the keepout
                                    // conversion, so a rejection found in either place sets it.
                                    holeComps.Instances[0].Status = ii.GetStatus(Items(), ref hasRejections, mChanges);
                                    holeComps.AssociatedPart = ii.AssociatedPart;
                                    holeComps.SWSketchId = isf.GetSketchId();
                                    // With a change set, a request stores the change note and a
                                    // response stores the response note, and the last argument
                                    // tells GetChangeNote which one to build.
                                    if (mChanges != null)
                                    {
                                        if (!IsResponse())
                                            holeComps.Instances[0].EDMDChangeNote = ii.GetChangeNote(Items(), mChanges, false);

                                        else
                                            holeComps.Instances[0].EDMDResponseNote = ii.GetChangeNote(Items(), mChanges, true);

                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Finds the item that holds the board outline, or returns null when neither the property
        /// lookup nor the name lookup finds one.
        /// </summary>
        private EDMDItem GetBoardItemFromExpedition()
        {
            // The outline is matched first by the TYPE instance property and then by instance
            // name.
            EDMDItem[] items = GetItemsByInstanceProperty("TYPE", "BOARDOUTLINE", Items());
            if (items == null)
                items = GetItemsByInstanceName("BOARDOUTLINE", Items());

            if (items == null)
                return null;

            foreach (EDMDItem itm in items)
            {
                // A board item with a positive sequence number is preferred. Otherwise the first
                // match is used.
                if (itm.Identifier.Sequence > 0)
                    return itm;
            }
            // When no match has a positive sequence, the first match is returned.
            return items[0];
        }

        /// <summary>
        /// Reads the board part name from the user properties of the external sources, and returns
        /// an empty string when there are no sources or no value.
        /// </summary>
        public string GetBoardNameProE()
        {
            string partName = "";
            // Any failure while reading the sources leaves the name empty instead of propagating.
            try
            {
                if (ExternalSources() != null)
                {
                    foreach (EDMDExternalSource es in ExternalSources())
                    {
                        // The first external source with a non-empty name attribute wins, and an
                        // empty string means none was found.
                        partName = GetPropertyValueByName("ICMIDX_ATTRIBUTE_NAME", es.UserProperty);
                        if (partName != "")
                            break;
                    }
                }
            }
            catch { }
            return partName;
        }

        /// <summary>
        /// Finds the item whose instance has a Name property equal to the external source name. An
        /// empty name skips the lookup and returns null.
        /// </summary>
        public EDMDItem GetBoardItemFromProE()
        {
            EDMDItem item = null;

            string itmName = GetBoardNameProE();
            if (itmName != "")
            {
                item = GetItemByInstanceProperty("Name", itmName, Items());
                if (item != null)
                    GetItemById(item.ItemInstance.Item, Items());
            }
            return item;
        }

        /// <summary>
        /// Turns an ordered point list into composite curves and returns them in outline order, or
        /// null for null points. Polylines are always stored in PolyLine5, while composite curves
        /// go into CompositeCurve5 only with addToDataSet. Thickness and name apply to the
        /// polylines, and arcs and circles are referred to by the id they already carry.
        /// </summary>
        public EDMDCompositeCurve[] CurvesFromPoints(EDMDCartesianPoint[] points, bool addToDataSet, string prefix, double thickness, EDMDBase.UnitsEnum units, 
            bool closeLoop, string name)
        {
            EDMDCompositeCurve[] cC = null;
            EDMDCompositeCurve curve = null;
            EDMDPolyLine polyL = null;
            EDMDCartesianPoint curPt = null;
            EDMDCartesianPoint nextPt = null;
            bool bEnd = false;

            // An empty prefix falls back to POLYLINE for the generated polyline ids.
            if (prefix == "")
                prefix = "POLYLINE";

            if (points != null)
            {
                // Each point is joined to the next, and the last point wraps to the first.
                // Consecutive straight segments collect into one polyline. A point that ends an
                // arc or carries a circle closes the polyline and becomes a curve of its own. For
                // example, A, B, C with an arc ending at C gives one polyline A-B followed by the
                // arc curve.
                for (int i = 0; i < points.Length; i++)
                {
                    curPt = points[i];
                    if (i < points.Length - 1)
                        nextPt = points[i + 1];
                    else
                    {
                        nextPt = points[0];
                        bEnd = true;
                    }
                    if (nextPt.GetEndArc() == null && nextPt.GetCircle() == null)
                    {
                        // A new polyline starts at the current point and takes the thickness in
                        // the given units. An empty name leaves its Name unset.
                        if (polyL == null)
                        {
                            polyL = new EDMDPolyLine();
                            polyL.AddPoint(curPt.id);
                            polyL.SetThickness(thickness, units);
                            if (name != "")
                                polyL.Name = name;
                        }

                        // Without closeLoop, the segment from the last point back to the first is
                        // left out, so the outline stays open.
                        if (closeLoop | !bEnd)
                            polyL.AddPoint(nextPt.id);
                        // At the last point the pending polyline is stored and wrapped in a
                        // composite curve. It is added to the data set only when addToDataSet is
                        // set, but it is always returned.
                        if (bEnd)
                        { 
                            // The pending polyline is stored before the composite curve that
                            // refers to it by id is created, then it is cleared so the next run
                            // starts fresh.
                            Common.AddItem(ref this.PolyLine5, polyL, prefix, true);
                            curve = new EDMDCompositeCurve("COMPOSITECURVE", polyL.id, name);
                            polyL = null;
                            if (addToDataSet)
                                Common.AddItem(ref this.CompositeCurve5, curve, "COMPOSITECURVE", true);
                            // Each curve joins the returned array in point order, whether or not
                            // it also went into the data set.
                            Common.AddItem(ref cC, curve, "", false);
                        }
                    }
                    else
                    {
                        // A straight run in progress is closed before the arc or circle curve is
                        // added, which keeps the outline order.
                        if (polyL != null)
                        {
                            Common.AddItem(ref this.PolyLine5, polyL, prefix, true);
                            curve = new EDMDCompositeCurve("COMPOSITECURVE", polyL.id, name);
                            polyL = null;
                            if (addToDataSet)
                                Common.AddItem(ref this.CompositeCurve5, curve, "COMPOSITECURVE", true);
                            Common.AddItem(ref cC, curve, "", false);
                        }
                        // The end arc is checked before the circle, so a point carrying both gives
                        // an arc curve.
                        if (nextPt.GetEndArc() != null)
                            curve = new EDMDCompositeCurve("COMPOSITECURVE", nextPt.GetEndArc().id, name);
                        else if (nextPt.GetCircle() != null)
                        {
                            // A circle also takes the given name, so the circle and its curve
                            // share it.
                            nextPt.GetCircle().Name = name;
                            curve = new EDMDCompositeCurve("COMPOSITECURVE", nextPt.GetCircle().id, name);
                        }
                        // At the last point, an arc or circle on the first point is still added
                        // without closeLoop, because that flag governs only the straight closing
                        // segment.
                        if (addToDataSet)
                            Common.AddItem(ref this.CompositeCurve5, curve, "COMPOSITECURVE", true);
                        Common.AddItem(ref cC, curve, "", false);
                    }
                }
            }
            return cC;
        }

        /// <summary>
        /// Returns the board thickness from the outline item's THICKNESS property. It tries the
        /// board outline lookup first, then the external source name, and returns 0 when neither
        /// finds an item or the property is empty.
        /// </summary>
        public double GetBoardHeight()
        {
            string val = "";
            double boardHeight = 0.0D;
            EDMDItem board = GetBoardItemFromExpedition();
            if (board == null)
                board = GetBoardItemFromProE();

            if (board != null)
            {
                // The property is read from the user properties of the item's instance, not from
                // the item itself.
                val = GetPropertyValueByName("THICKNESS", board.ItemInstance.UserProperty);
                // Either decimal mark is read, whatever the current culture; text that is not a
                // number throws. The value is returned in the file's own units, without conversion.
                if (val != "")
                    boardHeight = EDMD.Common.ParseEitherMark(val);
            }
            return boardHeight;
        }

        /// <summary>
        /// Builds a board with its outline extrusion and then its cutouts. boardHeight is set to
        /// the metric thickness only when a board item is found, and otherwise keeps the caller's
        /// value. importErrs is neither read nor set here.
        /// </summary>
        public clsBoard ToUDTBoard(EDMDMain.EDMDBoardInfo boardInfo, clsECADRevisions prevRevs, ref clsImportError[] importErrs, ref double boardHeight)
        {
            clsBoard board = new clsBoard();
            string val = "";
            double height = 0.0D;
            EDMDCompositeCurve[] curves = null;
            clsExtrusion shape = null;
            EDMDShapeElement[] shapes = null;
            EDMDItem brdItm = GetBoardItemFromExpedition();
            if (brdItm == null)
                brdItm = GetBoardItemFromProE();
            if (brdItm != null)
            {
                // Unlike GetBoardHeight, this parse uses the current culture's number format and
                // does not accept either decimal mark.
                val = GetPropertyValueByName("THICKNESS", brdItm.ItemInstance.UserProperty);
                board.Name = boardInfo.boardName;
                if (val != "")
                    height = Double.Parse(val);

                // The thickness is handed back in metric units.
                boardHeight = EDMDBase.ConvertUnits(height, mUnits, EDMDBase.UnitsEnum.Metric);
                board.Height = boardHeight;
                // The shapes come from the stratum of the board item's instance.
                shapes = GetShapes(GetStratum(brdItm.ItemInstance));
                // The first shape of the board stratum is the outline.
                if (shapes != null)
                    curves = GetCompositeCurves(GetDefiningShape(shapes[0]));

                // The outline instance is placed on top and carries the item number as both its ID
                // and its assembly id.
                clsInstance compInst = board.AddInstance();
                compInst.OnTop = true;
                compInst.ID = brdItm.Identifier.Number;
                compInst.EDMDAssemblyID = brdItm.Identifier.Number;
                board.Type = clsBaseComponent.ComponentType.BOARD;
                board.Name = boardInfo.boardName;
                // A board that already has an extrusion reuses the first one for the outline
                // instead of adding another.
                if (board.Shape.nExtrusions == 0)
                    shape = board.Shape.AddExtrusion();
                else
                    shape = board.Shape.Extrusions[0];
                if (curves != null)
                {
                    ShapeFromCompositeCurves(curves, shape);
                    // Later shapes are added as extra path extrusions only when they are inverted.
                    for (int i = 1; i < shapes.Length; i++)
                    {
                        if (shapes[i].Inverted)
                        {
                            // Each inverted shape gets a fresh path extrusion for its curves, so
                            // one board can carry several paths beside the outline.
                            curves = GetCompositeCurves(GetDefiningShape(shapes[i]));
                            shape = board.Shape.AddExtrusion();
                            shape.ExtrudeType = clsExtrusion.enmExtrudeType.Path;
                            ShapeFromCompositeCurves(curves, shape);

                        }
                    }
                }
            }
            // The board ID is the board info as text, and it is set even when no outline item was
            // found.
            board.ID = boardInfo.ToString();
            if (string.IsNullOrEmpty(board.Name))
                board.Name = boardInfo.boardName;
            // The board always has at least one instance, even when no outline item was found.
            if (board.Instances == null)
                board.AddInstance();

            // Cutouts are added after the outline so they attach to this board.
            ToUDTCutOuts(boardInfo, board, prevRevs);
            return board;
        }


        /// <summary>
        /// Searches every board of every earlier revision in array order, from first to last. This
        /// is the opposite direction to the instance search below. Returns the first component with
        /// the same part number and name, or null.
        /// </summary>
        private clsComponent FindComponentInPreviousRevision(clsComponent part,  clsECADRevisions prevRevs)
        {

            if (prevRevs != null)
            {
                foreach (clsRevision rev in prevRevs.Revisions)
                {
                    if (rev.objECAD.Boards != null)
                    {
                        foreach (clsBoard brd in rev.objECAD.Boards)
                        {
                            if (brd.Components != null)
                            {
                                foreach (clsComponent comp in brd.Components)
                                {
                                    // Both the part number and the name must match, and the first
                                    // match in revision order is returned.
                                    if (comp.PartNumber == part.PartNumber & comp.Name == part.Name)
                                        return comp;
                                }
                            }
                        }
                    }
                }
            }
            return null;


        }

        /// <summary>
        /// Returns the first earlier instance with the same ID in the list that geoType selects.
        /// Through shape it also returns the geometry of the object that holds that instance. A
        /// null inst returns null with shape cleared.
        /// </summary>
        private clsInstance FindInstanceInPreviousRevision(EDMDMain.EDMDBoardInfo boardInfo, clsBaseComponent.ComponentType geoType, 
            clsInstance inst, clsECADRevisions prevRevs, ref clsBaseGeometry shape)
        {

            object[] compObjs = null;
            clsInstance[] insts = null;
            clsInstance returnInst = null;
            // The shape is cleared on entry, so it stays null when nothing matches.
            shape = null;

            if (inst == null)
                return null;


            if (prevRevs != null)
            {
                // Revisions are scanned from the last to the first, so the most recent match wins.
                // Instances already marked Deleted are ignored.
                for (int i = prevRevs.Revisions.Length - 1; i >= 0; i--)
                {
                    clsRevision rev = prevRevs.Revisions[i];
                    if (rev.objECAD.Boards != null)
                    {
                        EDMDMain.EDMDBoardInfo prevBoardInfo = new EDMDMain.EDMDBoardInfo(rev.objECAD.Boards[0].ID);
                        // Every board of a revision is searched, and the first board with a match
                        // ends the whole search.
                        foreach (clsBoard brd in rev.objECAD.Boards)
                        {

                            // The component type selects which list of the earlier board is
                            // searched, and types not listed search nothing.
                            switch (geoType)
                            {
                                case clsBaseComponent.ComponentType.CompKeepOut:
                                    compObjs = brd.CompKeepOuts;
                                    break;
                                case clsBaseComponent.ComponentType.TraceKeepOut:
                                    compObjs = brd.TraceKeepOuts;
                                    break;
                                case clsBaseComponent.ComponentType.TestProbeKeepOut:
                                    compObjs = brd.TestPKeepOuts;
                                    break;
                                case clsBaseComponent.ComponentType.SilkscreenKeepOut:
                                    compObjs = brd.SilkKeepOuts;
                                    break;
                                case clsBaseComponent.ComponentType.RouteKeepOut:
                                    compObjs = brd.RouteKeepOuts;
                                    break;
                                case clsBaseComponent.ComponentType.HoleKeepOut:
                                    compObjs = brd.HoleKeepOuts;
                                    break;
                                case clsBaseComponent.ComponentType.Component:
                                    compObjs = brd.Components;
                                    break;
                                case clsBaseComponent.ComponentType.Note:
                                    compObjs = brd.Notes;
                                    break;
                                case clsBaseComponent.ComponentType.CompKeepIn:
                                    compObjs = brd.CompKeepIns;
                                    break;
                                case clsBaseComponent.ComponentType.DiscreteComponent:
                                    compObjs = brd.Components;
                                    break;
                                case clsBaseComponent.ComponentType.Module:
                                    compObjs = brd.Components;
                                    break;
                                case clsBaseComponent.ComponentType.CutOut:
                                    compObjs = brd.NonPlatedHoles;
                                    break;
                                case clsBaseComponent.ComponentType.PAD:
                                    compObjs = brd.Pads;
                                    break;
                                case clsBaseComponent.ComponentType.PlatedCutOut:
                                    compObjs = brd.PlatedHoles;
                                    break;
                                case clsBaseComponent.ComponentType.RouteKeepIn:
                                    compObjs = brd.RouteKeepIns;
                                    break;
                                case clsBaseComponent.ComponentType.TraceSegment:
                                    compObjs = brd.Traces;
                                    break;
                                default:
                                    compObjs = null;
                                    break;
                            }
                            if (compObjs != null)
                            {
                                foreach (object obj in compObjs)
                                {
                                    // Instances are read through reflection from a public field
                                    // named Instances. Objects without that field are skipped.
                                    global::System.Reflection.FieldInfo fInfo = obj.GetType().GetField("Instances");
                                    if (fInfo != null)
                                        insts = (clsInstance[])(fInfo.GetValue(obj));
                                    if (insts != null)
                                    {
                                        foreach (clsInstance curInst in insts)
                                        {
                                            // Matching is by ID only, because geoType has already
                                            // narrowed the list. An earlier instance marked
                                            // Deleted is passed over, so an older revision can
                                            // still supply the match.
                                            if (inst.ID == curInst.ID && curInst.Changed != clsInstance.InstanceChanged.Deleted)
                                            {
                                                returnInst = curInst;
                                                // The shape is handed back only for objects whose
                                                // direct base type is a geometry or a component.
                                                if (obj.GetType().BaseType == typeof(clsBaseGeometry))
                                                    shape = (clsBaseGeometry)obj;
                                                else if (obj.GetType().BaseType == typeof(clsBaseComponent))
                                                    shape = ((clsBaseComponent)obj).Shape;
                                                return returnInst;
                                            }
                                        }
                                    }
                                }
                            }

                        }
                    }
                }
            }
            return returnInst;
        }

        /// <summary>
        /// An instance is deleted when any change in any abstract change names it as the deleted
        /// instance.
        /// </summary>
        private bool IsInstanceDeleted(clsInstance inst)
        {
            // Without a change set nothing counts as deleted, so a baseline import never marks an
            // instance Deleted.
            if (mChanges != null && mChanges.AbstractChanges != null)
            {
                foreach(EDMDAbstractChange abChg in mChanges.AbstractChanges)
                {
                    if (abChg.Change != null)
                    {
                        foreach (EDMDChange chg in abChg.Change)
                        {
                            if (chg.DeletedInstanceName != null)
                            {
                                // The deleted name is compared with the instance ID exactly,
                                // including case.
                                if (chg.DeletedInstanceName.ObjectName == inst.ID)
                                    return true;
                            }
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// This overload looks only at the first change of each abstract change.
        /// </summary>
        private bool IsInstanceDeleted(string instId)
        {
            // As in the other overload, no change set or no abstract changes means false.
            if (mChanges != null && mChanges.AbstractChanges != null)
            {
                foreach (EDMDAbstractChange abChg in mChanges.AbstractChanges)
                {
                    // Later changes of an abstract change are not checked, so a deletion recorded
                    // after the first change is not seen here.
                    if (abChg.Change != null && abChg.GetFirstChange().DeletedInstanceName != null && abChg.GetFirstChange().DeletedInstanceName.ObjectName == instId)
                        return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Appends each composite curve in order into the same extrusion, passing null as the last
        /// argument of each ShapeFromCompositeCurve call.
        /// </summary>
        private void ShapeFromCompositeCurves(EDMDCompositeCurve[] cCurves, clsExtrusion ext)
        {
            foreach (EDMDCompositeCurve cCurve in cCurves)
                ShapeFromCompositeCurve(cCurve, ext, null);
        }
    }
}
