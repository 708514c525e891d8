/*
 * Turns board, hole, keepout, component and placement-area records from the cwUDTDEF model into
 * EDMD shape, item and change objects held in this class's arrays (ShapeElement, CurveSet2d5,
 * Item5, Stratum5 and the external-geometry lists). FromUDTKeepouts walks each keepout list of a
 * board and calls AddItem per keepout, twice in delta mode: once at sequence 0 for the prior state
 * and once at the current sequence. AddItem builds one shape per extrusion through
 * UDTExtrusionToShape (falling back to an external placeholder), registers the definition, then
 * emits one assembly item per visible instance and updates the shared change list.
 * UDTExtrusionToCurveSet is a variant that grows a caller-held curve set instead of creating a
 * shape.
 */
using System;
using System.Linq;
using cwUDTDEF;

namespace EDMD
{
    public partial class EDMDDataSetBody : EDMDBase
    {
        /// <summary>
        /// Builds the geometry definition and the per-instance assembly items for one record.
        /// geometry supplies shape and type; component, when given, supplies the instances, parent
        /// name and id, and keepout or part data. brdAssyItem is created here on first use and then
        /// copied as the template for every non-board instance. sequence 0 with baseLine false is
        /// the prior-state pass; any other sequence is the current pass. Results go into the class
        /// arrays and into changes.
        /// </summary>
        private void AddItem(clsBaseComponent geometry, clsBaseComponent component, ref EDMDItem brdAssyItem, EDMDBase.UnitsEnum units, 
                EDMDBase.AngularUnitsEnum angUnits, bool baseLine, string scope, 
                string prefix, EDMDMain.EDMDBoardInfo bi, int sequence, 
                bool useDelta, ref EDMDChanges changes)
        {
            // Declared outside the instance loop, so the state set for one instance carries into
            // the next one unless that one is also in the current non-baseline pass.
            EDMDChange.EDMDTransactionStateEnum acceptState = EDMDChange.EDMDTransactionStateEnum.Baseline;
            EDMDStratum stratum = null;
            EDMDShapeElement shape = null;
            EDMDItem geometryItem = null;
            EDMDItem assyItem = null;
            EDMDChange change = null;
            InstanceChanged changeType = null;
            string definitionId = "";
            string definitionType = "";
            int layer = 0;
            clsInstance[] instances = null;
            double posAngle = 0;
            double xOffset = 0;
            double yOffset = 0;
            double rotAngle = 0;
            // doShapeInstance controls whether shape and definition are emitted at all;
            // doItemInstance controls whether each assembly item gets an ItemInstance placement.
            bool doShapeInstance = true;
            bool doItemInstance = true;
            string parentName = "";
            string parentId = "";
            // When set, every extrusion is replaced by an external placeholder shape instead of
            // its converted curves.
            bool forceShape = false;
            bool shapeCreated = false;

            // Ensures the extrusion loop below has something to walk for records stored without
            // extrusions.
            if(geometry.Shape.Extrusions == null)
            {
                //catch something in the DB that has no Extrusions in the Shape
                geometry.Shape.AddExtrusion(); 
            }

            //This should always be true
            if (geometry.Shape.Extrusions != null)
            {
                // Route holes and vias take no shape-level offset; their shape is built at the raw
                // extrusion coordinates.
                if(geometry.Type != clsBaseComponent.ComponentType.RouteHole && geometry.Type != clsBaseComponent.ComponentType.Via)
                {
                    xOffset = geometry.Shape.Xpos;
                    yOffset = geometry.Shape.Ypos;
                }
                // A keepout with exactly one instance has that instance's position folded into the
                // shape itself. Example: shape Xpos 5 and instance Xpos 10 give xOffset 15; with
                // useDelta and a delta of 2 it becomes 17.
                if (!(component == null) && component.GetType() == typeof(clsKeepout) && component.nInstances == 1)
                {
                    xOffset += component.Instances[0].Xpos;
                    yOffset += component.Instances[0].Ypos;
                    if (useDelta)
                    {
                        xOffset += component.Instances[0].dLocation.Xpos;
                        yOffset += component.Instances[0].dLocation.Ypos;
                    }
                }
                // Instances and the parent identity come from component when one is passed,
                // otherwise from the geometry record itself.
                if (!(component == null))
                {
                    instances = component.Instances;
                    parentId = component.ID;
                    parentName = component.Name;
                    // An unnamed component falls back to its part number, which later seeds
                    // generated instance ids.
                    if (parentName == "")
                    {
                        parentName = component.PartNumber;
                    }
                }
                else
                {
                    instances = geometry.Instances;
                    parentName = geometry.Name;
                    parentId = geometry.ID;
                }

                // In delta mode the instance change flags decide what the two passes emit.
                if (!baseLine)
                {
                    changeType = GetChangeType(instances);
                    // The prior-state pass never emits shapes, so definitionType stays empty and
                    // no ItemInstance is built later, because the instance switch falls to its
                    // default case.
                    if (sequence == 0)
                    {
                        doShapeInstance = false;
                        // A purely added record had no prior placement, so its prior-state items
                        // get no instance.
                        if(changeType.IsAdded && !changeType.IsDeleted && !changeType.IsMoved)
                        {
                            doItemInstance = false;
                        }
                        // Under Version2 a moved record keeps its prior-state pass; under other
                        // versions a deleted record produces nothing in that pass.
                        if (changeType.IsMoved && version == Namespaces.EDMDSchemaVersion.Version2)
                        {
                            forceShape = true; //this forces a placeholder external shape instead of the real geometry
                        }
                        else if(changeType.IsDeleted && version != Namespaces.EDMDSchemaVersion.Version2)
                        {
                            return;
                        }
                    }
                    else
                    {
                        // In the current pass a record that is only deleted gets a placeholder
                        // shape under Version2 instead of its real geometry.
                        if (changeType.IsDeleted && !changeType.IsAdded && !changeType.IsMoved && version == Namespaces.EDMDSchemaVersion.Version2)
                        {
                            forceShape = true; //this forces a placeholder external shape instead of the real geometry
                        }
                    }
                }

                // Each extrusion yields one shape element, then one definition and one geometry
                // item.
                if (doShapeInstance)
                {
                    // The loop ends after the first extrusion unless the definition is the board.
                    foreach (clsExtrusion ext in geometry.Shape.Extrusions)
                    {
                        //Add the extrusion as a ShapeElement
                        if (forceShape)
                        {
                            // The placeholder is a chain: an external source, a geometric model
                            // pointing at it by id, and a shape element pointing at the model.
                            EDMDExternalSource4 extSrc = new EDMDExternalSource4("EXTERNALSOURCE", "", "", null);
                            Common.AddItem(ref ExternalSource5, extSrc, "EXTERNALSOURCE");

                            EDMDExternalGeometricModel extGeom = new EDMDExternalGeometricModel("EXTERNALGEOMETRY", "ExternalGeometricModel", extSrc.id);
                            Common.AddItem(ref ExternalGeometricModels, extGeom, "EXTERNALGEOMETRY");

                            shape = new EDMDShapeElement(prefix + "SHAPE", "FeatureShapeElement", extGeom.id);
                            Common.AddItem(ref ShapeElement, shape, "SHAPE");
                        }
                        else
                        {
                            // The last argument reports whether a new shape was registered or an
                            // existing stratum shape was reused; it is not read afterwards here.
                            shape = UDTExtrusionToShape(ext, units, angUnits, xOffset, yOffset, prefix, useCompositeCurves, true, GetInstanceType(geometry), out shapeCreated);
                            // Conversion returns null when the extrusion yields no points; the
                            // same placeholder chain as the forced case keeps the rest of the
                            // method working with a valid shape id.
                            if (shape == null) //catch this in case it fails
                            {
                                EDMDExternalSource4 extSrc = new EDMDExternalSource4("EXTERNALSOURCE", "", "", null);
                                Common.AddItem(ref ExternalSource5, extSrc, "EXTERNALSOURCE");

                                EDMDExternalGeometricModel extGeom = new EDMDExternalGeometricModel("EXTERNALGEOMETRY", "ExternalGeometricModel", extSrc.id);
                                Common.AddItem(ref ExternalGeometricModels, extGeom, "EXTERNALGEOMETRY");

                                shape = new EDMDShapeElement(prefix + "SHAPE", "FeatureShapeElement", extGeom.id);
                                Common.AddItem(ref ShapeElement, shape, "SHAPE");
                            }
                        }

                        //Add the top-level feature
                        switch (geometry.Type)
                        {
                            // For the board, the first extrusion creates the stratum through
                            // AddBoard; each later extrusion becomes an inverted shape attached to
                            // that same stratum.
                            case clsBaseComponent.ComponentType.Area:
                                if (stratum == null)
                                {
                                    stratum = AddBoard(ext, shape.id);
                                }
                                else
                                {
                                    // Later board extrusions are marked inverted and added only if
                                    // no stratum already lists their shape id, since
                                    // UDTExtrusionToShape can return a shape that already belongs
                                    // to an existing stratum.
                                    shape.Inverted = true;
                                    bool found1 = false;
                                    // Scans every stratum's shape id list; the inner break plus
                                    // the outer check stop at the first match.
                                    for (int j = 0; j < Stratum5.GetLength(0); j++)
                                    {
                                        for (int k = 0; k < Stratum5[j].ShapeElement.GetLength(0); k++)
                                        {
                                            if (Stratum5[j].ShapeElement[k] == shape.id)
                                            {
                                                found1 = true;
                                                break;
                                            }
                                        }
                                        if (found1) break;
                                    }
                                    if (!found1)
                                    {
                                        stratum.AddShapeId(shape.id);
                                    }
                                }
                                // Every board extrusion leaves definitionId pointing at the one
                                // stratum created on the first pass.
                                definitionId = stratum.id;
                                definitionType = "BOARD";
                                break;
                            // Vias and all hole types register through AddHole and share the HOLE
                            // path for instances.
                            case clsBaseComponent.ComponentType.Via:
                                definitionId = AddHole(geometry, shape.id);
                                definitionType = "HOLE";
                                break;
                            case clsBaseComponent.ComponentType.PlatedThroughHole:
                            case clsBaseComponent.ComponentType.NonPlatedHole:
                            case clsBaseComponent.ComponentType.CutOut:
                            case clsBaseComponent.ComponentType.RouteHole:
                                definitionId = AddHole(geometry, shape.id);
                                definitionType = "HOLE";
                                break;
                            case clsBaseComponent.ComponentType.MountingHole:
                                definitionId = AddHole(geometry, shape.id);
                                definitionType = "HOLE";
                                break;
                            // Keep-ins and keepouts both end up with definitionType KEEPOUT, so
                            // they share one instance path later.
                            case clsBaseComponent.ComponentType.ComponentKeepIn:
                                definitionId = AddKeepIn(geometry, shape.id);
                                definitionType = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.RouteKeepIn:
                                definitionId = AddKeepIn(geometry, shape.id);
                                definitionType = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.COMPONENTKEEPOUT:
                                definitionId = AddKeepOut(geometry, shape.id);
                                definitionType = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.RouteKeepOut:
                                definitionId = AddKeepOut(geometry, shape.id);
                                definitionType = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.ViaKeepOut:
                                definitionId = AddKeepOut(geometry, shape.id);
                                definitionType = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.SilkKeepOut:
                                definitionId = AddKeepOut(geometry, shape.id);
                                definitionType = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.TestPointKeepOut:
                                definitionId = AddKeepOut(geometry, shape.id);
                                definitionType = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.TraceKeepOut:
                                definitionId = AddKeepOut(geometry, shape.id);
                                definitionType = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.Part:
                                definitionId = AddComponent(geometry, shape.id);
                                definitionType = "COMPONENT";
                                break;
                            case clsBaseComponent.ComponentType.VendorPart:
                            case clsBaseComponent.ComponentType.MechanicalComponent:
                                definitionId = AddComponent(geometry, shape.id);
                                definitionType = "COMPONENT";
                                break;
                            // Placement group areas return no definition id; they are emitted as a
                            // self-contained item below.
                            case clsBaseComponent.ComponentType.PlacementGroupArea:
                                AddPlacementGroupArea(geometry, shape.id);
                                definitionType = "PlacementGroupArea";
                                break;
                            // Unlisted types leave definitionId and definitionType unchanged,
                            // which for the first extrusion means empty strings.
                            default:
                                break;
                        }

                        //Add the top-level Item (definition)
                        if (clsBaseComponent.ComponentType.PlacementGroupArea == geometry.Type)
                        {
                            // The placement-area item references the shape directly and carries
                            // its own instance, rather than pointing at a definition through a
                            // geometry item.
                            EDMDItem5 geoItem = new EDMDItem5();
                            geoItem.id = "ITEM" + Item5.Length.ToString();
                            if (clsBaseComponent.ComponentType.PlacementGroupArea == geometry.Type)
                            {
                                geoItem.Name = "PlacementGroupArea_" + geometry.Name;
                                geoItem.Description = "Placement Group Area Geometry";
                            }

                            geoItem.ItemType = "single";
                            geoItem.Shape = shape.id;
                            geoItem.Identifier = new EDMDIdentifier();
                            geoItem.Identifier.SystemScope = scope;
                            geoItem.Identifier.Number = geometry.Name;
                            geoItem.Identifier.Version = 1;
                            geoItem.Identifier.Revision = 0;
                            geoItem.Identifier.Sequence = sequence;
                            geoItem.ItemInstance = new EDMDItemInstance5();
                            geoItem.ItemInstance.InstanceName = new EDMDName();
                            geoItem.ItemInstance.InstanceName.SystemScope = scope;
                            // The instance name embeds the current local time, so the same area
                            // exported twice gets different names.
                            geoItem.ItemInstance.InstanceName.ObjectName = "SW::" + geometry.Name + "::" + DateTime.Now.ToString("MM/dd/yy HH:mm:ss");

                            // The area is always tagged as on the TOP side.
                            Common.AddItem(ref geoItem.ItemInstance.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "SIDE"), "TOP"), "", false);
                            // An identity rotation with zero translation: the area's coordinates
                            // are already absolute, since the shape was built with the record's
                            // offsets.
                            geoItem.ItemInstance.Transformation = new EDMDTransformation();
                            geoItem.ItemInstance.Transformation.TransformationType = "d3";
                            geoItem.ItemInstance.Transformation.dx = new EDMDLengthProperty();
                            geoItem.ItemInstance.Transformation.dx.Value = "0";
                            geoItem.ItemInstance.Transformation.dy = new EDMDLengthProperty();
                            geoItem.ItemInstance.Transformation.dy.Value = "0";
                            geoItem.ItemInstance.Transformation.dz = new EDMDLengthProperty();
                            geoItem.ItemInstance.Transformation.dz.Value = "0";
                            geoItem.ItemInstance.Transformation.xx = "1";
                            geoItem.ItemInstance.Transformation.xy = "0";
                            geoItem.ItemInstance.Transformation.xz = "0";
                            geoItem.ItemInstance.Transformation.yx = "0";
                            geoItem.ItemInstance.Transformation.yy = "1";
                            geoItem.ItemInstance.Transformation.yz = "0";
                            geoItem.ItemInstance.Transformation.zx = "0";
                            geoItem.ItemInstance.Transformation.zy = "0";
                            geoItem.ItemInstance.Transformation.zz = "1";
                            Common.AddItem(ref Item5, geoItem, prefix + "ITEM");
                        }
                        else
                        {
                            // Every other type gets a geometry item whose definition reference is
                            // the id returned by the Add call above; the instance switch below
                            // points ItemInstances at this item's id.
                            geometryItem = new EDMDItem(prefix + "ITEM", "PCB", GetItemDescription(geometry.Type, "GEOMETRY"), 
                                "single", new EDMDIdentifier(scope, "RBGEOM", 1, 0, sequence), definitionId, baseLine);
                            Common.AddItem(ref Item5, geometryItem, prefix + "ITEM");
                        }

                        //Only the board takes every extrusion, all other geometry uses the first one
                        if (definitionType != "BOARD") break;
                    }
                }

                //Add the instances
                if (instances != null)
                {
                    // One assembly item per visible instance; for keepouts the placement was
                    // already folded into the shape when there is exactly one instance.
                    foreach (var inst in instances)
                    {
                        // Filtered instances add nothing and do not advance the instance counter.
                        if(inst.IsFilteredOut())
                        {
                            continue; //skip it because it's not visible (i.e. suppressed or excluded from BOM)
                        }
                        // Counter used only to generate ids for instances that have none.
                        noInstances += 1;
                        // The first call creates the board assembly item. Board instances reuse
                        // that same object instead of getting a copy.
                        if (brdAssyItem == null || definitionType == "BOARD")
                        {
                            if (brdAssyItem == null)
                            {
                                brdAssyItem = new EDMDItem("ITEM", "PCB", "BOARD ASSEMBLY", "assembly", new EDMDIdentifier(scope, bi.ToString(), 1, 0, sequence), "", baseLine);
                            }
                            assyItem = brdAssyItem;
                        }
                        else
                        {
                            // Instances without an id get parent id or parent name plus the
                            // counter. Example: parentId K1 and counter 3 give K1::3; with an
                            // empty parentId and parentName Shield the result is Shield::3.
                            if (String.IsNullOrEmpty(inst.ID))
                            {
                                if (parentId != "")
                                {
                                    inst.ID = parentId + "::" + noInstances.ToString();
                                }
                                else
                                {
                                    inst.ID = parentName + "::" + noInstances.ToString();
                                }
                            }
                            // Copies of the board assembly item carry the instance id, so each
                            // instance gets a distinct identifier.
                            assyItem = brdAssyItem.Copy(inst.ID);
                            // Deleted instances take the opposite sequence to the pass: the
                            // prior-state pass (0) marks them 1 and the current pass marks them 0.
                            // Other instances keep the pass sequence.
                            if (inst.Changed == clsInstance.InstanceChanged.Deleted)
                            {
                                if (sequence == 0)
                                {
                                    assyItem.Identifier.Sequence = 1;
                                }
                                else
                                {
                                    assyItem.Identifier.Sequence = 0;
                                }
                            }
                            else
                            {
                                assyItem.Identifier.Sequence = sequence;
                            }
                        }

                        //We are doing current for these cases
                        if (!baseLine && sequence != 0)
                        {
                            // Sets the item's acceptance from the instance status and the
                            // class-level revStatus before the transaction state is chosen.
                            assyItem.SetAccept(inst.Status, revStatus);
                            //We are doing current transactions
                            if (inst.Status == clsInstance.RevisionStatus.Accepted)
                            {
                                acceptState = EDMDChange.EDMDTransactionStateEnum.Accept;
                            }
                            else if (inst.Status == clsInstance.RevisionStatus.Rejected)
                            {
                                acceptState = EDMDChange.EDMDTransactionStateEnum.Reject;
                            }
                            else
                            {
                                acceptState = EDMDChange.EDMDTransactionStateEnum.Baseline;
                            }
                        }

                        //We can add missing changes based on instance level changes when dealing with board definitions
                        if(changes != null)
                        {
                            change = changes.FindChangeByIdentifier(assyItem.Identifier);
                            if (change == null)
                            {
                                change = changes.AddChange("", UDTOwnerToString(inst.Owner), assyItem.Identifier).GetFirstChange();
                            }
                        }

                        // change keeps its last value across iterations, and is still null when no
                        // change list was supplied.
                        if (change != null)
                        {
                            if (sequence == 0)
                            {
                                // In the prior-state pass the item becomes the predecessor, except
                                // for added instances, which had no predecessor; under Version2 it
                                // is set even for them.
                                if (inst.Changed != clsInstance.InstanceChanged.ADDED || version == Namespaces.EDMDSchemaVersion.Version2)
                                {
                                    change.PredecessorItem = assyItem.Identifier.ToPredecessorItem();
                                }
                            }
                            else
                            {
                                // In the current pass the item becomes the new item, and deleted
                                // instances are also named as the deleted instance.
                                change.NewItem = assyItem.Identifier.ToNewItem();
                                if (inst.Changed == clsInstance.InstanceChanged.Deleted)
                                {
                                    change.DeletedInstanceName = assyItem.Identifier.ToDeletedInstanceName();
                                }
                            }
                            // The transaction type is derived from definitionType, which is empty
                            // in the prior-state pass because no shapes were emitted there.
                            change.SetProperties(GetTransactionIdByEDMAssyId(inst), scope, "SolidWorks", "", "", 
                                    EDMDChange.EDMDTransactionType.FromGeometryType(definitionType),
                                    acceptState, GetHistoryRecordsFromChangesById(inst.EDMDAssemblyID));
                        }
                        // The assembly item is registered whether or not it gets an instance
                        // below.
                        Common.AddItem(ref Item5, assyItem, "ITEM");

                        //Instance level
                        if (doItemInstance)
                        {
                            // definitionType chosen in the shape pass selects how the placement is
                            // built; an empty type builds none.
                            switch (definitionType)
                            {
                                case "HOLE":
                                    // Hole placement converts the instance position from metric
                                    // and the rotation from degrees into the requested output
                                    // units.
                                    assyItem.ItemInstance = new EDMDItemInstance(geometryItem.id, 
                                        new EDMDName(scope, assyItem.Identifier.Number), EDMDBase.ConvertUnits(inst.Xpos , 
                                        EDMDBase.UnitsEnum.Metric, units), 
                                        EDMDBase.ConvertUnits(inst.Ypos, EDMDBase.UnitsEnum.Metric, units),
                                        EDMDBase.ConvertAngularUnits(inst.Rotation, EDMDBase.AngularUnitsEnum.Degs, angUnits), scope, 
                                        geometry.Name, geometry.ID, version, angUnits);
                                    // Appends a CustomName user property taken from the hole
                                    // record, growing the array by one slot and writing into the
                                    // last index.
                                    EDMDUserSimpleProperty10 prop = new EDMDUserSimpleProperty10();
                                    prop.IsChanged = false;
                                    prop.IsNew = false;
                                    prop.Key.SystemScope = "MCADSYSTEM";
                                    prop.Key.ObjectName = "CustomName";
                                    prop.Value = ((clsHole)geometry).customName;

                                    // Array.Resize on a null array creates a new one of the given
                                    // length, which is why the null case asks for exactly one
                                    // slot.
                                    if(assyItem.ItemInstance.UserProperty == null)
                                    {
                                        Array.Resize(ref assyItem.ItemInstance.UserProperty, 1);
                                    }
                                    else
                                    {
                                        Array.Resize(ref assyItem.ItemInstance.UserProperty, assyItem.ItemInstance.UserProperty.Length + 1);
                                    }
                                    assyItem.ItemInstance.UserProperty[assyItem.ItemInstance.UserProperty.Length - 1] = prop;

                                    // Mounting holes skip the associated part; the other hole
                                    // types copy it from the hole record.
                                    if (geometry.Type != clsBaseComponent.ComponentType.MountingHole)
                                    {
                                        assyItem.ItemInstance.AssociatedPart = ((clsHole)geometry).AssociatedPart;
                                    }
                                    break;
                                case "KEEPOUT":
                                    // The cast requires component to be a clsKeepout whenever the
                                    // geometry type maps to KEEPOUT; a null component gives
                                    // keepOut null and the RoutingLayersAsString call fails.
                                    clsKeepout keepOut = (clsKeepout)component;
                                    assyItem.ItemInstance = new EDMDItemInstance(geometryItem.id,
                                        new EDMDName(scope, assyItem.Identifier.Number), GetInstanceType(geometry.Type), 
                                        EDMDBase.ConvertUnits(geometry.Height, EDMDBase.UnitsEnum.Metric, units),
                                        scope, keepOut.RoutingLayersAsString().ToUpper());
                                    break;
                                case "BOARD":
                                    // The board instance is built from the board height converted
                                    // from metric, the board info and the last geometry item id.
                                    assyItem.ItemInstance = EDMDItemInstance.GetDefaultBoardInstance(EDMDBase.ConvertUnits(geometry.Height,
                                        EDMDBase.UnitsEnum.Metric, units), bi, geometryItem.id, scope, version);
                                    break;
                                //This is the more complicated part
                                case "COMPONENT":
                                    // Components on top keep their rotation and layer 0; bottom
                                    // components use layer 1 and may get a mirrored angle.
                                    posAngle = inst.Rotation;
                                    //position
                                    if (inst.OnTop)
                                    {
                                        layer = 0;
                                    }
                                    else
                                    {
                                        layer = 1; //on bottom

                                        // With rotateBottomComponents set, Version2 negates the
                                        // angle (90 becomes -90); other versions flip the value
                                        // from GetAbsRotation by 180 (90 becomes 270, 200 becomes
                                        // 20).
                                        if(EDMDMain.rotateBottomComponents)
                                        {
                                            if (EDMDMain.Version == Namespaces.EDMDSchemaVersion.Version2)
                                            {
                                                posAngle = -inst.Rotation;
                                            }
                                            else
                                            {
                                                posAngle = EDMDTransformation.GetAbsRotation(posAngle, EDMDBase.AngularUnitsEnum.Degs);
                                                if (posAngle >= 180)
                                                {
                                                    posAngle -= 180;
                                                }
                                                else
                                                {
                                                    posAngle += 180;
                                                }
                                            }
                                        }
                                    }
                                    // In delta mode the offsets are replaced by the instance's
                                    // delta, so the position becomes instance plus delta. Example:
                                    // Xpos 10 and delta 2 give 12; without delta the shape-level
                                    // offset stays in xOffset.
                                    if (useDelta)
                                    {
                                        xOffset = inst.dLocation.Xpos;
                                        yOffset = inst.dLocation.Ypos;
                                        rotAngle = inst.dLocation.Rotation;
                                    }
                                    // Part number, name and height come from component, so this
                                    // path requires a non-null component.
                                    geometryItem.SetProperties(component.PartNumber, component.Name, scope, version);
                                    Common.AddItem(ref geometryItem.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "HEIGHT"), EDMDBase.ConvertUnits(component.Height, EDMDBase.UnitsEnum.Metric, units).ToString()), "", false);

                                    // Position and angle are converted from metric and degrees,
                                    // and the extra 0 argument is passed alongside the layer,
                                    // RefDes and top flag.
                                    assyItem.ItemInstance = new EDMDItemInstance(geometryItem.id, new EDMDName(scope, assyItem.Identifier.Number), 
                                        EDMDBase.ConvertUnits(inst.Xpos + xOffset, EDMDBase.UnitsEnum.Metric, units), 
                                        EDMDBase.ConvertUnits(inst.Ypos + yOffset, EDMDBase.UnitsEnum.Metric, units), 
                                        EDMDBase.ConvertAngularUnits(posAngle + rotAngle, EDMDBase.AngularUnitsEnum.Degs, angUnits), 
                                        layer, inst.RefDes, component.PartNumber, component.Name, inst.OnTop, 0, scope, angUnits, version);

                                    //only set if it exists
                                    if (component.parentobjECAD != null)
                                    {
                                        // The stratum name is set only for a multi-layer ECAD
                                        // parent, using the instance's layer index into Layers.
                                        if (component.parentobjECAD.nLayers > 1)
                                        {
                                            assyItem.ItemInstance.SetStratumName(component.parentobjECAD.Layers[inst.Location.layer].name, scope);
                                        }
                                    }
                                    break;
                                default:
                                    break; //catch-all
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Converts one extrusion into curves and adds them to curveSet, creating the set on first
        /// use. The same object is both written through ref and returned. zeroPoints is passed
        /// straight to the point builder, and objectName names any circle or curve produced.
        /// </summary>
        private EDMDCurveSet2d UDTExtrusionToCurveSet(clsExtrusion ext, ref EDMDCurveSet2d curveSet, 
                EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits,
                double xOffset, double yOffset, string prefix, bool useCompositeCurves, 
                bool closeLoop, string objectName, bool zeroPoints = false)
        {
            // Returns null when the extrusion has no usable line segments, which is handled just
            // below.
            EDMDCartesianPoint[] points = PointArrayFromUDTLineSegments(ext.LineSegments, units, angUnits, xOffset, yOffset, prefix, zeroPoints);
            EDMDCompositeCurve[] cv = null;

            // Substitutes a single point at the offsets, registered through AddPoints, so a curve
            // set can still be produced.
            if(points == null)
            {
                //Some weird conditions exist with SolidWorks where you can end up with no Line Segments under Features in the UDT
                EDMDCartesianPoint point = new EDMDCartesianPoint(xOffset, yOffset, units);
                EDMDCircleCenter center = new EDMDCircleCenter(point, 0, units);
                points = new EDMDCartesianPoint[] {point};
                AddPoints(points, prefix);
            }

            //special case single cp to get the right key
            if (points.Length == 1)
            {
                // A lone point either carries a circle, whose id becomes the curve reference, or
                // is referenced directly by its own id.
                if (points[0].GetCircle() != null)
                {
                    // An empty objectName leaves the circle's name as built.
                    if (objectName != "") //This is workaround for what appears to be a bug in SolidWorks' EDMD converter
                    {
                        points[0].GetCircle().Name = objectName;
                    }
                    // The first call creates the set with z limits converted from metric; later
                    // calls only append, keeping the set's first limits.
                    if (curveSet == null)
                    {
                        curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", EDMDBase.ConvertUnits(ext.zMin, EDMDBase.UnitsEnum.Metric, units),
                            EDMDBase.ConvertUnits(ext.zMax, EDMDBase.UnitsEnum.Metric, units), units, new string[] { points[0].GetCircle().id });
                    }
                    else
                    {
                        curveSet.AddCompositeCurves(new string[] { points[0].GetCircle().id }); //Default is true
                    }
                }
                else
                {
                   if (curveSet == null)
                    {
                        curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", EDMDBase.ConvertUnits(ext.zMin, EDMDBase.UnitsEnum.Metric, units),
                            EDMDBase.ConvertUnits(ext.zMax, EDMDBase.UnitsEnum.Metric, units), units, new string[] { points[0].id });
                    }
                    else
                    {
                        curveSet.AddCompositeCurves(new string[] { points[0].id }); //Default is true
                    }
                }
            }
            else
            {
                // Two or more points become curves, closed when closeLoop is set, with the line
                // width and names passed through.
                cv = CurvesFromPoints(points, useCompositeCurves, prefix, ext.LineWidth, units, closeLoop, objectName);
                if (curveSet == null)
                {
                    curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", EDMDBase.ConvertUnits(ext.zMin, EDMDBase.UnitsEnum.Metric, units),
                        EDMDBase.ConvertUnits(ext.zMax, EDMDBase.UnitsEnum.Metric, units), units, cv, useCompositeCurves);
                }
                else
                {
                    curveSet.AddCompositeCurves(cv, useCompositeCurves); //Default is true
                }
            }

            // Unlike UDTExtrusionToShape, this method registers neither the curve set nor a shape;
            // the caller must register them.
            return curveSet;
        }
 
        /// <summary>
        /// Builds a shape for one extrusion and returns it, or null when the extrusion has no
        /// points. Board extrusions that match an existing stratum append their curves to that
        /// stratum's curve set and return its existing shape; shapeCreated is then false.
        /// </summary>
        private EDMDShapeElement UDTExtrusionToShape(clsExtrusion ext, EDMDBase.UnitsEnum units,
                EDMDBase.AngularUnitsEnum angUnits, double xOffset, double yOffset, string prefix, 
                bool useCompositeCurves, bool closeLoop, string shapeType, out bool shapeCreated)
        {
            // Points are built with the offsets already applied, so the curve set holds absolute
            // coordinates.
            EDMDCartesianPoint[] points = PointArrayFromUDTLineSegments(ext.LineSegments, units, angUnits, xOffset, yOffset, prefix, false);
            EDMDShapeElement shape = null;
            EDMDCurveSet2d curveSet = null;
            EDMDCompositeCurve[] cv = null;
            EDMDStratum stratum = null;
            bool useExisting = false;

            // Starts true and is cleared only when an existing curve set is reused.
            shapeCreated = true;

            //Outside of this area, there are redundant copies of shape, one per layer that appears to be the stack-up of the board copper layers
            if (ext.zMinDef != clsExtrusion.enmZdefinition.noValue && shapeType == "BOARD")
            {
                // A nonzero zMax looks the stratum up by both z bounds, then by lower bound alone;
                // a zero zMax falls back to lookup by zMinLayer.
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

                // Reuse needs both a stratum and a shape on it; a stratum without a shape leaves
                // curveSet null, and a new shape is built.
                if (stratum != null)
                {
                    shape = stratum.ShapeElementObj;
                    if(shape != null)
                    {
                        curveSet = shape.DefiningShapeCurveSetObj;
                    }
                }
            }

            // Reuse is decided before the point check, so an empty board extrusion can return null
            // with shapeCreated already false.
            if (curveSet != null)
            {
                useExisting = true;
                shapeCreated = false;
            }

            // Null here makes AddItem substitute an external placeholder shape.
            if (points == null)
            {
                return null;
            }

            //special case single cp to get the right key
            if (points.Length == 1)
            {
                // A single point is keyed by its circle id when it has one, otherwise by its own
                // id, exactly as in UDTExtrusionToCurveSet.
                if (points[0].GetCircle() != null)
                {
                    if (!useExisting)
                    {
                        curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", EDMDBase.ConvertUnits(ext.zMin, EDMDBase.UnitsEnum.Metric, units),
                            EDMDBase.ConvertUnits(ext.zMax, EDMDBase.UnitsEnum.Metric, units), units, new string[] { points[0].GetCircle().id });
                    }
                    else
                    {
                        curveSet.AddCompositeCurves(new string[] { points[0].GetCircle().id }); //Default is true
                    }
                }
                else
                {
                    if (!useExisting)
                    {
                        curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", EDMDBase.ConvertUnits(ext.zMin, EDMDBase.UnitsEnum.Metric, units),
                            EDMDBase.ConvertUnits(ext.zMax, EDMDBase.UnitsEnum.Metric, units), units, new string[] { points[0].id });
                    }
                    else
                    {
                        curveSet.AddCompositeCurves(new string[] { points[0].id }); //Default is true
                    }
                }
            }
            else
            {
                // Curves are built with an empty prefix and object name here, unlike the curve-set
                // variant, which passes both through.
                cv = CurvesFromPoints(points, useCompositeCurves, "", ext.LineWidth, units, closeLoop, "");
                if (!useExisting)
                {
                    curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", EDMDBase.ConvertUnits(ext.zMin, EDMDBase.UnitsEnum.Metric, units),
                        EDMDBase.ConvertUnits(ext.zMax, EDMDBase.UnitsEnum.Metric, units), units, cv, useCompositeCurves);
                }
                else
                {
                    curveSet.AddCompositeCurves(cv, useCompositeCurves); //Default is true
                }
            }

            // Only a new curve set is registered with a new shape; a reused set already belongs to
            // an existing shape and stratum.
            if (!useExisting)
            {
                Common.AddItem(ref CurveSet2d5, curveSet, prefix + "CURVESET");

                shape = new EDMDShapeElement(prefix + "SHAPE", "FeatureShapeElement", curveSet.id);
                Common.AddItem(ref ShapeElement, shape, prefix + "SHAPE");
            }

            return shape;
        }

        /// <summary>
        /// False for a null or empty array and when every instance is filtered out; true at the
        /// first visible instance.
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

        //For this to exist, there better be a board
        public void FromUDTKeepouts(clsBoard brd, EDMDItem brdAssyItem, 
            EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, 
            bool baseLine, string scope, ref EDMDChanges changes)
        {
            // seq is the sequence for the current pass: 0 for a baseline export and 1 in delta
            // mode.
            int seq = 0;
            // Delta mode always needs a change list, so one is created when the caller passes
            // null; the ref hands it back.
            if(changes ==  null && !baseLine)
            {
                changes = new EDMDChanges();
            }
            if (!baseLine)
            {
                seq = 1;
            }

            // Each keepout list is processed the same way; the prefixes differ per list and per
            // pass, and become the prefix of shape, item and curve-set ids.
            if (brd.RouteKeepIns != null)
            {
                foreach (clsKeepout component in brd.RouteKeepIns)
                {
                    if (HasUnfilteredInstances(component.Instances))
                    {
                        // In delta mode the OLD-prefixed prior-state pass runs first, at sequence
                        // 0 with delta offsets applied, and adds predecessor entries to changes.
                        if (!baseLine)
                        {
                            AddItem(component, component, ref brdAssyItem, units, angUnits, baseLine,
                                scope, "OLDRKI", null, 0, true, ref changes);
                        }

                        // The current pass follows with the list's own prefix and seq; in baseline
                        // mode it is the only pass.
                        AddItem(component, component, ref brdAssyItem, units, angUnits, baseLine, 
                            scope, "RKI", null, seq, ref changes);
                    }
                }
            }

            // Component keep-ins use the CKI prefixes with the same two-pass order.
            if (brd.CompKeepIns != null)
            {
                foreach (clsKeepout component in brd.CompKeepIns)
                {
                    if (HasUnfilteredInstances(component.Instances))
                    {
                        if (!baseLine)
                        {
                            AddItem(component, component, ref brdAssyItem, units, angUnits, baseLine,
                                scope, "OLDCKI", null, 0, true, ref changes);
                        }
                        
                        AddItem(component, component, ref brdAssyItem, units, angUnits, baseLine, scope,
                            "CKI", null, seq, ref changes);
                    }
                }
            }

            //KeepOuts
            if (brd.RouteKeepOuts != null)
            {
                // Keepouts without a visible instance are skipped entirely, so they produce no
                // shapes or changes.
                foreach (clsKeepout component in brd.RouteKeepOuts)
                {
                    if (HasUnfilteredInstances(component.Instances))
                    {
                        if (!baseLine)
                        {
                            AddItem(component, component, ref brdAssyItem, units, angUnits, baseLine,
                                scope, "OLDRKO", null, 0, true, ref changes);
                        }

                        AddItem(component, component, ref brdAssyItem, units, angUnits, baseLine, 
                            scope, "RKO", null, seq, ref changes);
                    }
                }
            }

            // Component keepouts use the CKO prefixes with the same two-pass order.
            if (brd.CompKeepOuts != null)
            {
                foreach (clsKeepout component in brd.CompKeepOuts)
                {
                    if (HasUnfilteredInstances(component.Instances))
                    {
                        if (!baseLine)
                        {
                            AddItem(component, component, ref brdAssyItem, units, angUnits, baseLine,
                                scope, "OLDCKO", null, 0, true, ref changes);
                        }

                        AddItem(component, component, ref brdAssyItem, units, angUnits, baseLine, scope,
                            "CKO", null, seq, ref changes);
                    }
                }
            }

            // Via keepouts use the VKO prefixes with the same two-pass order.
            if (brd.ViaKeepOuts != null)
            {
                foreach (clsKeepout component in brd.ViaKeepOuts)
                {
                    if (HasUnfilteredInstances(component.Instances))
                    {
                        if (!baseLine)
                        {
                            AddItem(component, component, ref brdAssyItem, units, angUnits, baseLine,
                                scope, "OLDVKO", null, 0, true, ref changes);
                        }

                        AddItem(component, component, ref brdAssyItem, units, angUnits, baseLine, 
                            scope, "VKO", null, seq, ref changes);
                    }
                }
            }

            // Trace keepouts use the TKO prefixes with the same two-pass order.
            if (brd.TraceKeepOuts != null)
            {
                foreach (clsKeepout component in brd.TraceKeepOuts)
                {
                    if (HasUnfilteredInstances(component.Instances))
                    {
                        if (!baseLine)
                        {
                            AddItem(component, component, ref brdAssyItem, units, angUnits, baseLine,
                                scope, "OLDTKO", null, 0, true, ref changes);
                        }
                        
                        AddItem(component, component, ref brdAssyItem, units, angUnits, baseLine, 
                            scope, "TKO", null, seq, ref changes);
                    }
                }
            }

            // Test-point keepouts use the TPKO prefixes with the same two-pass order.
            if (brd.TestPKeepOuts != null)
            {
                foreach (clsKeepout component in brd.TestPKeepOuts)
                {
                    if (HasUnfilteredInstances(component.Instances))
                    {
                        if (!baseLine)
                        {
                            AddItem(component, component, ref brdAssyItem, units, angUnits, baseLine,
                                scope, "OLDTPKO", null, 0, true, ref changes);
                        }

                        AddItem(component, component, ref brdAssyItem, units, angUnits, baseLine, 
                            scope, "TPKO", null, seq, ref changes);
                    }
                }
            }

            // Silkscreen keepouts use the SKO prefixes and are processed last.
            if (brd.SilkKeepOuts != null)
            {
                foreach (clsKeepout component in brd.SilkKeepOuts)
                {
                    if (HasUnfilteredInstances(component.Instances))
                    {
                        if (!baseLine)
                        {
                            AddItem(component, component, ref brdAssyItem, units, angUnits, baseLine,
                                scope, "OLDSKO", null, 0, true, ref changes);
                        }

                        AddItem(component, component, ref brdAssyItem, units, angUnits, baseLine, 
                            scope, "SKO", null, seq, ref changes);
                    }
                }
            }
        }
    }
}
