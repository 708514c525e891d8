/*
 * Turns one ECAD geometry record, optionally with its owning component, into EDMD data-set
 * entries: shape elements, strata or design features, a geometry item, assembly items for each
 * instance, and change records. AddItem_New first fixes the placement offset and the instance
 * list, then decides from the baseline flag, the sequence and the instance change flags whether
 * geometry and item instances are written. It builds shapes from extrusions or from external-model
 * placeholders and registers a design feature by geometry type. It then walks the instances to
 * build or copy assembly items, set their scope and sequence, link change records and attach item
 * instances. The class arrays Item5, Stratum5, ShapeElement, ExternalSource5 and
 * ExternalGeometricModels collect the output, while the board assembly item and the layer array
 * are shared with the caller through ref parameters.
 */
namespace EDMD3X
{
	using System.Xml.Serialization;
	using System;
	using System.ComponentModel;
	using System.Windows.Forms;using System.Collections.Specialized;using System.Collections.Generic;using System.Linq;

	public partial class EDMDDataSetBody : EDMDBase
	{
        /// <summary>
        /// Adds the EDMD entries for one geometry record. When component is given, it supplies the
        /// instance list, group ID and name in place of geometry's own. The Component, Package and
        /// MechanicalComponent paths cast it to clsComponent and also read objArgInst and
        /// itemNumber, so those must be supplied for them. brdAssyItem is created on first need and
        /// handed back for later calls, and objLayers may be replaced by AddBoardLayers. A sequence
        /// of 0 is the pass that fills PredecessorItem on change records; later sequences fill
        /// NewItem.
        /// </summary>
        private void AddItem_New(cwUDTDEF.clsBaseComponent geometry, cwUDTDEF.clsBaseComponent component, ref EDMDItem brdAssyItem,
                                 UnitsEnum units, AngularUnitsEnum angUnits, bool baseLine, string scope, string prefix,
                                 EDMDMain.EDMDBoardInfo bi, int sequence, bool useDelta, ref EDMDChanges changes, ref cwUDTDEF.clsLayer[] objLayers,
                                 int itemNumber = -1, cwUDTDEF.clsInstance objArgInst = null)
        {
            // Starts as Baseline. It is only switched to Accept or Reject in non-baseline passes
            // with a non-zero sequence, and it stays Baseline whenever that step is skipped.
            EDMDChange.EDMDTransactionStateEnum transacionState = new EDMDChange.EDMDTransactionStateEnum();
            transacionState = EDMDChange.EDMDTransactionStateEnum.Baseline;

            // Holds the board stratum built from the first Board_Fill extrusion, so the following
            // extrusions add their shape IDs to it instead of creating new strata.
            EDMDStratum stratum = null;

            EDMDShapeElement shape = null;
            // The geometry item. Its id is what the item instances built later point at, so it is
            // read after the extrusion loop has ended.
            EDMDItem item = null;
            EDMDItem asyItem = null;
            EDMDChange change = null;
            EDMDDataSetBody.InstanceChanged chgType = null;


            // designId and designType carry the design feature created in the extrusion loop into
            // the instance loop. designType (BOARD, HOLE, KEEPOUT, COMPONENT or
            // PlacementGroupArea) selects the item-instance form, and it stays empty for geometry
            // types that have no case in the switch.
            string designId = "";
            string designType = "";
            // isPartDef is 0 for top-side components and 1 for bottom-side ones. compRotation, the
            // location offsets and dLocationRotation feed the item-instance placement and keep
            // their values across instances and into the final component block.
            int isPartDef = 0;
            cwUDTDEF.clsInstance[] pInstances = null;
            Double compRotation = 0;
            double locationXpos = 0;
            double locationYpos = 0;
            double dLocationRotation = 0;

            // Output switches: printGeometry controls shapes, strata and the geometry item, and
            // printAssembly controls the item instances. isSemaphoreAllLayers makes every
            // extrusion use an external-model placeholder shape instead of its real outline.
            bool printGeometry = true;
            bool printAssembly = true;
            string groupId = "";
            string groupInstanceName = "";
            bool isSemaphoreAllLayers = false;

            // A geometry with no extrusions gets one from AddExtrusion, so the shape loop below
            // has something to convert. The following null test only fails if that call left the
            // list null.
            if (geometry.Shape.Extrusions == null)
            {
                geometry.Shape.AddExtrusion();
            }

            if (geometry.Shape.Extrusions != null)
            {
                // Plated and non-plated through holes keep a zero offset. Every other type takes
                // the X and Y of its shape, read through the clsLocation cast. This offset is
                // passed to UDTExtrusionToShape and added to component instance positions.
                if (geometry.Type != cwUDTDEF.clsBaseComponent.ComponentType.NonPlateThroughHole &&
                    geometry.Type != cwUDTDEF.clsBaseComponent.ComponentType.PlatedThroughHole)
                {
                    locationXpos = ((cwUDTDEF.clsLocation)geometry.Shape).Xpos;
                    locationYpos = ((cwUDTDEF.clsLocation)geometry.Shape).Ypos;
                }

                if (component != null)
                {
                    // A keepout with exactly one instance folds that instance's position into the
                    // offset, plus its delta when useDelta is set. For example, a shape at (5, 2),
                    // an instance at (10, 0) and a delta of (1, 1) give an offset of (16, 3).
                    if (component.GetType() == typeof(cwUDTDEF.clsKeepout) && component.nInstances == 1)
                    {
                        // The sgl has the correct coordinates for this type of keepout but added them here just in case
                        locationXpos += component.Instances[0].Xpos;
                        locationYpos += component.Instances[0].Ypos;

                        if (useDelta)
                        {
                            locationXpos += component.Instances[0].dLocation.Xpos;
                            locationYpos += component.Instances[0].dLocation.Ypos;
                        }
                    }
                }

                // The instances, and the names used to build generated instance IDs, come from the
                // component when there is one, otherwise from the geometry itself. A component
                // without a name falls back to its part number.
                if (component != null)
                {
                    pInstances = component.Instances;
                    groupId = component.ID;
                    groupInstanceName = component.Name;
                    if (groupInstanceName == "")
                        groupInstanceName = component.PartNumber;
                }
                else
                {
                    pInstances = geometry.Instances;
                    groupInstanceName = geometry.Name;
                    groupId = geometry.ID;
                }

                // In delta output the instance change flags decide what is written. With sequence
                // 0 no geometry is printed and added-only objects get no item instances either.
                // Moved objects under schema X_2_1 get placeholder shapes, and deleted objects
                // under other schema versions are skipped entirely. For example, an object that is
                // both moved and deleted under a non-X_2_1 schema fails the first test and returns
                // at the second.
                if (!baseLine)
                {
                    chgType = GetChangeType(pInstances);
                    if (sequence == 0)
                    {
                        printGeometry = false;
                        if (chgType.IsAdded && !chgType.IsDeleted && !chgType.IsMoved) { printAssembly = false; }
                        if (chgType.IsMoved && version == Namespaces.EDMDSchemaVersion.X_2_1)
                        {
                            isSemaphoreAllLayers = true;
                        } else if (chgType.IsDeleted && version != Namespaces.EDMDSchemaVersion.X_2_1)
                        {
                            return;
                        }
                    } else
                    {
                        // In later sequences, placeholder shapes are used only for an object that
                        // is purely deleted and only under schema X_2_1.
                        if (chgType.IsDeleted && !chgType.IsAdded && !chgType.IsMoved && version == Namespaces.EDMDSchemaVersion.X_2_1)
                        {
                            isSemaphoreAllLayers = true;
                        }
                    }
                }

                if (printGeometry)
                {
                    //Por cada layer se crea un extrusion region con el mismo id.
                    List<cwUDTDEF.clsExtrusion> ExtrusionsLowerZ = new List<cwUDTDEF.clsExtrusion>();
                    // For Board_Fill, only the extrusions at the lowest zMin, within 0.001, become
                    // shapes, while the full list goes to AddBoardLayers along with that count.
                    // For example, zMin values of 0, 0.0005 and 0.2 in that order keep the first
                    // two and pass a count of 2. The tolerance is measured against the lowest
                    // value seen so far, so a lower value met later clears the earlier picks.
                    if (cwUDTDEF.clsBaseComponent.ComponentType.Board_Fill == geometry.Type)
                    {
                        double tolerance = 0.001;
                        double minZvalue = 1000;
                        foreach (var extr in geometry.Shape.Extrusions)
                        {
                            if (extr.zMin < minZvalue)
                            {
                                minZvalue = extr.zMin;
                                ExtrusionsLowerZ.Clear();
                                ExtrusionsLowerZ.Add(extr);
                            } else if (Math.Abs(extr.zMin - minZvalue) < tolerance)
                            {
                                ExtrusionsLowerZ.Add(extr);
                            }
                        }

                        AddBoardLayers(geometry.Shape.Extrusions, units, baseLine, ExtrusionsLowerZ.Count, ref objLayers);
                    } else
                    {
                        // Other geometry types use all of their extrusions, although the loop
                        // below stops after the first one for anything that is not the board.
                        foreach (var extr in geometry.Shape.Extrusions)
                        {
                            ExtrusionsLowerZ.Add(extr); //only copy reference
                        }
                    }

                    cwUDTDEF.clsExtrusion[] arrayExtrusions = ExtrusionsLowerZ.ToArray();

                    // validUUIDs lets only the first pass create the geometry item for Board_Fill.
                    // It is cleared once an item is added, and other types leave the loop after
                    // one pass anyway.
                    bool validUUIDs = true;
                    for (int k = 0; k < arrayExtrusions.Length; k++)
                    {
                        // The placeholder chains three entries by id: an external source, an
                        // external geometric model that names that source, and a feature shape
                        // element that names the model. The same chain is built below when no real
                        // shape can be made.
                        if (isSemaphoreAllLayers)
                        {
                            var externalSource = new EDMDExternalSource4("EXTERNALSOURCE", "", "", null);
                            EDMD.Common.AddItem<EDMDExternalSource>(ref ExternalSource5, externalSource, "EXTERNALSOURCE", true);
                            var externalGeometricModel = new EDMDExternalGeometricModel("EXTERNALGEOMETRY", "ExternalGeometricModel", externalSource.id);

                            EDMD.Common.AddItem<EDMDExternalGeometricModel>(ref ExternalGeometricModels, externalGeometricModel, "EXTERNALGEOMETRY", true);
                            shape = new EDMDShapeElement(prefix + "SHAPE", "FeatureShapeElement", externalGeometricModel.id);
                            EDMD.Common.AddItem<EDMDShapeElement>(ref ShapeElement, shape, "SHAPE", true);
                        } else
                        {
                            bool IsUUIDTransformationNotValid = false;
                            // In the new project mode, the z range handed to UDTExtrusionToShape
                            // depends on the type. The board uses the whole layer stack, from the
                            // first layer's lower bound to the last layer's upper bound, so the
                            // parent's Layers must have at least one entry here.
                            if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project && cwUDTDEF.clsBaseComponent.ComponentType.Board_Fill == geometry.Type) //In BoardLayers this logic is already considered
                            {
                                double layerZmin = geometry.parentobjECAD.Layers[0].lowerBound;
                                double layerZmax = geometry.parentobjECAD.Layers[geometry.parentobjECAD.Layers.Length - 1].upperBound;

                                shape = UDTExtrusionToShape(arrayExtrusions[k], units, angUnits, locationXpos, locationYpos, prefix, useCompositeCurves, true, GetInstanceType(geometry), out IsUUIDTransformationNotValid, layerZmin, layerZmax);
                            } else
                            {
                                // Components and packages take the z range of their first
                                // Conductor extrusion, or 0 to 0 when they have none.
                                if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project && (cwUDTDEF.clsBaseComponent.ComponentType.Component == geometry.Type || cwUDTDEF.clsBaseComponent.ComponentType.Package == geometry.Type))
                                {
                                    double zmin, zmax;
                                    zmin = zmax = 0;
                                    for (int i = 0; i < geometry.Shape.nExtrusions; i++)
                                    {
                                        if (geometry.Shape.Extrusions[i].ExtrudeType == cwUDTDEF.clsExtrusion.enmExtrudeType.Conductor)
                                        {
                                            zmin = geometry.Shape.Extrusions[i].zMin;
                                            zmax = geometry.Shape.Extrusions[i].zMax;
                                            break;
                                        }
                                    }

                                    shape = UDTExtrusionToShape(arrayExtrusions[k], units, angUnits, locationXpos, locationYpos, prefix, useCompositeCurves, true, GetInstanceType(geometry), out IsUUIDTransformationNotValid,
                                                                zmin, zmax);

                                } else if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project && cwUDTDEF.clsBaseComponent.ComponentType.PlacementGroupArea == geometry.Type)
                                {
                                    // A placement group area keeps the z range of the extrusion
                                    // being converted.
                                    shape = UDTExtrusionToShape(arrayExtrusions[k], units, angUnits, locationXpos, locationYpos, prefix, useCompositeCurves, true, GetInstanceType(geometry), out IsUUIDTransformationNotValid,
                                                                arrayExtrusions[k].zMin, arrayExtrusions[k].zMax);
                                } else
                                {
                                    // Outside the new project mode, and for all other types, no z
                                    // range is passed.
                                    shape = UDTExtrusionToShape(arrayExtrusions[k], units, angUnits, locationXpos, locationYpos, prefix, useCompositeCurves, true, GetInstanceType(geometry), out IsUUIDTransformationNotValid);
                                }
                            }

                            // When the outline could not be converted to a shape, the same
                            // external-model placeholder chain stands in, so the design feature
                            // below still has a shape id to refer to.
                            if (shape == null)
                            {
                                var externalSource = new EDMDExternalSource4("EXTERNALSOURCE", "", "", null);
                                EDMD.Common.AddItem<EDMDExternalSource>(ref ExternalSource5, externalSource, "EXTERNALSOURCE", true);
                                var externalGeometricModel = new EDMDExternalGeometricModel("EXTERNALGEOMETRY", "ExternalGeometricModel", externalSource.id);

                                EDMD.Common.AddItem<EDMDExternalGeometricModel>(ref ExternalGeometricModels, externalGeometricModel, "EXTERNALGEOMETRY", true);
                                shape = new EDMDShapeElement(prefix + "SHAPE", "FeatureShapeElement", externalGeometricModel.id);
                                EDMD.Common.AddItem<EDMDShapeElement>(ref ShapeElement, shape, "SHAPE", true);
                            }
                        }

                        // Creates the design feature for the geometry type and records its id and
                        // kind. Every case reads shape.id, which both paths above leave set.
                        switch (geometry.Type)
                        {
                            case cwUDTDEF.clsBaseComponent.ComponentType.Board_Fill:
                                // The first board extrusion creates the stratum. Later ones add
                                // their shape id only if no stratum in Stratum5 already lists it,
                                // so the same id is not added to the board stratum twice.
                                if (stratum == null)
                                {
                                    stratum = AddBoard_New(arrayExtrusions[k], shape.id);
                                } else
                                {
                                    bool shapeExists = false;
                                    for (int i = 0; i < Stratum5.GetLength(0); i++)
                                    {
                                        for (int j = 0; j < Stratum5[i].ShapeElement.GetLength(0); j++)
                                        {
                                            if (Stratum5[i].ShapeElement[j] == shape.id)
                                            {
                                                shapeExists = true;
                                                break;
                                            }
                                        }
                                        if (shapeExists) break;
                                    }
                                    if (!shapeExists) stratum.AddShapeId(shape.id);
                                }

                                designId = stratum.id;
                                designType = "BOARD";
                                break;
                            case cwUDTDEF.clsBaseComponent.ComponentType.PlatedThroughHole:
                                // Each hole kind gets its own stratum, PTHSTM, NPTHSTM or VIASTM,
                                // whose id AddHole_New receives along with the shape. Cut-outs
                                // share the non-plated path.
                                var pthStratum = new EDMDStratum("PTHSTM", shape.id, "DesignLayerStratum", "PrimarySurface");
                                EDMD.Common.AddItem<EDMDStratum>(ref Stratum5, pthStratum, "PTHSTM", true);
                                designId = AddHole_New(geometry, shape.id, pthStratum.id);
                                designType = "HOLE";
                                break;
                            case cwUDTDEF.clsBaseComponent.ComponentType.CutOut:
                            case cwUDTDEF.clsBaseComponent.ComponentType.NonPlateThroughHole:
                                var npthStratum = new EDMDStratum("NPTHSTM", shape.id, "DesignLayerStratum", "PrimarySurface");
                                EDMD.Common.AddItem<EDMDStratum>(ref Stratum5, npthStratum, "NPTHSTM", true);
                                designId = AddHole_New(geometry, shape.id, npthStratum.id);
                                designType = "HOLE";
                                break;
                            case cwUDTDEF.clsBaseComponent.ComponentType.Via:
                                var viaStratum = new EDMDStratum("VIASTM", shape.id, "DesignLayerStratum", "PrimarySurface");
                                EDMD.Common.AddItem<EDMDStratum>(ref Stratum5, viaStratum, "VIASTM", true);
                                designId = AddHole_New(geometry, shape.id, viaStratum.id);
                                designType = "HOLE";
                                break;
                            case cwUDTDEF.clsBaseComponent.ComponentType.Board_Keepin: // ECAD regions changed to keepin/keepout instead of board_keepin/keepout. But the type hasn't changed for this case.
                                // All keep-in and keep-out types report designType KEEPOUT, so
                                // they share one instance form later. PCB_Keepout and Pad_KO have
                                // no case here and leave designId and designType empty.
                                designId = AddKeepIn(geometry, shape.id);
                                designType = "KEEPOUT";
                                break;
                            case cwUDTDEF.clsBaseComponent.ComponentType.PCB_Keepin: // ECAD regions changed to keepin/keepout instead of board_keepin/keepout. But this case is in di+eo format
                                designId = AddKeepIn(geometry, shape.id);
                                designType = "KEEPOUT";
                                break;
                            case cwUDTDEF.clsBaseComponent.ComponentType.Board_Keepout: // ECAD regions changed to keepin/keepout instead of board_keepin/keepout. But the type hasn't changed for this case.
                                designId = AddKeepOut(geometry, shape.id);
                                designType = "KEEPOUT";
                                break;
                            case cwUDTDEF.clsBaseComponent.ComponentType.Component_KO:
                                designId = AddKeepOut(geometry, shape.id);
                                designType = "KEEPOUT";
                                break;
                            case cwUDTDEF.clsBaseComponent.ComponentType.Package_KO:
                                designId = AddKeepOut(geometry, shape.id);
                                designType = "KEEPOUT";
                                break;
                            case cwUDTDEF.clsBaseComponent.ComponentType.Track_KO:
                                designId = AddKeepOut(geometry, shape.id);
                                designType = "KEEPOUT";
                                break;
                            case cwUDTDEF.clsBaseComponent.ComponentType.Route_KO:
                                designId = AddKeepOut(geometry, shape.id);
                                designType = "KEEPOUT";
                                break;
                            case cwUDTDEF.clsBaseComponent.ComponentType.Via_KO:
                                designId = AddKeepOut(geometry, shape.id);
                                designType = "KEEPOUT";
                                break;
                            case cwUDTDEF.clsBaseComponent.ComponentType.Component:
                                // Components, packages and mechanical components all go through
                                // AddComponent and share the COMPONENT instance path.
                                designId = AddComponent(geometry, shape.id);
                                designType = "COMPONENT";
                                break;
                            case cwUDTDEF.clsBaseComponent.ComponentType.Package:
                            case cwUDTDEF.clsBaseComponent.ComponentType.MechanicalComponent:
                                designId = AddComponent(geometry, shape.id);
                                designType = "COMPONENT";
                                break;
                            case cwUDTDEF.clsBaseComponent.ComponentType.PlacementGroupArea:
                                // A placement group area gets its feature from
                                // AddPlacementGroupArea_New. Its designType string is also the
                                // case label used in the item-instance switch.
                                designId = AddPlacementGroupArea_New(geometry, shape.id);
                                designType = "PlacementGroupArea";
                                break;
                        }

                        // Builds the geometry item. Board geometry, keep-ins, keep-outs and the
                        // fallback use the RBGEOM identifier, while components are numbered by
                        // itemNumber and carry no design id. The placement group area uses the
                        // fixed id PGAITEM without the prefix. Keep-in and keep-out items are
                        // built with a false baseline flag, and the fallback passes sequence as
                        // the identifier's last argument in place of 1.
                        if (validUUIDs || geometry.Type != cwUDTDEF.clsBaseComponent.ComponentType.Board_Fill)
                        {
                            if (geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Board_Fill)
                            {
                                item = new EDMDItem(prefix + "ITEM", "PCB", GetItemDescription(geometry.Type, "GEOMETRY"), "single", new EDMDIdentifier(scope, "RBGEOM", 1, 0, 1), designId, baseLine);
                                item.BaseLine = null;
                            } else if ((geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Component) || (geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Package) || (geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.MechanicalComponent))
                            {
                                cwUDTDEF.clsComponent comp = (cwUDTDEF.clsComponent)component;
                                item = new EDMDItem(prefix + "ITEM", itemNumber.ToString(), "Component_Pin_1", "single", new EDMDIdentifier(scope, itemNumber.ToString(), 1, 0, 1), null, baseLine);
                                item.BaseLine = null;
                            } else if (geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Board_Keepin ||
                                       geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.PCB_Keepin ||
                                       geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Board_Keepout ||
                                       geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.PCB_Keepout ||
                                       geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Component_KO ||
                                       geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Package_KO ||
                                       geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Pad_KO ||
                                       geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Route_KO ||
                                       geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Track_KO ||
                                       geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Via_KO)
                            {
                                item = new EDMDItem(prefix + "ITEM", "PCB", GetItemDescription(geometry.Type, "GEOMETRY"), "single", new EDMDIdentifier(scope, "RBGEOM", 1, 0, 1), designId, false);
                            } else if (geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.PlacementGroupArea)
                            {
                                item = new EDMDItem("PGAITEM", "NEW PLACEMENT GROUP AREA", GetItemDescription(geometry.Type, "GEOMETRY"), "single", new EDMDIdentifier(scope, "PGAGEOM", 1, 0, 1), designId, baseLine);
                                item.BaseLine = null;
                            } else
                            {
                                item = new EDMDItem(prefix + "ITEM", "PCB", GetItemDescription(geometry.Type, "GEOMETRY"), "single", new EDMDIdentifier(scope, "RBGEOM", 1, 0, sequence), designId, baseLine);
                            }

                            // The item is registered under prefix plus ITEM. Clearing validUUIDs
                            // stops later board extrusions from adding a second geometry item.
                            EDMD.Common.AddItem<EDMDItem>(ref Item5, item, prefix + "ITEM", true);
                            validUUIDs = false;
                        }

                        // This section is to group copper objects geometries into a common asm
                        if (designType != "BOARD")
                        {
                            // Only the board keeps looping, adding each remaining lowest-zMin
                            // extrusion as another shape of the same stratum. Every other type,
                            // including those left with an empty designType, stops after its first
                            // extrusion.
                            break;
                        }
                    }
                }

                // With no instances, the geometry entries stay, but no assembly items, change
                // records or item instances are written.
                if (pInstances == null)
                {
                    return;
                }

                // Components and packages get an assembly item identified by the part number, with
                // the component name as the MCAD package name. The cast means component must be a
                // clsComponent for these types.
                if (geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Component ||
                    geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.MechanicalComponent ||
                    geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Package)
                {
                    string compName = ((cwUDTDEF.clsComponent)component).PartNumber;
                    asyItem = new EDMDItem(prefix + "ITEM", "Package Cell", GetItemDescription(geometry.Type, "GEOMETRY"), "single", new EDMDIdentifier(scope, compName, 1, 0, 1), designId, baseLine);
                    asyItem.PackageName = new EDMDName();
                    asyItem.PackageName.SystemScope = "MCADSYSTEM";
                    asyItem.PackageName.ObjectName = ((cwUDTDEF.clsComponent)component).Name;
                    asyItem.BaseLine = null;
                } else if (geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.PlacementGroupArea)
                {
                    // A placement group area is identified by its first instance's ID, or by an
                    // empty string when it has no instances. It is assembled to TOP or BOTTOM
                    // according to that instance's side.
                    string id = "";
                    if (geometry.Instances != null)
                    {
                        id = geometry.Instances[0].ID;
                    }
                    asyItem = new EDMDItem("ITEM", "PCB", "NEW PLACEMENT GROUP AREA", "assembly", new EDMDIdentifier("MCADSYSTEM", id, 1, 0, 1), "", baseLine);
                    asyItem.AssembleToName = "TOP";

                    if (!geometry.Instances[0].OnTop)
                    {
                        asyItem.AssembleToName = "BOTTOM";
                    }
                }

                // noInstances is a class field, so the count used in generated IDs keeps rising
                // across calls. Filtered-out instances neither add to the count nor produce
                // output.
                foreach (var inst in pInstances)
                {
                    if (!inst.IsFilteredOut())
                    {
                        noInstances++;

                        // The board assembly item is created on first use and shared through
                        // brdAssyItem. Board instances use it directly, and so does any instance
                        // met while it was still null, whatever its type. Its AssembleToName
                        // counts the layer array, so four layers give layers_1_span_4.
                        if ((brdAssyItem == null) || (designType == "BOARD"))
                        {
                            if (brdAssyItem == null)
                            {
                                brdAssyItem = new EDMDItem("ITEM", "PCB", "BOARD ASSEMBLY", "assembly", new EDMDIdentifier(scope, bi.ToString(), 1, 0, 1), "", baseLine);
                                brdAssyItem.AssembleToName = "layers_1_span_" + objLayers.Length.ToString();
                            }

                            asyItem = brdAssyItem;
                        } else if ((geometry.Type != cwUDTDEF.clsBaseComponent.ComponentType.Component) &&
                                  (geometry.Type != cwUDTDEF.clsBaseComponent.ComponentType.MechanicalComponent) &&
                                  (geometry.Type != cwUDTDEF.clsBaseComponent.ComponentType.Package) &&
                                  (geometry.Type != cwUDTDEF.clsBaseComponent.ComponentType.PlacementGroupArea))
                        {
                            // Other non-component types get a copy of the board assembly for each
                            // instance, keyed by the instance ID. An instance with no ID gets one
                            // made from the group ID, or the group name when there is no ID, plus
                            // the running count: group G1 at count 3 gives G1::3. The new ID is
                            // written back to the instance.
                            if (string.IsNullOrEmpty(inst.ID))
                            {
                                if (groupId != "")
                                {
                                    inst.ID = groupId + "::" + noInstances.ToString();
                                } else
                                {
                                    inst.ID = groupInstanceName + "::" + noInstances.ToString();
                                }
                            }
                            asyItem = brdAssyItem.Copy(inst.ID);
                            // RuleBase are not instances. The current version of the SGL puts RuleBase ids as instances.
                            if (inst.Owner == cwUDTDEF.clsInstance.InstanceOwner.ECAD)
                            {
                                asyItem.Identifier.SystemScope = "ECADSYSTEM";
                            } else if (inst.Owner == cwUDTDEF.clsInstance.InstanceOwner.MCAD)
                            {
                                asyItem.Identifier.SystemScope = "MCADSYSTEM";
                            } else
                            {
                                asyItem.Identifier.SystemScope = "COMMON";
                            }

                            // The system scope follows the instance owner (ECAD, MCAD, otherwise
                            // COMMON), but baseline output overrides it with MCADSYSTEM.
                            if (baseLine)
                            {
                                asyItem.Identifier.SystemScope = "MCADSYSTEM";
                            }

                            // Deleted instances keep the pass sequence in the new project mode.
                            // Otherwise their sequence is flipped, so 0 becomes 1 and any other
                            // value becomes 0. All other instances take the pass sequence.
                            if (inst.Changed == cwUDTDEF.clsInstance.InstanceChanged.Deleted)
                            {
                                if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                                {
                                    asyItem.Identifier.Sequence = sequence;
                                } else
                                {
                                    if (sequence == 0)
                                    {
                                        asyItem.Identifier.Sequence = 1;
                                    } else
                                    {
                                        asyItem.Identifier.Sequence = 0;
                                    }
                                }
                            } else
                            {
                                asyItem.Identifier.Sequence = sequence;
                            }

                            // 2023.04.5799 UDT v2.1.2 adds scope in DI import
                            if (geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Board_Keepin ||
                                geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.PCB_Keepin ||
                                geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Board_Keepout ||
                                geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.PCB_Keepout ||
                                geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Component_KO ||
                                geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Package_KO ||
                                geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Pad_KO ||
                                geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Route_KO ||
                                geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Track_KO ||
                                geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Via_KO)
                            {
                                // In baseline output, keep-ins and keep-outs get sequence 1. They
                                // always take the ASSEMBLY description in place of the one copied
                                // from the board assembly.
                                if (baseLine)
                                {
                                    asyItem.Identifier.Sequence = 1;
                                }
                                asyItem.Description = GetItemDescription(geometry.Type, "ASSEMBLY");
                            }
                        }

                        // In delta passes after the first, the instance review status is applied
                        // together with revStatus. It is also mapped to the transaction state:
                        // Accepted to Accept, Rejected to Reject, and anything else to Baseline.
                        if (!baseLine && sequence != 0)
                        {
                            asyItem.SetAccept(inst.Status, revStatus);

                            if (inst.Status == cwUDTDEF.clsInstance.RevisionStatus.Accepted)
                            {
                                transacionState = EDMDChange.EDMDTransactionStateEnum.Accept;
                            } else if (inst.Status == cwUDTDEF.clsInstance.RevisionStatus.Rejected)
                            {
                                transacionState = EDMDChange.EDMDTransactionStateEnum.Reject;
                            } else
                            {
                                transacionState = EDMDChange.EDMDTransactionStateEnum.Baseline;
                            }
                        }

                        // A change record found under the assembly item's identifier is reused.
                        // Otherwise a new change is added under the instance owner and its first
                        // entry is used.
                        if (changes != null)
                        {
                            change = changes.FindChangeByIdentifier(asyItem.Identifier);
                            if (change == null)
                            {
                                change = changes.AddChange("", UDTOwnerToString(inst.Owner), asyItem.Identifier).GetFirstChange();
                            }
                        }

                        if (change != null)
                        {
                            // Sequence 0 records the predecessor item, except for added instances
                            // under schema versions other than X_2_1. Later sequences record the
                            // new item and, for deleted instances, the deleted instance name.
                            // Properties are set in both cases, with the transaction type derived
                            // from designType and the history taken from the instance's assembly
                            // ID.
                            if (sequence == 0)
                            {
                                if (inst.Changed != cwUDTDEF.clsInstance.InstanceChanged.ADDED || version == Namespaces.EDMDSchemaVersion.X_2_1)
                                {
                                    change.PredecessorItem = asyItem.Identifier.ToPredecessorItem();
                                }
                            } else
                            {
                                change.NewItem = asyItem.Identifier.ToNewItem();
                                if (inst.Changed == cwUDTDEF.clsInstance.InstanceChanged.Deleted)
                                {
                                    change.DeletedInstanceName = asyItem.Identifier.ToDeletedInstanceName();
                                }
                            }
                            change.SetProperties(
                                GetTransactionIdByEDMAssyId(inst),
                                UDTOwnerToString(inst.Owner), "SolidWorks", "", "",
                                EDMDChange.EDMDTransactionType.FromGeometryType(designType),
                                transacionState,
                                GetHistoryRecordsFromChangesById(inst.EDMDAssemblyID)
                            );

                        }

                        // The assembly item is registered for every unfiltered instance, whether
                        // or not an item instance follows.
                        EDMD.Common.AddItem<EDMDItem>(ref Item5, asyItem, "ITEM", true);

                        // Attaches an item instance whose form depends on designType. Positions
                        // are held in metric and rotations in degrees, and they are converted to
                        // the export units here. Each form refers to the geometry item's id.
                        if (printAssembly)
                        {
                            switch (designType)
                            {
                                case "HOLE":
                                    // Holes are placed at the instance position and rotation.
                                    // Every hole except a via, read as clsHole, also carries its
                                    // associated part.
                                    asyItem.ItemInstance = new EDMDItemInstance(item.id, new EDMDName(scope, asyItem.Identifier.Number), ConvertUnits(inst.Xpos, UnitsEnum.Metric, units),
                                                                             ConvertUnits(inst.Ypos, UnitsEnum.Metric, units),
                                                                             ConvertAngularUnits(inst.Rotation, AngularUnitsEnum.Degs, angUnits), scope, geometry.Name, geometry.ID,
                                                                             version, angUnits);

                                    if (geometry.Type != cwUDTDEF.clsBaseComponent.ComponentType.Via)
                                    {
                                        asyItem.ItemInstance.AssociatedPart = ((cwUDTDEF.clsHole)geometry).AssociatedPart;
                                    }

                                    break;

                                case "KEEPOUT":
                                    // Keepouts are not placed by position. The instance carries
                                    // the keepout type, the geometry height and the component's
                                    // routing layers in upper case, so component must be a
                                    // clsKeepout here.
                                    cwUDTDEF.clsKeepout koComp = (cwUDTDEF.clsKeepout)component;
                                    asyItem.ItemInstance = new EDMDItemInstance(item.id, new EDMDName(scope, asyItem.Identifier.Number), GetInstanceType(geometry.Type),
                                                                             ConvertUnits(geometry.Height, UnitsEnum.Metric, units), scope, koComp.RoutingLayersAsString().ToUpper());
                                    break;

                                case "BOARD":
                                    Double boardHeight;
                                    // In the new project mode the board thickness is measured from
                                    // the first layer's lower bound to the last layer's upper
                                    // bound, minus outer dielectric layers when there are at least
                                    // two layers. For example, a span of 1.8 with 0.1 dielectric
                                    // on each side gives 1.6. The value is then converted to the
                                    // export units.
                                    if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                                    {
                                        boardHeight = geometry.parentobjECAD.Layers[geometry.parentobjECAD.Layers.Length - 1].upperBound - geometry.parentobjECAD.Layers[0].lowerBound;
                                        if (geometry.parentobjECAD.Layers != null && geometry.parentobjECAD.Layers.Length > 1)
                                        {
                                            if (geometry.parentobjECAD.Layers[0].type == cwUDTDEF.clsLayer.layerType.Dielectric)
                                            {
                                                boardHeight -= geometry.parentobjECAD.Layers[0].height;
                                            }
                                            if (geometry.parentobjECAD.Layers[geometry.parentobjECAD.Layers.Length - 1].type == cwUDTDEF.clsLayer.layerType.Dielectric)
                                            {
                                                boardHeight -= geometry.parentobjECAD.Layers[geometry.parentobjECAD.Layers.Length - 1].height;
                                            }
                                        }
                                        asyItem.ItemInstance = EDMDItemInstance.GetDefaultBoardInstance(ConvertUnits(boardHeight, UnitsEnum.Metric, units), bi, item.id, scope, version);
                                    } else
                                    {
                                        // Outside the new project mode, the geometry's own height
                                        // is used as the board thickness.
                                        asyItem.ItemInstance = EDMDItemInstance.GetDefaultBoardInstance(ConvertUnits(geometry.Height, UnitsEnum.Metric, units), bi, item.id, scope, version);
                                    }
                                    break;

                                case "COMPONENT":
                                    // Bottom-side components are marked with isPartDef 1. When
                                    // bottom rotation is on, schema X_2_1 negates the angle, while
                                    // other versions turn it by 180 after GetAbsRotation: 30
                                    // becomes 210, and 270 becomes 90.
                                    compRotation = inst.Rotation;
                                    if (inst.OnTop)
                                    {
                                        isPartDef = 0;
                                    } else
                                    {
                                        isPartDef = 1;
                                        if (EDMDMain.rotateBottomComponents)
                                        {
                                            if (EDMDMain.Version == Namespaces.EDMDSchemaVersion.X_2_1)
                                            {
                                                compRotation = -inst.Rotation;
                                            } else
                                            {
                                                compRotation = EDMDTransformation.GetAbsRotation(compRotation, AngularUnitsEnum.Degs);
                                                if (compRotation >= 180)
                                                {
                                                    compRotation -= 180;
                                                } else
                                                {
                                                    compRotation += 180;
                                                }
                                            }
                                        }
                                    }

                                    // With useDelta, the instance's delta position replaces the
                                    // shape offset rather than adding to it, and its delta
                                    // rotation is added to the angle. These values also feed the
                                    // final component block.
                                    if (useDelta)
                                    {
                                        locationXpos = inst.dLocation.Xpos;
                                        locationYpos = inst.dLocation.Ypos;
                                        dLocationRotation = inst.dLocation.Rotation;
                                    }

                                    if ((geometry.Type != cwUDTDEF.clsBaseComponent.ComponentType.Component) &&
                                       (geometry.Type != cwUDTDEF.clsBaseComponent.ComponentType.MechanicalComponent) &&
                                       (geometry.Type != cwUDTDEF.clsBaseComponent.ComponentType.Package))
                                    {
                                        // This branch places the loop instance at its position
                                        // plus the offset. It adds the part details and a HEIGHT
                                        // user property to the geometry item. On a board with more
                                        // than one layer, it takes the stratum name from the
                                        // instance's layer index.
                                        item.SetProperties(component.PartNumber, component.Name, scope, version);
                                        EDMD.Common.AddItem<EDMDUserProperty>(ref item.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "HEIGHT"), component.Height.ToString()), "", false);
                                        asyItem.ItemInstance = new EDMDItemInstance(item.id, new EDMDName(scope, asyItem.Identifier.Number), ConvertUnits(inst.Xpos + locationXpos, UnitsEnum.Metric, units),
                                                                                 ConvertUnits(inst.Ypos + locationYpos, UnitsEnum.Metric, units),
                                                                                 ConvertAngularUnits(compRotation + dLocationRotation, AngularUnitsEnum.Degs, angUnits),
                                                                                 isPartDef,
                                                                                 inst.RefDes, component.PartNumber, component.Name, inst.OnTop, 0, scope, angUnits, version);
                                        if(component.parentobjECAD != null && component.parentobjECAD.nLayers > 1)
                                        {
                                            asyItem.ItemInstance.SetStratumName(component.parentobjECAD.Layers[inst.Location.layer].name, scope);
                                        }

                                    } else
                                    {
                                        // Components, packages and mechanical components are
                                        // placed from objArgInst rather than the loop instance, so
                                        // objArgInst must be given. The item instance is named by
                                        // itemNumber and appended to the assembly item's instance
                                        // list.
                                        EDMDItemInstance iteminstance = new EDMDItemInstance(item.id, new EDMDName(scope, itemNumber.ToString()), ConvertUnits(objArgInst.Xpos + locationXpos, UnitsEnum.Metric, units),
                                                                                             ConvertUnits(objArgInst.Ypos + locationYpos, UnitsEnum.Metric, units),
                                                                                             ConvertAngularUnits(compRotation + dLocationRotation, AngularUnitsEnum.Degs, angUnits),
                                                                                             isPartDef,
                                                                                             "", component.PartNumber, component.Name, objArgInst.OnTop, 0, scope, angUnits, version);
                                        iteminstance.Name = itemNumber.ToString();
                                        asyItem.nItemInstances.Add(iteminstance);
                                    }
                                    break;

                                case "PlacementGroupArea":
                                    // A placement group area takes its side from its first
                                    // instance. It gets an identity rotation matrix with zero
                                    // translation.
                                    string side = "TOP";
                                    if (!geometry.Instances[0].OnTop)
                                    {
                                        side = "BOTTOM";
                                    }
                                    asyItem.ItemInstance = new EDMDItemInstance(item.id, new EDMDName(scope, asyItem.Identifier.Number),
                                                                                GetInstanceType(geometry.Type),
                                                                                ConvertUnits(geometry.Height, UnitsEnum.Metric, units),
                                                                                scope, side);
                                    asyItem.ItemInstance.Transformation = new EDMDTransformation();
                                    asyItem.ItemInstance.Transformation.xx = "1";
                                    asyItem.ItemInstance.Transformation.xy = "0";
                                    asyItem.ItemInstance.Transformation.xz = "0";
                                    asyItem.ItemInstance.Transformation.yx = "0";
                                    asyItem.ItemInstance.Transformation.yy = "1";
                                    asyItem.ItemInstance.Transformation.yz = "0";
                                    asyItem.ItemInstance.Transformation.zx = "0";
                                    asyItem.ItemInstance.Transformation.zy = "0";
                                    asyItem.ItemInstance.Transformation.zz = "1";
                                    asyItem.ItemInstance.Transformation.dx = new EDMDLengthProperty(0);
                                    asyItem.ItemInstance.Transformation.dy = new EDMDLengthProperty(0);
                                    asyItem.ItemInstance.Transformation.dz = new EDMDLengthProperty(0);
                                    break;
                            }
                        }

                        // A component or package is placed once, so the loop stops here.
                        if ((geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Component) || (geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Package))
                        {
                            break;
                        }
                    }
                }

                if ((geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Component) ||
                   (geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.MechanicalComponent) ||
                   (geometry.Type == cwUDTDEF.clsBaseComponent.ComponentType.Package))
                {
                    // The board-level component item is identified by "SW::" plus the geometry ID
                    // and the instance's own ID, and is placed on inner layer index + 1. For
                    // example, layer 0 gives INNER_LAYER_1.
                    string pdid = "SW::" + geometry.ID + "::" + objArgInst.ID;

                    // item2 is the board-level assembly entry. Its single item instance points at
                    // the geometry item, or at an empty id when no geometry item was built. It is
                    // placed at objArgInst plus the offset, using objArgInst.Rotation plus the
                    // delta rotation, without the bottom-side adjustment made to compRotation.
                    EDMDItem item2 = new EDMDItem("", "PCB", "NEW BOARD DESCRIPTION", "assembly", new EDMDIdentifier(scope, pdid, 1, 0, 1), designId, baseLine);
                    string itemId = "";
                    if (item != null)
                    {
                        itemId = item.id;
                    }
                    EDMDItemInstance iteminstance = new EDMDItemInstance(itemId, new EDMDName(scope, pdid), ConvertUnits(objArgInst.Xpos + locationXpos, UnitsEnum.Metric, units),
                                                                             ConvertUnits(objArgInst.Ypos + locationYpos, UnitsEnum.Metric, units),
                                                                             ConvertAngularUnits(objArgInst.Rotation + dLocationRotation, AngularUnitsEnum.Degs, angUnits),
                                                                             isPartDef,
                                                                             "", component.PartNumber, component.Name, objArgInst.OnTop, 0, scope, angUnits, version);

                    // Four MCAD user properties record the reference designator, the part number,
                    // the package name and the side, which is TOP or BOTTOM according to
                    // objArgInst.OnTop.
                    iteminstance.UserProperty = new EDMDUserProperty[4];
                    iteminstance.UserProperty[0] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "REFDES"), objArgInst.RefDes);
                    iteminstance.UserProperty[1] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "PARTNUM"), component.PartNumber);
                    iteminstance.UserProperty[2] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "PKGNAME"), component.Name);
                    if (objArgInst.OnTop)
                    {
                        iteminstance.UserProperty[3] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "SIDE"), "TOP");
                    } else
                    {
                        iteminstance.UserProperty[3] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "SIDE"), "BOTTOM");
                    }

                    iteminstance.Name = null; // It was called PKGNAME in the old version
                    // Links the instance to asyItem, the assembly item used for the instance
                    // processed last. For components this ties the board-level entry to the
                    // package cell item built above.
                    iteminstance.Item = asyItem.id;
                    item2.nItemInstances.Add(iteminstance);
                    item2.AssembleToName = "INNER_LAYER_" + (objArgInst.Location.layer + 1).ToString();

                    EDMD.Common.AddItem<EDMDItem>(ref Item5, item2, "ITEM", true);
                }
            }
        }


    }
}
