/*
 * Turns one geometry record, with its optional owning component, into EDMD dataset entries: shape
 * elements, a board, hole, keepout, component or placement group definition, a geometry item, and
 * one item per visible instance, along with any change records. The method first works out a shape
 * offset and, when not writing a baseline, uses the instances' change type and the sequence number
 * to decide whether geometry and instance items are written at all. It then walks the extrusions
 * to build shapes and the geometry item, and walks the instances to build instance items copied
 * from the shared board-assembly item. The class arrays (Item5, ShapeElement, ExternalSource5,
 * ExternalGeometricModels, Stratum5), the noInstances counter, version and revStatus are read or
 * extended here. The board-assembly item passed by reference must persist between calls, because
 * each instance item is copied from it.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Serialization;
using static LORRELIO.Namespaces;

namespace LORRELIO
{
    public partial class EDMDDataSetBody : EDMDBase
    {
        #region Private Member Functions

        /// <summary>
        /// Adds the dataset entries for one geometry. The geometry supplies the shape and type, and
        /// the optional component supplies the instances, naming and part data. A sequence of 0
        /// builds the earlier side of a change and a nonzero sequence builds the newer side.
        /// brdAssyItem is created here on first need and reused on later calls. changes, when not
        /// null, collects a change entry for each instance item.
        /// </summary>
        private void AddItem(
            cwUDTDEF.clsBaseComponent geometry,
            cwUDTDEF.clsBaseComponent component,
            ref EDMDItem brdAssyItem,
            UnitsEnum units,
            AngularUnitsEnum angUnits,
            bool baseLine,
            string scope,
            string prefix,
            EDMDMain.EDMDBoardInfo bi,
            int sequence,
            bool useDelta,
            ref EDMDChanges changes)
        {
            // Starts as Baseline and is only reassigned per instance when a non-baseline,
            // nonzero-sequence item is written, so baseline output and sequence 0 keep Baseline.
            EDMDChange.EDMDTransactionStateEnum state = EDMDChange.EDMDTransactionStateEnum.Baseline;

            EDMDStratum stratum = null;
            EDMDShapeElement shape = null;
            EDMDItem geomItem = null;
            EDMDItem instanceItem = null;
            EDMDChange edmdChange = null;
            InstanceChanged instChange = null;

            string id = "";
            string itemType = "";
            int onTop = 0;
            cwUDTDEF.clsInstance[] instances = null;
            double xpos = 0;
            double ypos = 0;
            double rot = 0;
            double rotDelta = 0;
            bool bGenerateGeometryItem = true;
            bool bGenerateInstanceItem = true;
            string componentId = "";
            string instanceName = "";

            bool bIsDeletedItem = false;
            bool bSolutionSpace = false;

            // Gives the shape an extrusion collection before anything reads it; the next check
            // still guards the case where none could be created, and in that case nothing is
            // added.
            if (geometry.Shape.Extrusions == null)
            {
                geometry.Shape.AddExtrusion();
            }

            if (geometry.Shape.Extrusions != null)
            {
                // Padstacks are a special case and no offsets should be applied.
                if ((geometry.Type != cwUDTDEF.clsBaseComponent.ComponentType.cwPadStack) &&
                    (geometry.Type != cwUDTDEF.clsBaseComponent.ComponentType.cwPadStackHybrid))
                {
                    // Offset shape position from item position
                    xpos = ((cwUDTDEF.clsLocation)geometry.Shape).Xpos;
                    ypos = ((cwUDTDEF.clsLocation)geometry.Shape).Ypos;
                }

                // A keepout that belongs to exactly one component instance is moved by that
                // instance's position, and also by its delta when useDelta is set. Example: a
                // shape offset of (1, 1), an instance at (10, 5) and a delta of (0.5, 0) give
                // (11.5, 6).
                if (component != null && component.GetType() == typeof(cwUDTDEF.clsKeepout)
                    && component.nInstances == 1)
                {
                    //This is a keepout on a component. Need to add the location of the instance of the component
                    xpos += component.Instances[0].Xpos;
                    ypos += component.Instances[0].Ypos;

                    if (useDelta)
                    {
                        xpos += component.Instances[0].dLocation.Xpos;
                        ypos += component.Instances[0].dLocation.Ypos;
                    }
                }

                // Instances, the id and the display name come from the component when one is
                // given, otherwise from the geometry itself. componentId and instanceName are used
                // later to build instance IDs that are missing.
                if (component != null)
                {
                    instances = component.Instances;

                    componentId = component.ID;
                    instanceName = component.Name;
                    if (instanceName == "")
                    {
                        // An empty component name falls back to the part number, so the fallback
                        // instance IDs built later are not just "::n".
                        instanceName = component.PartNumber;
                    }
                }
                else
                {
                    instances = geometry.Instances;

                    instanceName = geometry.Name;
                    componentId = geometry.ID;
                }

                if (!baseLine)
                {
                    // Change flags are worked out from the whole instance list, not per instance,
                    // so every instance of this geometry shares the same add, delete and move
                    // decisions below.
                    instChange = GetChangeType(instances);

                    bGenerateGeometryItem = true;
                    bGenerateInstanceItem = true;

                    // With sequence 0 no geometry item is written, so itemType stays empty. The
                    // instance loop then builds no type-specific placement and uses the assembly
                    // item path only when brdAssyItem is still null.
                    if (sequence == 0)
                    {
                        bGenerateGeometryItem = false;

                        // Pure add then no instance item is generated.
                        if (instChange.IsAdded && !instChange.IsDeleted && !instChange.IsMoved)
                        {
                            bGenerateInstanceItem = false;
                        }
                        // The checks form an if/else-if chain. A move under V3_0 turns the shape
                        // into a placeholder and skips the delete test. Any other case with
                        // IsDeleted set, outside V3_0, returns before anything is added for this
                        // geometry.
                        if (instChange.IsMoved && version == EDMDSchemaVersion.V3_0)
                        {
                            bIsDeletedItem = true;
                        }
                        // With 3.2 there is no place to record pure deletes in the 
                        // SW set (only MOD and ACCEPT) so don't record them
                        else if (instChange.IsDeleted && version != EDMDSchemaVersion.V3_0)
                        {
                            return; // so we can skip them
                        }
                    }
                    else
                    {
                        // Put out temp item if this is a pure delete change.
                        if (instChange.IsDeleted && !instChange.IsAdded && !instChange.IsMoved)
                        {
                            if (version == EDMDSchemaVersion.V3_0)
                            {
                                bIsDeletedItem = true;
                            }
                        }
                    }
                }

                if (bGenerateGeometryItem)
                {
                    // Each pass builds a shape and a definition for one extrusion. The loop stops
                    // after the first extrusion unless the geometry is a board, so only boards
                    // collect several shapes.
                    foreach (cwUDTDEF.clsExtrusion extrusion in geometry.Shape.Extrusions)
                    {
                        if (bIsDeletedItem)
                        {
                            // Put a fake item in place of this item.
                            EDMDExternalSource4 externalSource = new EDMDExternalSource4("EXTERNALSOURCE", "", "", (EDMDUserSimpleProperty[])null);
                            EDMD.Common.AddItem(ref ExternalSource5, externalSource, "EXTERNALSOURCE");

                            EDMDExternalGeometricModel externalGeometricModel = new EDMDExternalGeometricModel("EXTERNALGEOMETRY", "ExternalGeometricModel", externalSource.id);
                            EDMD.Common.AddItem(ref ExternalGeometricModels, externalGeometricModel, "EXTERNALGEOMETRY");

                            shape = new EDMDShapeElement(prefix + "SHAPE", "FeatureShapeElement", externalGeometricModel.id);
                            EDMD.Common.AddItem(ref ShapeElement, shape, "SHAPE");
                        }
                        else
                        {
                            // Converts the extrusion into a shape in the requested units, shifted
                            // by the xpos/ypos offset worked out above. The out flag
                            // bSolutionSpace is not read later in this method.
                            shape = UDTExtrusionToShape(extrusion, units, angUnits, xpos, ypos, prefix, useCompositeCurves, true, GetInstanceType(geometry), out bSolutionSpace);

                            // If its not a shape, keepout or hole it needs a fake shape.
                            if (shape == null)
                            {
                                EDMDExternalSource4 externalSource = new EDMDExternalSource4("EXTERNALSOURCE", "", "", (EDMDUserSimpleProperty[])null);
                                EDMD.Common.AddItem(ref ExternalSource5, externalSource, "EXTERNALSOURCE");

                                EDMDExternalGeometricModel externalGeometricModel = new EDMDExternalGeometricModel("EXTERNALGEOMETRY", "ExternalGeometricModel", externalSource.id);
                                EDMD.Common.AddItem(ref ExternalGeometricModels, externalGeometricModel, "EXTERNALGEOMETRY");

                                shape = new EDMDShapeElement(prefix + "SHAPE", "FeatureShapeElement", externalGeometricModel.id);
                                EDMD.Common.AddItem(ref ShapeElement, shape, "SHAPE");
                            }
                        }

                        // Sets id to the definition created for this type and itemType to the
                        // label the instance loop branches on. A type not listed leaves both
                        // unchanged, and a placement group area leaves id unchanged.
                        switch (geometry.Type)
                        {
                            case cwUDTDEF.clsBaseComponent.ComponentType.cwRBComponent:
                                {
                                    // The first board extrusion creates the stratum. Later
                                    // extrusions of the same board become inverted shapes attached
                                    // to that stratum.
                                    if (stratum == null)
                                    {
                                        stratum = AddBoard(extrusion, shape.id);
                                    }
                                    else
                                    {
                                        // This is a solution space 'Board' so to be able to invert the shape this new
                                        // shape must be its own separate shape
                                        shape.Inverted = true;

                                        // Only add this as a separate stratum
                                        bool Found = false;
                                        // Looks through every shape id of every stratum; the Found
                                        // flag breaks out of both loops at the first match, so a
                                        // shape id already present anywhere is never attached a
                                        // second time.
                                        for (int n1 = 0; n1 < Stratum5.GetLength(0); n1++)
                                        {
                                            for (int n2 = 0; n2 < Stratum5[n1].ShapeElement.GetLength(0); n2++)
                                            {
                                                if (Stratum5[n1].ShapeElement[n2] == shape.id)
                                                {
                                                    Found = true;
                                                    break;
                                                }
                                            }
                                            if (Found) { break; }
                                        }
                                        // Only need to add this by itself once.
                                        if (Found == false)
                                        {
                                            stratum.AddShapeId(shape.id);
                                        }
                                    }

                                    // The board's geometry item refers to the stratum id, not to
                                    // the shape id.
                                    id = stratum.id;
                                    itemType = "BOARD";
                                }
                                break;

                            case cwUDTDEF.clsBaseComponent.ComponentType.cwPadStack:
                            case cwUDTDEF.clsBaseComponent.ComponentType.cwPadStackHybrid:
                            case cwUDTDEF.clsBaseComponent.ComponentType.cwSlot:
                            case cwUDTDEF.clsBaseComponent.ComponentType.PlatedThroughHole:
                            case cwUDTDEF.clsBaseComponent.ComponentType.NonPlatedHole:
                            case cwUDTDEF.clsBaseComponent.ComponentType.CutOut:
                                {
                                    // Padstacks, slots, plated and non-plated holes and cutouts
                                    // all share the HOLE path, and HOLE instances later read
                                    // hole-specific fields from the geometry.
                                    id = AddHole(geometry, shape.id);
                                    itemType = "HOLE";
                                }
                                break;

                            case cwUDTDEF.clsBaseComponent.ComponentType.cwBookKeepIn:
                            case cwUDTDEF.clsBaseComponent.ComponentType.cwCopperKeepIn:
                                {
                                    // Keep-ins share the KEEPOUT label, so their instances take
                                    // the keepout branch later.
                                    id = AddKeepIn(geometry, shape.id);
                                    itemType = "KEEPOUT";
                                }
	                            break;

                            case cwUDTDEF.clsBaseComponent.ComponentType.enPlacementKeepout:
                            case cwUDTDEF.clsBaseComponent.ComponentType.enViaKeepout:
                            case cwUDTDEF.clsBaseComponent.ComponentType.enTraceKeepout:
                            case cwUDTDEF.clsBaseComponent.ComponentType.enTestPointKeepout:
                            case cwUDTDEF.clsBaseComponent.ComponentType.cwBookKeepOut:
                            case cwUDTDEF.clsBaseComponent.ComponentType.cwBodyKeepOut:
                            case cwUDTDEF.clsBaseComponent.ComponentType.cwSurfaceKeepOut:
                            case cwUDTDEF.clsBaseComponent.ComponentType.cwViaTransitionKeepout:
                            case cwUDTDEF.clsBaseComponent.ComponentType.cwPartitionKeepout:
                            case cwUDTDEF.clsBaseComponent.ComponentType.cwPlacementGroupKeepout:
                                {
                                    id = AddKeepOut(geometry, shape.id);
                                    itemType = "KEEPOUT";
                                }
	                            break;

                            case cwUDTDEF.clsBaseComponent.ComponentType.cwCircuit:    // Seems to be used for Silkscreens and Shapes on Package and Symbol shapes
                            case cwUDTDEF.clsBaseComponent.ComponentType.cwCircuitHybrid:  // Seems to be used for Silkscreens and Shapes on Package and Symbol shapes
                                {
                                    id = AddComponent(geometry, shape.id);
                                    itemType = "COMPONENT";
                                }
                                break;
                            case cwUDTDEF.clsBaseComponent.ComponentType.cwPlacementGroupArea:
                                {
                                    AddPlacementGroupArea(geometry, shape.id);
                                    itemType = "PlacementGroupArea";
                                }
                                break;
                        }


                        // A placement group area does not use the generic geometry item. It gets a
                        // hand-built item whose id comes from the current Item5 length; for
                        // example, with 7 items already present the id is "ITEM7".
                        if (cwUDTDEF.clsBaseComponent.ComponentType.cwPlacementGroupArea == geometry.Type)
                        {
                            EDMDItem5 item = new EDMDItem5();

                            item.id = "ITEM" + Item5.Length.ToString();
                            if (cwUDTDEF.clsBaseComponent.ComponentType.cwPlacementGroupArea == geometry.Type)
                            {
                                item.Name = "PlacementGroupArea_" + geometry.Name;
                                item.Description = "Placement Group Area Geometry";
                            }
  
                            item.ItemType = "single";
                            item.Shape = shape.id;
                            item.Identifier = new EDMDIdentifier();
                            item.Identifier.SystemScope = scope;
                            item.Identifier.Number = geometry.Name;
                            item.Identifier.Version = 1;
                            item.Identifier.Revision = 0;
                            item.Identifier.Sequence = sequence;
                            item.ItemInstance = new EDMDItemInstance5();
                            item.ItemInstance.InstanceName = new EDMDName();
                            item.ItemInstance.InstanceName.SystemScope = scope;
                            // The object name ends in the current local time formatted "MM/dd/yy
                            // HH:mm:ss", so repeated runs give different names for the same area.
                            item.ItemInstance.InstanceName.ObjectName = "SW::" + geometry.Name + "::" + DateTime.Now.ToString("MM/dd/yy HH:mm:ss");
                            // Places the area on the TOP side through a user property.
                            EDMD.Common.AddItem(ref item.ItemInstance.UserProperty, new EDMDUserSimpleProperty10(false, false,
                                new EDMDName(scope, "SIDE"), "TOP"), "", false);
                            // Identity transform: zero translation and a unit rotation matrix, so
                            // the area stays where its shape coordinates put it.
                            item.ItemInstance.Transformation = new EDMDTransformation();
                            item.ItemInstance.Transformation.TransformationType = "d3";
                            item.ItemInstance.Transformation.dx = new EDMDLengthProperty();
                            item.ItemInstance.Transformation.dx.Value = "0";
                            item.ItemInstance.Transformation.dy = new EDMDLengthProperty();
                            item.ItemInstance.Transformation.dy.Value = "0";
                            item.ItemInstance.Transformation.dz = new EDMDLengthProperty();
                            item.ItemInstance.Transformation.dz.Value = "0";
                            item.ItemInstance.Transformation.xx = "1";
                            item.ItemInstance.Transformation.xy = "0";
                            item.ItemInstance.Transformation.xz = "0";
                            item.ItemInstance.Transformation.yx = "0";
                            item.ItemInstance.Transformation.yy = "1";
                            item.ItemInstance.Transformation.yz = "0";
                            item.ItemInstance.Transformation.zx = "0";
                            item.ItemInstance.Transformation.zy = "0";
                            item.ItemInstance.Transformation.zz = "1";
                            EDMD.Common.AddItem(ref Item5, item, prefix + "ITEM");
                        }
                        else
                        {
                            // Add item that defines the shapes
                            geomItem = new EDMDItem(
                                prefix + "ITEM",
                                "PCB",
                                GetItemDescription(geometry.Type, "GEOMETRY"),
                                "single",
                                new EDMDIdentifier(scope, "RBGEOM", 1, 0, sequence),
                                id,
                                baseLine);
                            // The generic geometry item refers to the definition id from the
                            // switch, under identifier number "RBGEOM" with the given sequence.
                            // For a board with several extrusions, geomItem ends up being the one
                            // built for the last extrusion, and that is the one instances refer
                            // to.
                            EDMD.Common.AddItem(ref Item5, geomItem, prefix + "ITEM");
                        }

                        if (itemType != "BOARD")
                        {
                            // Non-board geometry leaves the loop here after its first extrusion.
                            break;	// Only deal with the first shape until islands are removed.
                        }
                    }
                }

                if (instances != null)
                {
                    // Go through each instance of the geometry and produce an instance in EDZ.
                    foreach (cwUDTDEF.clsInstance inst in instances)
                    {
                        // Filtered-out instances produce nothing and do not advance the counter.
                        if (!inst.IsFilteredOut())
                        {
                            // noInstances is a class field that keeps counting across calls. It
                            // makes generated instance IDs unique across geometries; for example,
                            // componentId "C1" with the counter at 12 gives "C1::12".
                            noInstances++;
                            // Board instances, and the first instance seen while no assembly item
                            // exists, use the shared assembly item itself rather than a copy. The
                            // assembly item is created once, typed "assembly", with bi.ToString()
                            // as its identifier number.
                            if (brdAssyItem == null || itemType == "BOARD")
                            {
                                if (brdAssyItem == null)
                                {
                                    brdAssyItem = new EDMDItem(
                                        "ITEM",
                                        "PCB",
                                        "BOARD ASSEMBLY",
                                        "assembly",
                                        new EDMDIdentifier(scope, bi.ToString(), 1, 0, sequence),
                                        "",
                                        baseLine);
                                }

                                instanceItem = brdAssyItem;
                            }
                            else
                            {
                                // Copy takes the instance ID, so an empty ID is filled first. The
                                // component id is preferred and the instance name is used when the
                                // id is empty.
                                if (String.IsNullOrEmpty(inst.ID))
                                {
                                    // This could happen for older databases, where the instance IDs weren't set yet.
                                    if (componentId != "")
                                    {
                                        inst.ID = componentId + "::" + noInstances.ToString();
                                    }
                                    else
                                    {
                                        inst.ID = instanceName + "::" + noInstances.ToString();
                                    }
                                }

                                instanceItem = brdAssyItem.Copy(inst.ID);
                                // Scope follows the instance owner, but a baseline overrides this
                                // and always uses MCADSYSTEM.
                                if (inst.Owner == cwUDTDEF.clsInstance.InstanceOwner.ECAD)
                                {
                                    instanceItem.Identifier.SystemScope = "ECADSYSTEM";
                                }
                                else if (inst.Owner == cwUDTDEF.clsInstance.InstanceOwner.MCAD)
                                {
                                    instanceItem.Identifier.SystemScope = "MCADSYSTEM";
                                }
                                else
                                {
                                    instanceItem.Identifier.SystemScope = "COMMON";
                                }

                                if (baseLine == true)
                                {
                                    instanceItem.Identifier.SystemScope = "MCADSYSTEM";
                                }

                                // Need to deal with instances that got changed in EDMD as they should
                                // return to there pre-changed state in the MCAD-SW set.
                                if (inst.Changed == cwUDTDEF.clsInstance.InstanceChanged.MOVED)
                                {
                                    if (sequence == 0)
                                    {
                                        instanceItem.Identifier.Sequence = 1;
                                    }
                                    else
                                    {
                                        instanceItem.Identifier.Sequence = 0;
                                    }
                                }
                                else
                                {
                                    instanceItem.Identifier.Sequence = sequence;
                                }
                            }

                            // Accept or reject state is only recorded on the newer side of a
                            // non-baseline change. state mirrors the instance status, so the last
                            // written instance decides the value passed to the change entry.
                            if (baseLine == false && sequence != 0)
                            {
                                instanceItem.SetAccept(inst.Status, revStatus);

                                // Want the transaction to reflect the most recent transaction only.
                                if (inst.Status == cwUDTDEF.clsInstance.RevisionStatus.Accepted)
                                {
                                    state = EDMDChange.EDMDTransactionStateEnum.Accept;
                                }
                                else if (inst.Status == cwUDTDEF.clsInstance.RevisionStatus.Rejected)
                                {
                                    state = EDMDChange.EDMDTransactionStateEnum.Reject;
                                }
                                else
                                {
                                    state = EDMDChange.EDMDTransactionStateEnum.Baseline;
                                }

                            }

                            // The lookup keys on the identifier, so it must run after scope and
                            // sequence have been set above. Reusing a found entry lets the
                            // predecessor and new sides, written by separate calls, end up in one
                            // change.
                            if (changes != null)
                            {
                                // Need to get the actual edmdChange since its not enough to create a new one each time.
                                edmdChange = changes.FindChangeByIdentifier(instanceItem.Identifier);

                                if (edmdChange == null)
                                {
                                    // Create a new change set to just this change.
                                    edmdChange = changes.AddChange(
                                        "",
                                        UDTOwnerToString(inst.Owner),
                                        instanceItem.Identifier,
                                        null,
                                        false).GetFirstChange();
                                }
                            }

                            if (edmdChange != null)
                            {
                                // The earlier side records the item as predecessor, except for
                                // pure adds outside V3_0. The newer side records it as the new
                                // item, and a moved instance also records a deleted instance name.
                                if (sequence == 0)
                                {
                                    // Skip recording pure Add predecessors as they don't exist in SW.
                                    if (inst.Changed != cwUDTDEF.clsInstance.InstanceChanged.ADDED || version == EDMDSchemaVersion.V3_0)
                                    {
                                        edmdChange.PredecessorItem = instanceItem.Identifier.ToPredecessorItem();
                                    }
                                }
                                else
                                {
                                    edmdChange.NewItem = instanceItem.Identifier.ToNewItem();
                                    if (inst.Changed == cwUDTDEF.clsInstance.InstanceChanged.MOVED)
                                    {
                                        edmdChange.DeletedInstanceName = instanceItem.Identifier.ToDeletedInstanceName();
                                    }
                                }

                                // The transaction type comes from itemType, so with sequence 0,
                                // where no geometry item was built, an empty label is passed.
                                edmdChange.SetProperties(
                                    GetTransactionIdByEDMAssyId(inst),
                                    UDTOwnerToString(inst.Owner),
                                    "SolidWorks",
                                    "",
                                    "",
                                    EDMDChange.EDMDTransactionType.FromGeometryType(itemType),
                                    state,
                                    GetHistoryRecordsFromChangesById(inst.EDMDAssemblyID));
                            }

                            // The instance item is added before its ItemInstance is filled in by
                            // the type-specific branches below.
                            EDMD.Common.AddItem(ref Item5, instanceItem, "ITEM");

                            if (bGenerateInstanceItem)
                            {
                                if (itemType == "HOLE")
                                {
                                    // Hole placement uses the instance position and rotation,
                                    // converted from metric and degrees into the requested units.
                                    instanceItem.ItemInstance = new EDMDItemInstance(
                                        geomItem.id,
                                        new EDMDName(scope, instanceItem.Identifier.Number),
                                        ConvertUnits(inst.Xpos, UnitsEnum.Metric, units),
                                        ConvertUnits(inst.Ypos, UnitsEnum.Metric, units),
                                        ConvertAngularUnits(inst.Rotation, AngularUnitsEnum.Degs, angUnits),
                                        scope,
                                        geometry.Name,
                                        geometry.ID,
                                        version,
                                        angUnits);

                                    // Adds a CustomName property to the hole instance. The
                                    // UserProperty array is grown by one (0 to 1, or n to n + 1)
                                    // and the new last slot is filled, which keeps any properties
                                    // the constructor already added.
                                    EDMDUserSimpleProperty10 customNameProperty = new EDMDUserSimpleProperty10();
                                    customNameProperty.IsChanged = false;
                                    customNameProperty.IsNew = false;
                                    customNameProperty.Key.SystemScope = "MCADSYSTEM";
                                    customNameProperty.Key.ObjectName = "CustomName";
                                    customNameProperty.Value = ((cwUDTDEF.clsHole)geometry).customName;

                                    // Add custom name property
                                    if (instanceItem.ItemInstance.UserProperty == null)
                                    {
                                        // Allocate a new array if there is no existing one
                                        Array.Resize(ref instanceItem.ItemInstance.UserProperty, 1);
                                    }
                                    else
                                    {
                                        // Append the property to the already existing array
                                        Array.Resize(ref instanceItem.ItemInstance.UserProperty, instanceItem.ItemInstance.UserProperty.Length + 1);
                                    }

                                    instanceItem.ItemInstance.UserProperty[instanceItem.ItemInstance.UserProperty.Length - 1] = customNameProperty;

                                    // Add associated part property
                                    if (geometry.Type != cwUDTDEF.clsBaseComponent.ComponentType.cwSlot)
                                    {
                                        instanceItem.ItemInstance.AssociatedPart = ((cwUDTDEF.clsHole)geometry).AssociatedPart;
                                    }
                                }
                                else if (itemType == "KEEPOUT")
                                {
                                    // Get keepout specific fields
                                    cwUDTDEF.clsKeepout keepout = (cwUDTDEF.clsKeepout)component;

                                    instanceItem.ItemInstance = new EDMDItemInstance(
                                        geomItem.id,
                                        new EDMDName(scope, instanceItem.Identifier.Number),
                                        GetInstanceType(geometry.Type),
                                        ConvertUnits(geometry.Height, UnitsEnum.Metric, units),
                                        scope,
                                        keepout.RoutingLayersAsString().ToUpper());
                                }
                                else if (itemType == "BOARD")
                                {
                                    // Boards use the default board instance built from the
                                    // converted height and the board info.
                                    instanceItem.ItemInstance = EDMDItemInstance.GetDefaultBoardInstance(
                                        ConvertUnits(geometry.Height, UnitsEnum.Metric, units),
                                        bi,
                                        geomItem.id,
                                        scope,
                                        version);
                                }
                                else if (itemType == "COMPONENT")
                                {
                                    rot = inst.Rotation;
                                    // onTop is 0 for top-side parts and 1 for bottom-side parts.
                                    if (inst.OnTop == true)
                                    {
                                        onTop = 0;
                                    }
                                    else
                                    {
                                        onTop = 1;
                                        // Bottom-side rotation is adjusted only when
                                        // rotateBottomComponents is set. V3_0 negates the angle.
                                        // Other versions take the absolute rotation and turn it by
                                        // 180 degrees within 0 to 360; for example 30 becomes 210
                                        // and 270 becomes 90.
                                        if (EDMDMain.rotateBottomComponents == true)
                                        {
                                            if (EDMDMain.Version == EDMDSchemaVersion.V3_0)
                                            {
                                                rot = -inst.Rotation;
                                            }
                                            else
                                            {
                                                rot = EDMDTransformation.GetAbsRotation(rot, AngularUnitsEnum.Degs);
                                                if (rot >= 180)
                                                {
                                                    rot -= 180;
                                                }
                                                else
                                                {
                                                    rot += 180;
                                                }
                                            }
                                        }
                                    }

                                    // With useDelta the shape offset is replaced by the instance's
                                    // delta position, and its delta rotation is added. Without it,
                                    // the shape offset from the start of the method is kept and
                                    // added to each instance position; for example an instance at
                                    // (10, 20) with offset (1, 2) is placed at (11, 22) before
                                    // unit conversion.
                                    if (useDelta == true)
                                    {
                                        xpos = inst.dLocation.Xpos;
                                        ypos = inst.dLocation.Ypos;
                                        rotDelta = inst.dLocation.Rotation;
                                    }

                                    // Part number, name and a HEIGHT property in the requested
                                    // units are attached to the geometry item on each instance
                                    // pass, since geomItem is shared by all instances of this
                                    // geometry.
                                    geomItem.SetProperties(component.PartNumber, component.Name, scope, version);

                                    EDMD.Common.AddItem(ref geomItem.UserProperty, new EDMDUserSimpleProperty10(false, false,
                                        new EDMDName(scope, "HEIGHT"), ConvertUnits(component.Height, UnitsEnum.Metric, units).ToString()), "", false);

                                    
                                    // Component placement combines the instance and offset
                                    // coordinates with the adjusted rotation and the side flag,
                                    // and passes the reference designator and part data.
                                    instanceItem.ItemInstance = new EDMDItemInstance(
                                        geomItem.id,
                                        new EDMDName(scope, instanceItem.Identifier.Number),
                                        ConvertUnits(inst.Xpos + xpos, UnitsEnum.Metric, units),
                                        ConvertUnits(inst.Ypos + ypos, UnitsEnum.Metric, units),
                                        ConvertAngularUnits(rot + rotDelta, AngularUnitsEnum.Degs, angUnits),
                                        onTop,
                                        inst.RefDes,
                                        component.PartNumber,
                                        component.Name,
                                        inst.OnTop,
                                        0,
                                        scope,
                                        angUnits,
                                        version);

                                    // Series 34 needs the stratum to be set in instance property.
                                    if (component.parentobjECAD != null)
                                    {
                                        // Only parents with more than one layer get a stratum
                                        // name. It is taken from the parent layer that the
                                        // instance's location layer index selects.
                                        if (component.parentobjECAD.nLayers > 1)
                                        {
                                            instanceItem.ItemInstance.SetStratumName(
                                                component.parentobjECAD.Layers[inst.Location.layer].name,
                                                scope);
                                        }
                                    }
                                    
                                }
                            }
                        }
                    }
                }
            }
        }

        #endregion Private Member Functions
    }
}
