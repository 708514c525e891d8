/*
 * Turns one board geometry, with its optional owning component, into EDMD output: shape elements,
 * a geometry item, and one assembly item per visible instance. All of these are appended to the
 * arrays this class holds, and change records are kept in step with them. The method first works
 * out the outline offset and which instances to use. In a delta export it then reads the
 * instances' added, deleted and moved flags to decide whether to write geometry, and whether to
 * replace it with an external placeholder. Each extrusion becomes a shape element, which is
 * dispatched by geometry type to the board, component, hole, keep-in, keep-out or placement-area
 * builders. The instance loop then copies the shared assembly item, sets scope, sequence and
 * change records, and attaches a type-specific item instance.
 */
using System;
using System.ComponentModel;
using System.Xml.Serialization;
using cwUDTDEF;
using belbeLor;
using System.Runtime.CompilerServices;
using static EDMD3X.Namespaces;

namespace EDMD3X
{
    public partial class EDMDDataSetBody : EDMDBase
    {
        /// <summary>
        /// The method runs with sequence 0 for the base pass of a change set and a nonzero sequence
        /// for the next pass. brdAssyItem is passed by ref, so whichever call first reaches a
        /// visible instance creates the board assembly item, and later calls copy it. changes may
        /// be null, in which case no change record is looked up, created or filled.
        /// </summary>
        private void AddItem(
            clsBaseComponent geometry,
            clsBaseComponent component,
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
            // This starts as Baseline and is reassigned for each instance only in the
            // nonzero-sequence pass of a delta export. Each change record therefore gets the state
            // of the instance being processed at that moment.
            EDMDChange.EDMDTransactionStateEnum transactionState = EDMDChange.EDMDTransactionStateEnum.Baseline;
            EDMDStratum brd = null;
            EDMDShapeElement se = null;
            EDMDItem geometryItem = null;
            EDMDItem item = null;
            EDMDChange ch = null;
            InstanceChanged instChange = null;
            string idMat = "";
            string idMatIN = "";           
            int sidecode = 0;
            clsInstance[] instances = null;
            double rotate = 0;
            double xPos = 0;
            double yPos = 0;
            double extraRot = 0;
            // This stays true for baseline exports and nonzero sequences, so geometry is emitted
            // there. Only the sequence 0 branch of a delta export clears it.
            bool instanceFound = true;
            // This decides whether each emitted assembly item receives an ItemInstance. It is
            // cleared only in the base pass when the instances are added but neither deleted nor
            // moved.
            bool noPropertyChange = true;
            string compName = "";
            string compID = "";
            // When set, the real outline is replaced by a shape element that points at an empty
            // external geometric model.
            bool changedAllInstancesMoved = false;
            bool changedAddedOverDeleted = false;

            // AddExtrusion is called when there are no extrusions yet. The null test below still
            // guards the whole body in case the collection stays null.
            if (geometry.Shape.Extrusions == null)
            {
                geometry.Shape.AddExtrusion();
            }

            if (geometry.Shape.Extrusions != null)
            {
                // Holes keep xPos and yPos at zero, so their outlines are converted at their own
                // coordinates and their placement comes only from instance positions. All other
                // types read the offset from the shape cast to clsLocation.
                if (geometry.Type != clsBaseComponent.ComponentType.HOLE_NPTH & geometry.Type != clsBaseComponent.ComponentType.HOLE_PTH)
                {
                    xPos = ((clsLocation)geometry.Shape).Xpos;
                    yPos = ((clsLocation)geometry.Shape).Ypos;
                }
                //  we want to this for keepouts located on the external interface, so their instances carry the changes

                if ((component != null) && component.GetType() == typeof(clsKeepout) && component.nInstances == 1)
                {

                    xPos = xPos + component.Instances[0].Xpos;
                    yPos = yPos + component.Instances[0].Ypos;

                    if (useDelta)
                    {
                        xPos = xPos + component.Instances[0].dLocation.Xpos;
                        yPos = yPos + component.Instances[0].dLocation.Ypos;
                    }
                }
                //  instances are attached to the associated components
                if (component != null)
                {
                    // Instances come from the owning component when one is given, otherwise from
                    // the geometry itself. compID and compName are used later to build any missing
                    // instance IDs.
                    instances = component.Instances;
                    compID = component.ID;
                    compName = component.Name;

                    if (compName == "")
                    {
                        // An unnamed component falls back to its part number. An empty part number
                        // would leave compName empty too.
                        compName = component.PartNumber;
                    }
                }
                else
                {
                    instances = geometry.Instances;
                    compName = geometry.Name;
                    compID = geometry.ID;
                }

                if (!baseLine)
                {
                    // GetChangeType reduces the instances to added, deleted and moved flags. These
                    // flags decide below whether geometry is written at all and whether the
                    // placeholder replaces it.
                    instChange = GetChangeType(instances);

                    if (sequence == 0)
                    {
                        //  delete changes are done here
                        instanceFound = false;

                        // Instances that are only added turn off instance placement here, so their
                        // base-pass items are written without an ItemInstance.
                        if ((instChange.IsAdded) && !instChange.IsDeleted & (!instChange.IsMoved))
                        {
                            noPropertyChange = false;
                        }

                        // For schema V3.2, moved instances set the placeholder flag. For other
                        // versions, deleted instances end the method before any item or change
                        // record is written.
                        if ((instChange.IsMoved) && (version == EDMDSchemaVersion.V32))
                        {
                            changedAllInstancesMoved = true;
                        }
                        else if ((instChange.IsDeleted) && (version != EDMDSchemaVersion.V32))
                        {
                            return;
                        }
                    }
                    else if ((version == EDMDSchemaVersion.V32) && instChange.IsDeleted & !instChange.IsAdded & !instChange.IsMoved)
                    {
                        changedAllInstancesMoved = true;
                    }
                }

                // Geometry is skipped entirely in the base pass of a delta export, where
                // instanceFound was cleared. In that case only the instance loop below runs.
                if (instanceFound)
                {
                    // Each extrusion yields one shape element. The break at the end of the loop
                    // body stops after the first extrusion for every category except BOARD.
                    foreach (clsExtrusion iExtrusion in geometry.Shape.Extrusions)
                    {
                        if (changedAllInstancesMoved)
                        {
                            // The placeholder is a chain of three objects linked by id: an empty
                            // external source, an external geometric model that references it, and
                            // a feature shape element that references the model. Each one is
                            // appended to its own array.
                            var extSource4 = new EDMDExternalSource4("EXTERNALSOURCE", "", "", null);
                            EDMD.Common.AddItem(ref ExternalSource5, extSource4, "EXTERNALSOURCE", true);
                            var extGeometricModel = new EDMDExternalGeometricModel("EXTERNALGEOMETRY", "ExternalGeometricModel", extSource4.id);
                            EDMD.Common.AddItem(ref ExternalGeometricModels, extGeometricModel, "EXTERNALGEOMETRY", true);
                            se = new EDMDShapeElement(prefix + "SHAPE", "FeatureShapeElement", extGeometricModel.id);
                            EDMD.Common.AddItem(ref ShapeElement, se, "SHAPE", true);
                        }
                        else
                        {
                            // The extrusion is converted with the offset computed above. The
                            // changedAddedOverDeleted out flag it sets is not read later in this
                            // method.
                            se = UDTExtrusionToShape(iExtrusion, units, angUnits, xPos, yPos, prefix,  useCompositeCurves, true, GetInstanceType(geometry), out changedAddedOverDeleted, 0, 0);
                            if (se == null)
                            {
                                //  should never fire                            
                                var extSource4 = new EDMDExternalSource4("EXTERNALSOURCE", "", "", null);
                                // This builds the same external placeholder chain as above, used
                                // when conversion returns no shape, so se is never null at the
                                // switch below.
                                EDMD.Common.AddItem(ref ExternalSource5, extSource4, "EXTERNALSOURCE", true);
                                var extGeometricModel = new EDMDExternalGeometricModel("EXTERNALGEOMETRY", "ExternalGeometricModel", extSource4.id);
                                EDMD.Common.AddItem(ref ExternalGeometricModels, extGeometricModel, "EXTERNALGEOMETRY", true);
                                se = new EDMDShapeElement(prefix + "SHAPE", "FeatureShapeElement", extGeometricModel.id);
                                EDMD.Common.AddItem(ref ShapeElement, se, "SHAPE", true);
                            }
                        }
                        //get valid ECAD board, components outlines, holes and keepouts
                        switch (geometry.Type)
                        {
                            // brd is local, so it only persists across the extrusions of this one
                            // call. The first board extrusion creates the stratum through
                            // AddBoard, and later ones go to the else branch.
                            case clsBaseComponent.ComponentType.BOARD:
                                if (brd == null)
                                {
                                    brd = AddBoard(iExtrusion, se.id);
                                }
                                else
                                {
                                    // Later board extrusions are flagged Inverted and attached to
                                    // the stratum from the first extrusion. This happens only if
                                    // no stratum in Stratum5 already lists the shape id, which
                                    // keeps the id from appearing twice.
                                    se.Inverted = true;
                                    bool shapeerIdFound = false;
                                    for (int h = 0; h < Stratum5.GetLength(0); h++)
                                    {
                                        for (int g = 0; g < Stratum5[h].ShapeElement.GetLength(0); g++)
                                        {
                                            if (Stratum5[h].ShapeElement[g] == se.id)
                                            {
                                                shapeerIdFound |= true;
                                                break;
                                            }
                                        }
                                        if (shapeerIdFound)
                                            break;
                                    }
                                    if (!shapeerIdFound)
                                        brd.AddShapeId(se.id);
                                }
                                
                                // idMat carries the id of the created object into the geometry
                                // item below. idMatIN names the category that drives the item
                                // description, the transaction type and the instance switch later
                                // on.
                                idMat = brd.id;
                                idMatIN = "BOARD";
                                break;
                            case clsBaseComponent.ComponentType.COMPONENT_PCB:
                                idMat = AddComponent(geometry, se.id);
                                idMatIN = "COMPONENT";
                                break;
                            case clsBaseComponent.ComponentType.COMPONENT_CAVITYPCB:
                                idMat = AddComponent(geometry, se.id);
                                idMatIN = "COMPONENT";
                                break;
                            // CutOut falls through to HOLE_NPTH, so cutouts are written as holes.
                            // PTH holes and pads go through AddHole as well.
                            case clsBaseComponent.ComponentType.CutOut:
                            case clsBaseComponent.ComponentType.HOLE_NPTH:
                                idMat = AddHole(geometry, se.id);
                                idMatIN = "HOLE";
                                break;
                            case clsBaseComponent.ComponentType.HOLE_PTH:
                                idMat = AddHole(geometry, se.id);
                                idMatIN = "HOLE";
                                break;
                            case clsBaseComponent.ComponentType.PAD:
                                idMat = AddHole(geometry, se.id);
                                idMatIN = "HOLE";
                                break;
                            // Both interface keepout and keep-in types go through AddKeepIn, and
                            // the remaining keepout types through AddKeepOut. All of them report
                            // the KEEPOUT category.
                            case clsBaseComponent.ComponentType.KEEPOUT_BOARD_INTERFACE:
                                idMat = AddKeepIn(geometry, se.id);
                                idMatIN = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.KEEPOUT_BOARD_INTERFACE_KEEPIN:
                                idMat = AddKeepIn(geometry, se.id);
                                idMatIN = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.KEEPOUT_BOARD_INTERFACE_KEEPOUT:
                                idMat = AddKeepOut(geometry, se.id);
                                idMatIN = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.KEEPOUT_ALLNOCOMP:
                                idMat = AddKeepOut(geometry, se.id);
                                idMatIN = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.KEEPOUT_ALLNOVIAS:
                                idMat = AddKeepOut(geometry, se.id);
                                idMatIN = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.KEEPOUT_ALLTYPES:
                                idMat = AddKeepOut(geometry, se.id);
                                idMatIN = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.KEEPOUT_COMPONENTPLACEMENT:
                                idMat = AddKeepOut(geometry, se.id);
                                idMatIN = "KEEPOUT";                                
                                break;
                            case clsBaseComponent.ComponentType.KEEPOUT_COMPONENTPLACEMENT_KEEPOUT:
                                idMat = AddKeepOut(geometry, se.id);
                                idMatIN = "KEEPOUT";                                
                                break;
                            case clsBaseComponent.ComponentType.PLACEMENT_AREA:
                                // idMat is not set here, so it stays empty for placement areas.
                                // The item below refers to the shape id directly instead.
                                AddPlacementGroupArea(geometry, se.id);
                                idMatIN = "PlacementGroupArea";                                
                                break;
                        }

                        // Placement areas get a complete item of their own with an identity
                        // transformation (unit matrix, zero translation) and a SIDE property of
                        // TOP. Their shape therefore stays at the coordinates it was converted
                        // with.
                        if (clsBaseComponent.ComponentType.PLACEMENT_AREA == geometry.Type)
                        {
                            var item5 = new EDMDItem5();
                            // The id is built from the current length of Item5. For example, with
                            // seven items already present the id is ITEM7.
                            item5.id = ("ITEM" + Item5.Length.ToString());
                            if (clsBaseComponent.ComponentType.PLACEMENT_AREA == geometry.Type)
                            {
                                item5.Name =  "PlacementGroupArea" + "_" + geometry.Name;
                                item5.Description = "Placement Group Area Geometry";
                            }
                            item5.ItemType = "single";
                            item5.Shape = se.id;                       
                            item5.Identifier = new EDMDIdentifier();
                            item5.Identifier.SystemScope = scope;
                            item5.Identifier.Number = geometry.Name;                  
                            item5.Identifier.Version = 1;
                            item5.Identifier.Revision = 0;
                            item5.Identifier.Sequence = sequence;
                            item5.ItemInstance = new EDMDItemInstance5();
                            item5.ItemInstance.InstanceName = new EDMDName();
                            item5.ItemInstance.InstanceName.SystemScope = scope;
                            // The instance name joins a fixed tag, the geometry name and the
                            // current local time, in month/day/year hours:minutes:seconds form.
                            item5.ItemInstance.InstanceName.ObjectName = "SW" + "::" + geometry.Name + "::" + DateTime.Now.ToString("MM/dd/yy HH:mm:ss");
                            EDMD.Common.AddItem(ref item5.ItemInstance.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "SIDE"), "TOP"), "", false);
                            item5.ItemInstance.Transformation = new EDMDTransformation();
                            item5.ItemInstance.Transformation.TransformationType = "d3";
                            item5.ItemInstance.Transformation.dx = new EDMDLengthProperty();
                            item5.ItemInstance.Transformation.dx.Value = "0";
                            item5.ItemInstance.Transformation.dy = new EDMDLengthProperty();
                            item5.ItemInstance.Transformation.dy.Value = "0";
                            item5.ItemInstance.Transformation.dz = new EDMDLengthProperty();
                            item5.ItemInstance.Transformation.dz.Value = "0";
                            item5.ItemInstance.Transformation.xx = "1";
                            item5.ItemInstance.Transformation.xy = "0";
                            item5.ItemInstance.Transformation.xz = "0";
                            item5.ItemInstance.Transformation.yx = "0";
                            item5.ItemInstance.Transformation.yy = "1";
                            item5.ItemInstance.Transformation.yz = "0";
                            item5.ItemInstance.Transformation.zx = "0";
                            item5.ItemInstance.Transformation.zy = "0";
                            item5.ItemInstance.Transformation.zz = "1";
                            EDMD.Common.AddItem(ref Item5, item5, prefix + "ITEM", true);
                        }
                        else
                        {
                            // Every other type gets a single PCB geometry item with identifier
                            // number RBGEOM that points at idMat, with a description chosen from
                            // the geometry type. This geometryItem's id is what the instance
                            // switch below links each item instance to.
                            geometryItem = new EDMDItem(prefix + "ITEM", 
                                "PCB", 
                                GetItemDescription(geometry.Type, "GEOMETRY"),
                                "single",
                                new EDMDIdentifier(scope, "RBGEOM", 1, 0, sequence),
                                idMat ,
                                baseLine);

                            EDMD.Common.AddItem(ref Item5, geometryItem, prefix + "ITEM", true);
                        }

                        //only the board collects all of its extrusions
                        if (idMatIN != "BOARD")
                        {
                            // Leaving the loop here means non-board geometries use only their
                            // first extrusion.
                            break;
                        }
                    }
                }

                if (instances != null)
                {
                    // Each instance that is not filtered out raises noInstances, a counter kept on
                    // the class rather than in this method. Generated IDs are therefore numbered
                    // across all calls, not per component.
                    foreach (clsInstance iInstance in instances)
                    {
                        if (!iInstance.IsFilteredOut())
                        {
                            noInstances++;

                            // Board instances, and the first instance seen when no assembly item
                            // exists yet, use brdAssyItem itself. The assembly item is created
                            // once, with type assembly and bi.ToString() as its identifier number.
                            if ((brdAssyItem == null) || (idMatIN == "BOARD"))
                            {
                                if (brdAssyItem == null)
                                {
                                    brdAssyItem = new EDMDItem("ITEM", "PCB", "BOARD ASSEMBLY", "assembly", new EDMDIdentifier(scope, bi.ToString(), 1, 0, sequence), "", baseLine);
                                }
                                item = brdAssyItem;
                            }
                            else
                            {
                                // Instances without an ID get one from the component ID, or from
                                // the name when the ID is empty. For example, compID C1 with
                                // noInstances at 3 gives C1::3.
                                if (string.IsNullOrEmpty(iInstance.ID))
                                {
                                    if (compID != "")
                                    {
                                        iInstance.ID = compID + "::" + noInstances.ToString();
                                    }
                                    else
                                    {
                                        iInstance.ID = compName + "::" + noInstances.ToString();
                                    }
                                }

                                // Every other instance works on its own copy of the assembly item
                                // keyed by its ID. The system scope follows the instance owner,
                                // but a baseline export overrides it with MCADSYSTEM.
                                item = brdAssyItem.Copy(iInstance.ID);

                                if (iInstance.Owner == clsInstance.InstanceOwner.ECAD)
                                {
                                    item.Identifier.SystemScope = "ECADSYSTEM";
                                }
                                else if (clsInstance.InstanceOwner.MCAD == iInstance.Owner)
                                {
                                    item.Identifier.SystemScope = "MCADSYSTEM";
                                }
                                else
                                {
                                    item.Identifier.SystemScope = "COMMON";
                                }

                                if (baseLine)
                                {
                                    item.Identifier.SystemScope = "MCADSYSTEM";
                                }

                                // Only moved instances swap the sequence between the two passes.
                                // All other instances take the sequence of the current pass.
                                if (iInstance.Changed == clsInstance.InstanceChanged.IcMoved)
                                {
                                    if (sequence == 0)
                                    {
                                        //changed instances have the old geometry in base
                                        item.Identifier.Sequence = 1;
                                    }
                                    else
                                    {
                                        //changed instances have the new geometry in next
                                        item.Identifier.Sequence = 0;
                                    }
                                }
                                else
                                {
                                    item.Identifier.Sequence = sequence;
                                }
                            }

                            // Accept or reject status is applied only in the nonzero-sequence pass
                            // of a delta export. There, an Accepted instance yields Accept, a
                            // Rejected one yields Reject, and anything else yields Baseline.
                            if (!baseLine && sequence != 0)
                            {
                                item.SetAccept(iInstance.Status, revStatus);

                                if (iInstance.Status == clsInstance.RevisionStatus.Accepted)
                                {
                                    transactionState = EDMDChange.EDMDTransactionStateEnum.Accept;
                                }
                                else if (iInstance.Status == clsInstance.RevisionStatus.Rejected)
                                {
                                    transactionState = EDMDChange.EDMDTransactionStateEnum.Reject;
                                }
                                else
                                {
                                    transactionState = EDMDChange.EDMDTransactionStateEnum.Baseline;
                                }
                            }

                            if (changes != null)
                            {
                                // The change record is looked up by the item identifier and
                                // created when absent, so identifiers seen again reuse one record.
                                // GetFirstChange returns the entry that is filled in below.
                                ch = changes.FindChangeByIdentifier(item.Identifier);
                                if (ch == null)
                                {
                                    ch = changes.AddChange("", UDTOwnerToString(iInstance.Owner), item.Identifier).GetFirstChange();
                                }
                            }

                            if (ch != null)
                            {
                                // The base pass records the identifier as the predecessor. The
                                // next pass records it as the new item, and a moved instance also
                                // names its old instance as deleted.
                                if (sequence == 0)
                                {
                                    //added instances get a predecessor only for EDMD V3.2
                                    if ((iInstance.Changed != clsInstance.InstanceChanged.ICAdded) | (version == EDMDSchemaVersion.V32))
                                    {
                                        ch.PredecessorItem = item.Identifier.ToPredecessorItem();
                                    }
                                }
                                else
                                {
                                    ch.NewItem = item.Identifier.ToNewItem();

                                    if (iInstance.Changed == clsInstance.InstanceChanged.IcMoved)
                                    {
                                        ch.DeletedInstanceName = item.Identifier.ToDeletedInstanceName();
                                    }
                                }

                                // The properties are set from the transaction id found for the
                                // instance's assembly id, the owner string, a fixed tool name, the
                                // transaction type derived from idMatIN, the transaction state
                                // worked out above, and the history records kept for the same
                                // assembly id.
                                ch.SetProperties(
                                GetTransactionIdByEDMAssyId(iInstance),
                                UDTOwnerToString(iInstance.Owner),
                                "SolidWorks",
                                "",
                                "",
                                EDMDChange.EDMDTransactionType.FromGeometryType(idMatIN),
                                transactionState,
                                GetHistoryRecordsFromChangesById(iInstance.EDMDAssemblyID)
                                );
                            }

                            // The item is appended with its change record already set up. Its
                            // ItemInstance, if any, is attached afterwards on the same object.
                            EDMD.Common.AddItem(ref Item5, item, "ITEM", true);

                            if (noPropertyChange)
                            {
                                // Only the HOLE, KEEPOUT, BOARD and COMPONENT categories get an
                                // ItemInstance, and placement areas get none here. Positions are
                                // stored in metric units and degrees and converted to the export
                                // units.
                                switch (idMatIN)
                                {
                                    case "HOLE":                                            
                                        // A hole instance takes its position and rotation from the
                                        // instance, and the geometry name and ID from the hole.
                                        item.ItemInstance = new EDMDItemInstance(
                                        geometryItem.id,
                                        new EDMDName(scope, item.Identifier.Number),
                                        ConvertUnits(iInstance.Xpos, UnitsEnum.Metric, units),
                                        ConvertUnits(iInstance.Ypos, UnitsEnum.Metric, units),
                                        ConvertAngularUnits(iInstance.Rotation, AngularUnitsEnum.Degs, angUnits),
                                        scope,
                                        geometry.Name,                                            
                                        geometry.ID,
                                        version,
                                        angUnits
                                        );

                                        //add here custom name
                                        var uPropCustomName = new EDMDUserSimpleProperty10();
                                        // A CustomName user property, read from the geometry cast
                                        // to clsHole, is appended as the last element of the
                                        // instance's UserProperty array. The array grows by one,
                                        // or is created with length 1 when it is null.
                                        uPropCustomName.IsChanged = false;
                                        uPropCustomName.IsNew = false;
                                        uPropCustomName.Key.SystemScope = "MCADSYSTEM";
                                        uPropCustomName.Key.ObjectName = "CustomName";
                                        uPropCustomName.Value = ((cwUDTDEF.clsHole)geometry).customName;                                                

                                        if (item.ItemInstance.UserProperty == null)
                                        {
                                            Array.Resize(ref item.ItemInstance.UserProperty, 1);
                                        }
                                        else
                                        {
                                            Array.Resize(ref item.ItemInstance.UserProperty, item.ItemInstance.UserProperty.Length + 1);
                                        }
                                        item.ItemInstance.UserProperty[item.ItemInstance.UserProperty.Length - 1] = uPropCustomName;                                           

                                        if (idMatIN == "BACKDRILL" || idMatIN == "HOLE")
                                        {
                                            // Pads skip AssociatedPart, while every other hole
                                            // type copies it from the geometry.
                                            if (geometry.Type != clsBaseComponent.ComponentType.PAD)
                                            {
                                                item.ItemInstance.AssociatedPart = ((cwUDTDEF.clsHole)geometry).AssociatedPart;
                                            }
                                        }
                                        break;
                                    case "KEEPOUT":
                                        // The component argument is cast to clsKeepout. The
                                        // keepout instance carries the instance type, the
                                        // converted height and the routing layers in upper case,
                                        // but no position; single-instance keepouts already had
                                        // their position folded into the outline.
                                        clsKeepout _component = (clsKeepout)component;

                                        item.ItemInstance = new EDMDItemInstance(
                                        geometryItem.id,
                                        new EDMDName(scope, item.Identifier.Number),
                                        GetInstanceType(geometry.Type),
                                        ConvertUnits(geometry.Height, UnitsEnum.Metric, units),                                          
                                        scope,                                            
                                        _component.RoutingLayersAsString().ToUpper()
                                        );
                                        break;

                                    case "BOARD":
                                        // The board instance is built from the converted board
                                        // height, the board info, the geometry item id and the
                                        // schema version.
                                        item.ItemInstance = EDMDItemInstance.GetDefaultBoardInstance(
                                            ConvertUnits(geometry.Height, UnitsEnum.Metric, units),
                                            bi,
                                            geometryItem.id,
                                            scope,
                                            version
                                            );
                                        break;

                                    case "COMPONENT":
                                        // Top-side parts keep their rotation with side code 0.
                                        // Bottom parts get side code 1 and are only re-rotated
                                        // when rotateBottomComponents is set.
                                        rotate = iInstance.Rotation;

                                        if (iInstance.OnTop)
                                        {
                                            sidecode = 0;
                                        }
                                        else
                                        {
                                            //bottom side rotation is adjusted only if EDMDMain.rotateBottomComponents is set:
                                            //EDMD v3.2 mirrors it, other versions turn it by 180 degrees
                                            sidecode = 1;
                                            if (EDMDMain.rotateBottomComponents)
                                            {
                                                if (EDMDMain.Version == EDMDSchemaVersion.V32)
                                                {
                                                    // V3.2 negates the angle, so 30 becomes -30.
                                                    rotate = -iInstance.Rotation;
                                                }
                                                else
                                                {
                                                    // Other versions shift the angle by 180 degrees. For
                                                    // example, an absolute rotation of 30 becomes 210,
                                                    // and 200 becomes 20.
                                                    rotate = EDMDTransformation.GetAbsRotation(rotate, AngularUnitsEnum.Degs);
                                                    if (rotate >= 180)
                                                    {
                                                        rotate = rotate - 180;
                                                    }
                                                    else
                                                    {
                                                        rotate = rotate + 180;
                                                    }
                                                }
                                            }
                                        }

                                        // With useDelta set, xPos, yPos and extraRot are replaced
                                        // by the instance delta. Without it they keep the outline
                                        // offset from above, which is then added to each instance
                                        // position; for example, an instance at x 10 with an
                                        // offset of 2 is placed at 12.
                                        if (useDelta)
                                        {
                                            xPos = iInstance.dLocation.Xpos;
                                            yPos = iInstance.dLocation.Ypos;
                                            extraRot = iInstance.dLocation.Rotation;
                                        }

                                        // The part number, the name and a HEIGHT user property are
                                        // set on the geometry item each time a component instance
                                        // is processed.
                                        geometryItem.SetProperties(component.PartNumber, component.Name, scope, version);
                                        EDMD.Common.AddItem(ref geometryItem.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "HEIGHT"), ConvertUnits(component.Height, UnitsEnum.Metric, units).ToString()), "", false);

                                        // The component instance combines the adjusted position
                                        // and rotation, the side code, the reference designator,
                                        // the part data and the top-side flag.
                                        item.ItemInstance = new EDMDItemInstance(
                                            geometryItem.id,
                                            new EDMDName(scope, item.Identifier.Number),
                                            ConvertUnits(iInstance.Xpos + xPos, UnitsEnum.Metric, units),
                                            ConvertUnits(iInstance.Ypos + yPos, UnitsEnum.Metric, units),
                                            ConvertAngularUnits(rotate + extraRot, AngularUnitsEnum.Degs, angUnits),
                                            sidecode,
                                            iInstance.RefDes,
                                            component.PartNumber,
                                            component.Name,
                                            iInstance.OnTop,
                                            0,
                                            scope,
                                            angUnits,
                                            version
                                            );

                                        // A stratum name is set only when the parent ECAD object
                                        // has more than one layer. The instance's layer index
                                        // selects which layer name is used.
                                        if (component.parentobjECAD != null && component.parentobjECAD.nLayers > 1)
                                        {
                                            item.ItemInstance.SetStratumName(component.parentobjECAD.Layers[iInstance.Location.layer].name, scope);
                                        }
                                        break;
                                }
                            }
                        }
                    }
                }
            }
        }
    }
}
