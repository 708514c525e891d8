/*
 * Turns board geometry objects and their placed instances into EDMD data-set records: board
 * outline, holes, keep-ins and keepouts, components and placement group areas. AddItem converts
 * each extrusion into a shape element, or into an external-geometry placeholder. It then registers
 * a type-specific record such as the board stratum, a hole, a keepout or a component, and adds one
 * geometry item. Finally it adds one item per unfiltered instance under a board-assembly item,
 * recording a change entry when a changes container is supplied. The UDTExtrusion methods convert
 * an extrusion's line segments into points, curves and a curve set. For board shapes on a known
 * stratum they append to that stratum's existing curve set instead of creating a new one. All of
 * this grows shared arrays on the body (Item5, ShapeElement, CurveSet2d5, ExternalSource5,
 * ExternalGeometricModels, Stratum5) and the noInstances counter.
 */
using System;
using cwUDTDEF;
using System.Xml.Serialization;

namespace EDMD30
{
    public partial class EDMDDataSetBody : EDMDBase
    {
        /// <summary>
        /// Emits one geometry object: shapes and a type record from its extrusions, a geometry item
        /// bItem, then per-instance items. brdAssyItem is created on the first unfiltered instance
        /// when null, and every later non-board instance item is a Copy of it, so it must survive
        /// between calls. A sequence of 0 writes predecessor data and any other value writes
        /// new-item data. baseLine skips all change detection.
        /// </summary>
        private void AddItem(clsBaseComponent geometry, clsBaseComponent component, ref EDMDItem brdAssyItem, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits,
            bool baseLine, string scope, string prefix, EDMDMain.EDMDBoardInfo bi, int sequence, bool useDelta, ref EDMDChanges changes)
        {
            // Stays Baseline unless this is a non-baseline pass with a non-zero sequence, where
            // each instance's revision status overwrites it before its change record is written.
            EDMDChange.EDMDTransactionStateEnum acceptState = EDMDChange.EDMDTransactionStateEnum.Baseline;
            EDMDStratum s = null;
            EDMDShapeElement sh = null;
            EDMDItem bItem = null;
            EDMDItem tempItem = null;
            EDMDChange myChange = null;
            InstanceChanged ic = null;
            string partItemId = "";
            string brdSide = "";
            int side = 0;
            clsInstance[] instances = null;
            double angleOffset = 0.0;
            double xOffset = 0.0;
            double yOffset = 0.0;
            double angleOffset1 = 0.0;
            // When cleared, the extrusion loop is skipped, so no shape, type record or geometry
            // item is emitted in this call.
            bool hasInstances = true;
            // When cleared, instance items are still added but get no ItemInstance placement.
            bool hasUnchanges = true;
            string partName = "";
            string partId = "";
            // When set, each extrusion gets an external-geometry placeholder shape instead of its
            // converted outline.
            bool makeBoardDeltaGeom = false;
            bool isPcbSegment = false;
            // Ensures at least one extrusion exists before conversion; the null check that follows
            // still guards the whole body if none is created.
            if (geometry.Shape.Extrusions == null)
            {
                geometry.Shape.AddExtrusion();
            }

            if (geometry.Shape.Extrusions != null)
            {

                // get Xloc and Yloc if applicable
                if (geometry.Type != clsBaseComponent.ComponentType.RouteKeepOutIn && geometry.Type != clsBaseComponent.ComponentType.RouteKeepOutOut)
                {
                    // Route keepouts skip this, so their offset starts at zero; every other type
                    // takes the shape's own location as the base offset.
                    xOffset = ((clsLocation)geometry.Shape).Xpos;
                    yOffset = ((clsLocation)geometry.Shape).Ypos;
                }

                // add xloc and yloc of keepout
                if (component != null && component.GetType() == typeof(clsKeepout) && component.nInstances == 1)
                {
                    // A keepout with exactly one instance has that instance's position folded into
                    // the shape offset, so the outline is emitted at its placed position. For
                    // example, shape at (1, 2) and instance at (10, 5) gives an offset of (11, 7),
                    // plus the instance's dLocation when useDelta is set.
                    xOffset += component.Instances[0].Xpos;
                    yOffset += component.Instances[0].Ypos;

                    if (useDelta)
                    {
                        xOffset += component.Instances[0].dLocation.Xpos;
                        yOffset += component.Instances[0].dLocation.Ypos;
                    }
                }

                // get instances
                if (component != null)
                {
                    // Instances, id and name come from the component when one is passed, otherwise
                    // from the geometry itself; partId and partName seed generated instance IDs
                    // below.
                    instances = component.Instances;
                    partId = component.ID;
                    partName = component.Name;
                    if (partName == "")
                    {
                        // A component with an empty name falls back to its part number.
                        partName = component.PartNumber;
                    }
                }
                else
                {
                    instances = geometry.Instances;
                    partName = geometry.Name;
                    partId = geometry.ID;
                }

                if (!baseLine)
                {
                    // GetChangeType summarises the added, deleted and moved flags across the
                    // instances and drives the choices below.
                    ic = GetChangeType(instances);

                    // The sequence-0 pass never emits geometry shapes. A set that is only added
                    // gets no placements there, because nothing existed before.
                    if (sequence == 0)
                    {
                        hasInstances = false;
                        if (ic.IsAdded && !ic.IsDeleted && !ic.IsMoved)
                        {
                            hasUnchanges = false;
                        }

                        if (ic.IsMoved && version == Namespaces.EDMDSchemaVersion.EDMDSchemaVersion30)
                        {
                            makeBoardDeltaGeom = true;
                        }
                        else if (ic.IsDeleted && version != Namespaces.EDMDSchemaVersion.EDMDSchemaVersion30)
                        {
                            // For schema versions other than 3.0, deleted geometry produces
                            // nothing at all in the predecessor pass, not even instance items.
                            return;
                        }
                    }
                    else
                    {
                        // In a later pass, geometry that is only deleted under schema 3.0 gets
                        // placeholder shapes rather than its real outline.
                        if (ic.IsDeleted && !ic.IsAdded && !ic.IsMoved && version == Namespaces.EDMDSchemaVersion.EDMDSchemaVersion30)
                        {
                            makeBoardDeltaGeom = true;
                        }
                    }
                }

                // look for instances that are not sheduled for deletion
                if (hasInstances)
                {
                    // Only a board outline walks every extrusion; any other type leaves the loop
                    // after its first extrusion via the break at the bottom.
                    foreach (clsExtrusion tempEx in geometry.Shape.Extrusions)
                    {
                        if (makeBoardDeltaGeom)
                        {
                            // Placeholder chain: an external source, a geometric model referring
                            // to the source's id, and a shape element referring to the model's id.
                            EDMDExternalSource4 ecs = new EDMDExternalSource4("EXTERNALSOURCE", "", "", null);
                            EDMD.Common.AddItem(ref ExternalSource5, ecs, "EXTERNALSOURCE", true);

                            EDMDExternalGeometricModel egm = new EDMDExternalGeometricModel("EXTERNALGEOMETRY", "ExternalGeometricModel", ecs.id);
                            EDMD.Common.AddItem(ref ExternalGeometricModels, egm, "EXTERNALGEOMETRY", true);

                            sh = new EDMDShapeElement(prefix + "SHAPE", "FeatureShapeElement", egm.id);
                            EDMD.Common.AddItem(ref ShapeElement, sh, "SHAPE", true);
                        }
                        else
                        {
                            // The shape is closed and gets the geometry's instance type as
                            // shapeType, which lets board shapes reuse a stratum's curve set. A
                            // null result means the extrusion produced no points, so the same
                            // placeholder chain is used instead.
                            sh = UDTExtrusionToShape(tempEx, units, angUnits, xOffset, yOffset, prefix, useCompositeCurves, true, GetInstanceType(geometry), out isPcbSegment);
                            if (sh == null)
                            {
                                EDMDExternalSource4 ecs = new EDMDExternalSource4("EXTERNALSOURCE", "", "", null);
                                EDMD.Common.AddItem(ref ExternalSource5, ecs, "EXTERNALSOURCE", true);

                                EDMDExternalGeometricModel egm = new EDMDExternalGeometricModel("EXTERNALGEOMETRY", "ExternalGeometricModel", ecs.id);
                                EDMD.Common.AddItem(ref ExternalGeometricModels, egm, "EXTERNALGEOMETRY", true);

                                sh = new EDMDShapeElement(prefix + "SHAPE", "FeatureShapeElement", egm.id);
                                EDMD.Common.AddItem(ref ShapeElement, sh, "SHAPE", true);
                            }
                        }

                        switch (geometry.Type)
                        {
                            case clsBaseComponent.ComponentType.BoardOutline:
                                // The first board extrusion creates the board stratum. Every later
                                // one is treated as a cutout: its shape is inverted and attached
                                // to that stratum.
                                if (s == null)
                                {
                                    s = AddBoard(tempEx, sh.id);
                                }
                                else
                                {
                                    sh.Inverted = true;
                                    bool found = false;
                                    // A cutout shape may already be referenced by a stratum when
                                    // UDTExtrusionToShape reused a stratum's shape element. Any
                                    // match in Stratum5 stops the search, so the id is not added
                                    // twice.
                                    for (int ptr = 0; ptr < Stratum5.GetLength(0); ptr++)
                                    {
                                        for (int h = 0, loopTo = Stratum5[ptr].ShapeElement.GetLength(0) - 1; h <= loopTo; h++)
                                        {
                                            if (Stratum5[ptr].ShapeElement[h] == sh.id)
                                            {
                                                found = true;
                                                break;
                                            }
                                        }

                                        if (found)
                                        {
                                            break;
                                        }
                                    }

                                    if (!found)
                                    {
                                        s.AddShapeId(sh.id);
                                    }
                                }

                                // The stratum id becomes the shape reference of the board's
                                // geometry item.
                                partItemId = s.id;
                                brdSide = "BOARD";
                                break;
                            case clsBaseComponent.ComponentType.RouteKeepOutOut:
                            case clsBaseComponent.ComponentType.RouteKeepOutIn:
                                // Route keepouts and plated holes are both recorded through
                                // AddHole and treated as holes for the instance placement below.
                                partItemId = AddHole(geometry, sh.id);
                                brdSide = "HOLE";
                                break;
                            case clsBaseComponent.ComponentType.PlatedHole:
                                partItemId = AddHole(geometry, sh.id);
                                brdSide = "HOLE";
                                break;
                            case clsBaseComponent.ComponentType.Keepoutfrom:
                                // Keepoutfrom and KeepOutIn go through AddKeepIn; the remaining
                                // keepout-like types below go through AddKeepOut, and all of them
                                // are placed as keepouts.
                                partItemId = AddKeepIn(geometry, sh.id);
                                brdSide = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.KeepOutIn:
                                partItemId = AddKeepIn(geometry, sh.id);
                                brdSide = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.KeepOutOut:
                                partItemId = AddKeepOut(geometry, sh.id);
                                brdSide = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.KeepInOut:
                                partItemId = AddKeepOut(geometry, sh.id);
                                brdSide = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.PourOut:
                                partItemId = AddKeepOut(geometry, sh.id);
                                brdSide = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.PourIn:
                                partItemId = AddKeepOut(geometry, sh.id);
                                brdSide = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.RoutePlaceOut:
                                partItemId = AddKeepOut(geometry, sh.id);
                                brdSide = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.PlaceOut:
                                partItemId = AddKeepOut(geometry, sh.id);
                                brdSide = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.PackagedComponent:
                                // Packaged components and plain components share AddComponent and
                                // the component placement path.
                                partItemId = AddComponent(geometry, sh.id);
                                brdSide = "COMPONENT";
                                break;
                            case clsBaseComponent.ComponentType.Component:
                                partItemId = AddComponent(geometry, sh.id);
                                brdSide = "COMPONENT";
                                break;
                            case clsBaseComponent.ComponentType.PlacementGroupArea:
                                // The returned id is not kept, so partItemId stays empty; the
                                // placement group item built below refers to the shape directly.
                                AddPlacementGroupArea(geometry, sh.id);
                                brdSide = "PlacementGroupArea";
                                break;
                        }

                        // every geometry instance becomes an item
                        if (clsBaseComponent.ComponentType.PlacementGroupArea == geometry.Type)
                        {
                            // The id is "ITEM" plus the current number of items, so with four
                            // entries already in Item5 it starts as "ITEM4" before AddItem
                            // registers it.
                            EDMDItem5 pgItem = new EDMDItem5();
                            pgItem.id = "ITEM" + Item5.Length;
                            if (clsBaseComponent.ComponentType.PlacementGroupArea == geometry.Type)
                            {
                                pgItem.Name = "PlacementGroupArea_" + geometry.Name;
                                pgItem.Description = "Placement Group Area Geometry";
                            }
                            pgItem.ItemType = "single";
                            pgItem.Shape = sh.id;
                            pgItem.Identifier = new EDMDIdentifier();
                            pgItem.Identifier.SystemScope = scope;
                            pgItem.Identifier.Number = geometry.Name;
                            pgItem.Identifier.Version = 1;
                            pgItem.Identifier.Revision = 0;
                            pgItem.Identifier.Sequence = sequence;
                            pgItem.ItemInstance = new EDMDItemInstance5();
                            pgItem.ItemInstance.InstanceName = new EDMDName();
                            pgItem.ItemInstance.InstanceName.SystemScope = scope;
                            // The object name joins the geometry name with the current local time,
                            // so each export produces a different name.
                            pgItem.ItemInstance.InstanceName.ObjectName = "SW::" + geometry.Name + "::" + global::System.DateTime.Now.ToString("MM/dd/yy HH:mm:ss");
                            // Placement group areas are always tagged as lying on the top side.
                            EDMD.Common.AddItem<EDMDUserProperty>(ref pgItem.ItemInstance.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "SIDE"), "TOP"), "", false);
                            pgItem.ItemInstance.Transformation = new EDMDTransformation();
                            // add the tags since they are manditory
                            pgItem.ItemInstance.Transformation.TransformationType = "d3";
                            // An identity transform: zero translation and a unit rotation matrix,
                            // so the area stays exactly where its shape places it.
                            pgItem.ItemInstance.Transformation.dx = new EDMDLengthProperty();
                            pgItem.ItemInstance.Transformation.dx.Value = "0";
                            pgItem.ItemInstance.Transformation.dy = new EDMDLengthProperty();
                            pgItem.ItemInstance.Transformation.dy.Value = "0";
                            pgItem.ItemInstance.Transformation.dz = new EDMDLengthProperty();
                            pgItem.ItemInstance.Transformation.dz.Value = "0";
                            pgItem.ItemInstance.Transformation.xx = "1";
                            pgItem.ItemInstance.Transformation.xy = "0";
                            pgItem.ItemInstance.Transformation.xz = "0";
                            pgItem.ItemInstance.Transformation.yx = "0";
                            pgItem.ItemInstance.Transformation.yy = "1";
                            pgItem.ItemInstance.Transformation.yz = "0";
                            pgItem.ItemInstance.Transformation.zx = "0";
                            pgItem.ItemInstance.Transformation.zy = "0";
                            pgItem.ItemInstance.Transformation.zz = "1";

                            EDMD.Common.AddItem<EDMDItem>(ref Item5, pgItem, prefix + "ITEM", true);
                        }
                        else
                        {
                            // The geometry item points at the type record's id through partItemId
                            // and is identified as "RBGEOM" version 1, revision 0, with the pass's
                            // sequence. Instance placements below refer to it by bItem.id, and for
                            // placement group areas bItem stays null.
                            bItem = new EDMDItem(prefix + "ITEM", "PCB", GetItemDescription(geometry.Type, "GEOMETRY"), "single", new EDMDIdentifier(scope, "RBGEOM", 1, 0, sequence), partItemId, baseLine);

                            EDMD.Common.AddItem(ref Item5, bItem, prefix + "ITEM", true);

                        }

                        // Non-board geometry stops after its first extrusion, so it has one shape
                        // and one geometry item.
                        if (brdSide != "BOARD")
                        {
                            break;
                        }
                    }
                }

                if (instances == null)
                {
                    // Geometry with no instance list ends here, after its shapes and geometry item
                    // have been emitted.
                    return;
                }

                foreach (clsInstance tempInst in instances)
                {
                    // Filtered-out instances are skipped completely and do not advance the
                    // instance counter.
                    if (!tempInst.IsFilteredOut())
                    {
                        // The counter lives on the body and keeps growing across calls. If it held
                        // 2 before a part "C5" instance with no ID, that instance becomes "C5::3".
                        noInstances += 1;
                        // Board instances reuse the assembly item itself rather than a copy. The
                        // first unfiltered instance of any type also creates that assembly item
                        // when none exists yet.
                        if (brdAssyItem == null || brdSide == "BOARD")
                        {
                            if (brdAssyItem == null)
                            {
                                brdAssyItem = new EDMDItem("ITEM", "PCB", "BOARD ASSEMBLY", "assembly", new EDMDIdentifier(scope, bi.ToString(), 1, 0, sequence), "", baseLine);
                            }

                            tempItem = brdAssyItem;
                        }
                        else
                        {
                            // A generated ID is written back onto the instance, so a later pass
                            // over the same instance finds the same ID and identifier.
                            if (string.IsNullOrEmpty(tempInst.ID))
                            {
                                if (partId != "")
                                {
                                    tempInst.ID = partId + "::" + noInstances;
                                }
                                else
                                {
                                    tempInst.ID = partName + "::" + noInstances;
                                }
                            }

                            // Each non-board instance gets its own copy of the assembly item,
                            // keyed by the instance ID.
                            tempItem = brdAssyItem.Copy(tempInst.ID);

                            // A moved instance takes the opposite sequence to the pass: 1 in the
                            // predecessor pass and 0 otherwise. Its old and new placements
                            // therefore get distinct identifiers.
                            if (tempInst.Changed == clsInstance.InstanceChanged.Moved)
                            {
                                if (sequence == 0)
                                {
                                    tempItem.Identifier.Sequence = 1;
                                }
                                else
                                {
                                    tempItem.Identifier.Sequence = 0;
                                }
                            }
                            else
                            {
                                tempItem.Identifier.Sequence = sequence;
                            }
                        }

                        // set accept for item
                        if (!baseLine && sequence != 0)
                        {
                            // Accept or reject status is only stamped on items in a non-baseline
                            // pass with a non-zero sequence; revStatus is body state passed along.
                            tempItem.SetAccept(tempInst.Status, revStatus);

                            // assign accept state
                            if (tempInst.Status == clsInstance.RevisionStatus.Accept)
                            {
                                acceptState = EDMDChange.EDMDTransactionStateEnum.Accept;
                            }
                            else if (tempInst.Status == clsInstance.RevisionStatus.Reject)
                            {
                                acceptState = EDMDChange.EDMDTransactionStateEnum.Reject;
                            }
                            else
                            {
                                acceptState = EDMDChange.EDMDTransactionStateEnum.Baseline;
                            }
                        }


                        if (changes != null)
                        {
                            // Both passes look up the same change by identifier, so predecessor
                            // and new-item data end up in one change entry. A missing entry is
                            // created with the instance owner.
                            myChange = changes.FindChangeByIdentifier(tempItem.Identifier);

                            if (myChange == null)
                            {
                                myChange = changes.AddChange("", UDTOwnerToString(tempInst.Owner), tempItem.Identifier).GetFirstChange();
                            }
                        }

                        if (myChange != null)
                        {
                            if (sequence == 0)
                            {
                                // The predecessor pass sets the predecessor item, except for added
                                // instances outside schema 3.0, which had no earlier form.
                                if (tempInst.Changed != clsInstance.InstanceChanged.Added || version == Namespaces.EDMDSchemaVersion.EDMDSchemaVersion30)
                                {
                                    myChange.PredecessorItem = tempItem.Identifier.ToPredecessorItem();
                                }
                            }
                            else
                            {
                                // A later pass records the new item. A moved instance also records
                                // its old instance name as deleted.
                                myChange.NewItem = tempItem.Identifier.ToNewItem();

                                if (tempInst.Changed == clsInstance.InstanceChanged.Moved)
                                {
                                    myChange.DeletedInstanceName = tempItem.Identifier.ToDeletedInstanceName();
                                }
                            }

                            // The transaction type follows the geometry category in brdSide, and
                            // history records are gathered by the instance's assembly id; the
                            // other arguments are fixed values.
                            myChange.SetProperties(GetTransactionIdByEDMAssyId(tempInst), scope, "SolidWorks", "", "", EDMDChange.EDMDTransactionType.FromGeometryType(brdSide), acceptState, GetHistoryRecordsFromChangesById(tempInst.EDMDAssemblyID));
                        }

                        // Board instances add the shared assembly item itself here, and other
                        // instances add their per-instance copy.
                        EDMD.Common.AddItem(ref Item5, tempItem, "ITEM", true);

                        if (hasUnchanges)
                        {
                            switch (brdSide)
                            {
                                case "HOLE":
                                    // Hole placement converts position from metric and rotation
                                    // from degrees into the target units and refers to the
                                    // geometry item. Only non-plated holes are cast to clsHole to
                                    // carry an associated part.
                                    tempItem.ItemInstance = new EDMDItemInstance(bItem.id, new EDMDName(scope, tempItem.Identifier.Number), EDMDBase.ConvertUnits(tempInst.Xpos, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertUnits(tempInst.Ypos, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertAngularUnits(tempInst.Rotation, EDMDBase.AngularUnitsEnum.Degs, angUnits), scope, geometry.Name, geometry.ID, version, angUnits);
                                    if (geometry.Type != clsBaseComponent.ComponentType.PlatedHole)
                                    {
                                        tempItem.ItemInstance.AssociatedPart = ((clsHole)geometry).AssociatedPart;
                                    }
                                    break;
                                case "KEEPOUT":
                                    // Keepout placement needs the component to be a clsKeepout,
                                    // because its routing layers, upper-cased, are written into
                                    // the instance together with the converted height.
                                    clsKeepout resKeepout = (clsKeepout)component;
                                    tempItem.ItemInstance = new EDMDItemInstance(bItem.id, new EDMDName(scope, tempItem.Identifier.Number), GetInstanceType(geometry.Type), EDMDBase.ConvertUnits(geometry.Height, EDMDBase.UnitsEnum.Metric, units), scope, resKeepout.RoutingLayersAsString().ToUpper());
                                    break;
                                case "BOARD":
                                    // The board gets the default board placement built from its
                                    // converted height.
                                    tempItem.ItemInstance = EDMDItemInstance.GetDefaultBoardInstance((EDMDBase.ConvertUnits(geometry.Height, EDMDBase.UnitsEnum.Metric, units)), bi, bItem.id, scope, version);
                                    break;
                                case "COMPONENT":
                                    // A top-side component keeps its rotation with side 0. A
                                    // bottom-side component gets side 1 and, when bottom rotation
                                    // is enabled, its angle is adjusted. Under version 3.0 the
                                    // angle is negated. Otherwise the absolute angle is shifted by
                                    // half a turn, so 30 becomes 210 and 200 becomes 20.
                                    angleOffset = tempInst.Rotation;
                                    if (tempInst.OnTop)
                                    {
                                        side = 0;
                                    }
                                    else
                                    {
                                        side = 1;
                                        if (EDMDMain.rotateBottomComponents)
                                        {
                                            if (EDMDMain.Version == EDMDMain.EDMDVersion.Version3x0)
                                            {
                                                angleOffset = -tempInst.Rotation;
                                            }
                                            else
                                            {
                                                angleOffset = EDMDTransformation.GetAbsRotation(angleOffset, EDMDBase.AngularUnitsEnum.Degs);
                                                if (angleOffset >= 180.0)
                                                {
                                                    angleOffset = angleOffset - 180;
                                                }
                                                else
                                                {
                                                    angleOffset = angleOffset + 180;
                                                }

                                            }
                                        }
                                    }

                                    if (useDelta)
                                    {
                                        // With useDelta, the offsets are replaced by the
                                        // instance's delta location and rotation. Without it,
                                        // xOffset and yOffset still hold the geometry offset from
                                        // above and are added to the instance position.
                                        xOffset = tempInst.dLocation.Xpos;
                                        yOffset = tempInst.dLocation.Ypos;
                                        angleOffset1 = tempInst.dLocation.Rotation;
                                    }

                                    // Part number, name and a HEIGHT property are written onto the
                                    // shared geometry item each time a component instance is
                                    // placed.
                                    bItem.SetProperties(component.PartNumber, component.Name, scope, version);
                                    EDMD.Common.AddItem<EDMDUserProperty>(ref bItem.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "HEIGHT"), component.Height.ToString()), "", false);
                                    // The final position is the instance position plus the offset,
                                    // and the final angle is the adjusted rotation plus the delta
                                    // rotation, both converted into the target units.
                                    tempItem.ItemInstance = new EDMDItemInstance(bItem.id, new EDMDName(scope, tempItem.Identifier.Number), EDMDBase.ConvertUnits(tempInst.Xpos + xOffset, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertUnits(tempInst.Ypos + yOffset, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertAngularUnits(angleOffset + angleOffset1, EDMDBase.AngularUnitsEnum.Degs, angUnits), side, tempInst.RefDes, component.PartNumber, component.Name, tempInst.OnTop, 0.0, scope, angUnits, version);

                                    if (component.parentobjECAD != null)
                                    {
                                        // A stratum name is only set when the ECAD parent has more
                                        // than one layer, using the instance's layer as an index
                                        // into its layers.
                                        if (component.parentobjECAD.nLayers > 1)
                                        {
                                            tempItem.ItemInstance.SetStratumName(component.parentobjECAD.Layers[tempInst.Location.layer].name, scope);
                                        }
                                    }
                                    break;
                            }
                        }
                    }
                }
            }


        }
        /// <summary>
        /// Builds curves from an extrusion and either starts a new curve set or appends to the
        /// caller's set through the ref parameter, returning that same set. zeroPoints is passed
        /// through to point generation, and objectName names the resulting circle or curves.
        /// </summary>
        private EDMDCurveSet2d UDTExtrusionToCurveSet(clsExtrusion ext, ref EDMDCurveSet2d curveSet, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits,
            double xOffset, double yOffset, string prefix, bool useCompositeCurves, bool closeLoop, string objectName, bool zeroPoints)
        {
            EDMDCartesianPoint[] pts = PointArrayFromUDTLineSegments(ext.LineSegments, units, angUnits, xOffset, yOffset, prefix, zeroPoints);
            EDMDCompositeCurve[] compCrvs = null;

            if (pts == null)
            {
                // With no segment points, a single point at the offset is used, with a zero-radius
                // circle centre built around it, and the point is registered through AddPoints.
                EDMDCartesianPoint tp = new EDMDCartesianPoint(xOffset, yOffset, units);
                new EDMDCircleCenter(tp, 0.0, units);
                pts = new EDMDCartesianPoint[] { tp };
                AddPoints(pts, prefix);
            }


            // test if its a cercle
            if (pts.Length == 1)
            {
                // A single point that carries a circle contributes the circle's id, named after
                // objectName when one is given; a bare point contributes its own id.
                if (pts[0].GetCircle() != null)
                {
                    if (objectName != "")
                    {
                        pts[0].GetCircle().Name = objectName;
                    }

                    if (curveSet == null)
                    {
                        // The curve set's lower and upper bounds are the extrusion's zMin and zMax
                        // converted from metric into the target units.
                        curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", EDMDBase.ConvertUnits(ext.zMin, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertUnits(ext.zMax, EDMDBase.UnitsEnum.Metric, units), units, new string[] { pts[0].GetCircle().id });
                    }
                    else
                    {
                        curveSet.AddCompositeCurves(new string[] { pts[0].GetCircle().id });
                    }
                }
                else if (curveSet == null)
                {
                    curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", EDMDBase.ConvertUnits(ext.zMin, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertUnits(ext.zMax, EDMDBase.UnitsEnum.Metric, units), units, new string[] { pts[0].id });
                }
                else
                {
                    curveSet.AddCompositeCurves(new string[] { pts[0].id });
                }

            }
            else
            {
                // Two or more points become curves using the caller's prefix, line width,
                // closeLoop and objectName.
                compCrvs = CurvesFromPoints(pts, useCompositeCurves, prefix, ext.LineWidth, units, closeLoop, objectName);
                if (curveSet == null)
                {
                    curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", EDMDBase.ConvertUnits(ext.zMin, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertUnits(ext.zMax, EDMDBase.UnitsEnum.Metric, units), units, compCrvs, useCompositeCurves);
                }
                else
                {
                    curveSet.AddCompositeCurves(compCrvs, useCompositeCurves);
                }

            }



            return curveSet;
        }
        /// <summary>
        /// Converts one extrusion into a shape element. It returns null when the extrusion yields
        /// no points. For a board shape on a known stratum, it appends the new curves to that
        /// stratum's curve set, returns the stratum's shape element and sets shapeCreated to false.
        /// </summary>
        private EDMDShapeElement UDTExtrusionToShape(clsExtrusion ext, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits,
            double xOffset, double yOffset, string prefix, bool useCompositeCurves, bool closeLoop, string shapeType, out bool shapeCreated)
        {
            EDMDCartesianPoint[] pts = PointArrayFromUDTLineSegments(ext.LineSegments, units, angUnits, xOffset, yOffset, prefix, false);
            EDMDShapeElement shape = null;
            EDMDCurveSet2d curveSet = null;
            EDMDCompositeCurve[] compCrvs = null;
            EDMDStratum stratum = null;

            bool shapeExists = false;
            shapeCreated = true;

            // Test if its a copper shape, since Extrusion.tZmin will also work for a single layer board.
            // Extrusion.zMin is absolute and will fail for single layer boards.
            if (ext.zMinDef != clsExtrusion.enmZdefinition.None && shapeType == "BOARD")
            {
                // A non-zero zMax finds the stratum by both bounds, then by the lower bound alone.
                // Otherwise the stratum is found from the zMin layer number.
                if (ext.zMax != 0)
                {
                    stratum = GetStratumByBounds(ext.zMin, ext.zMax);
                    if (stratum == null)
                    {
                        stratum = GetStratumByLowerBound(ext.zMin);
                    }
                }
                else
                {
                    stratum = GetStratumFromLayerNo(ext.zMinLayer);
                }
                if (stratum != null)
                {
                    shape = stratum.ShapeElementObj;
                    if (shape != null)
                    {
                        curveSet = shape.DefiningShapeCurveSetObj;
                    }
                }
            }

            if (curveSet != null)
            {
                // A stratum with a curve set switches every later step from creating to appending.
                shapeExists = true;
                shapeCreated = false;
            }

            if (pts == null)
            {
                // The null return can follow shapeCreated having already been set to false for a
                // matched stratum.
                return null;
            }


            // test if its a cercle
            if (pts.Length == 1)
            {
                if (pts[0].GetCircle() != null)
                {
                    if (!shapeExists)
                    {
                        curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", EDMDBase.ConvertUnits(ext.zMin, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertUnits(ext.zMax, EDMDBase.UnitsEnum.Metric, units), units, new string[] { pts[0].GetCircle().id });
                    }
                    else
                    {
                        curveSet.AddCompositeCurves(new string[] { pts[0].GetCircle().id });
                    }
                }
                else if (!shapeExists)
                {
                    curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", EDMDBase.ConvertUnits(ext.zMin, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertUnits(ext.zMax, EDMDBase.UnitsEnum.Metric, units), units, new string[] { pts[0].id });
                }
                else
                {
                    curveSet.AddCompositeCurves(new string[] { pts[0].id });
                }

            }
            else
            {
                // Unlike the curve-set variant, the curves here get no prefix and no object name.
                compCrvs = CurvesFromPoints(pts, useCompositeCurves, "", ext.LineWidth, units, closeLoop, "");
                if (!shapeExists)
                {
                    curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", EDMDBase.ConvertUnits(ext.zMin, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertUnits(ext.zMax, EDMDBase.UnitsEnum.Metric, units), units, compCrvs, useCompositeCurves);
                }
                else
                {
                    curveSet.AddCompositeCurves(compCrvs, useCompositeCurves);
                }

            }

            // Only a newly created curve set and shape are registered; a reused stratum shape is
            // already held by the body.
            if (!shapeExists)
            {
                EDMD.Common.AddItem(ref CurveSet2d5, curveSet, prefix + "CURVESET", true);

                shape = new EDMDShapeElement(prefix + "SHAPE", "FeatureShapeElement", curveSet.id);
                EDMD.Common.AddItem(ref ShapeElement, shape, prefix + "SHAPE", true);
            }


            return shape;
        }
        /// <summary>
        /// Schema 3.0 form of UDTExtrusionToShape that builds version-specific points, curve set
        /// and shape types but follows the same lookup, append and register steps.
        /// </summary>
        private EDMDShapeElement9 UDTExtrusionToShape30(clsExtrusion ext, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits,
            double xOffset, double yOffset, string prefix, bool useCompositeCurves, bool closeLoop, string shapeType, out bool shapeCreated)
        {
            EDMDCartesianPoint6[] pts = PointArrayFromUDTLineSegments30(ext, units, angUnits, xOffset, yOffset, prefix, false);
            EDMDShapeElement9 shape = null;
            EDMDCurveSet2d6 curveSet = null;
            EDMDCurveSet2d storedSet = null;
            EDMDCompositeCurve[] compCrvs = null;
            EDMDStratum stratum = null;

            bool shapeExists = false;
            shapeCreated = true;

            // Test if its a copper shape, since Extrusion.tZmin will also work for a single layer board.
            // Extrusion.zMin is absolute and will fail for single layer boards.
            if (ext.zMinDef != clsExtrusion.enmZdefinition.None && shapeType == "BOARD")
            {
                if (ext.zMax != 0)
                {
                    stratum = GetStratumByBounds(ext.zMin, ext.zMax);
                    if (stratum == null)
                    {
                        stratum = GetStratumByLowerBound(ext.zMin);
                    }
                }
                else
                {
                    stratum = GetStratumFromLayerNo(ext.zMinLayer);
                }
                if (stratum != null)
                {
                    EDMDShapeElement s = stratum.ShapeElementObj;
                    if (s != null)
                    {
                        EDMDCurveSet2d c = s.DefiningShapeCurveSetObj;

                        double lower;
                        // Bounds are parsed back from the stored strings; an unparsable value
                        // leaves that bound at 0. The copy is always marked metric.
                        double.TryParse(c.LowerBound.Value, out lower);
                        double upper;
                        double.TryParse(c.UpperBound.Value, out upper);
                        curveSet = new EDMDCurveSet2d6(c.id, c.ShapeDescriptionType, lower, upper, EDMDBase.UnitsEnum.Metric, c.DetailedGeometricModelElement);
                        // The original curve set is kept so that new curves can be appended to the
                        // set the body already holds.
                        storedSet = c;

                        // This wraps the stratum shape's ids in new objects instead of reusing
                        // the existing ones.
                        shape = new EDMDShapeElement9(s.id, s.ShapeElementType, s.DefiningShape);
                    }

                }
            }

            if (curveSet != null)
            {
                shapeExists = true;
                shapeCreated = false;
            }

            if (pts == null)
            {
                return null;
            }


            // test if its a cercle
            if (pts.Length == 1)
            {
                if (pts[0].GetCircle() != null)
                {
                    if (!shapeExists)
                    {
                        curveSet = new EDMDCurveSet2d6(prefix + "CURVESET", "GeometricModel", EDMDBase.ConvertUnits(ext.zMin, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertUnits(ext.zMax, EDMDBase.UnitsEnum.Metric, units), units, new string[] { pts[0].GetCircle().id });
                    }
                    else
                    {
                        // In the reuse case curves go into the stored original, not into the
                        // version 3.0 wrapper created above.
                        storedSet.AddCompositeCurves(new string[] { pts[0].GetCircle().id });
                    }
                }
                else if (!shapeExists)
                {
                    curveSet = new EDMDCurveSet2d6(prefix + "CURVESET", "GeometricModel", EDMDBase.ConvertUnits(ext.zMin, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertUnits(ext.zMax, EDMDBase.UnitsEnum.Metric, units), units, new string[] { pts[0].id });
                }
                else
                {
                    storedSet.AddCompositeCurves(new string[] { pts[0].id });
                }

            }
            else
            {
                EDMDCartesianPoint[] pts1;
                // The version 3.0 point array is passed to CurvesFromPoints through a base-type
                // array reference.
                pts1 = pts;
                compCrvs = CurvesFromPoints(pts1, useCompositeCurves, "", ext.LineWidth, units, closeLoop, "");
                if (!shapeExists)
                {
                    curveSet = new EDMDCurveSet2d6(prefix + "CURVESET", "GeometricModel", EDMDBase.ConvertUnits(ext.zMin, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertUnits(ext.zMax, EDMDBase.UnitsEnum.Metric, units), units, compCrvs, useCompositeCurves);
                }
                else
                {
                    storedSet.AddCompositeCurves(compCrvs, useCompositeCurves);
                }

            }

            if (!shapeExists)
            {
                // A new curve set and shape are registered in the same body arrays used by the
                // non-3.0 path.
                EDMD.Common.AddItem<EDMDCurveSet2d>(ref CurveSet2d5, curveSet, prefix + "CURVESET", true);

                shape = new EDMDShapeElement9(prefix + "SHAPE", "FeatureShapeElement", curveSet.id);
                EDMD.Common.AddItem<EDMDShapeElement>(ref ShapeElement, shape, prefix + "SHAPE", true);
            }


            return shape;
        }

        /// <summary>
        /// Returns true at the first instance that is not filtered out; a null, empty or fully
        /// filtered array gives false.
        /// </summary>
        private bool HasUnfilteredInstances(clsInstance[] instances)
        {
            if (instances != null)
            {
                foreach (clsInstance inst in instances)
                {
                    if (!inst.IsFilteredOut())
                    {
                        return true;
                    }
                }
            }

            return false;
        }
    }
}
