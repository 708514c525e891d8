/*
 * Turns one geometry, and optionally the component that owns it, into data-set entries. The
 * entries are shape elements built from its extrusions, a defining element (a board stratum, a
 * hole, a keepout or keepin, a component or a placement group area) and a geometry item, followed
 * by one assembly item per instance with its item instance and change record. Control runs in a
 * fixed order. First it settles offsets and the source of instances, then in change mode it
 * decides from the instances' change flags and the sequence what to write. It then builds shapes
 * and the geometry item, walks the instances, and for components it finally adds a wrapping
 * board-level item. All output goes into arrays shared on this object (ExternalSource5,
 * ExternalGeometricModels, ShapeElement, Stratum5, Item5), along with the noInstances counter and
 * the caller's brdAssyItem, changes and objLayers.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Xml.Schema;
using System.Xml.Serialization;
using System.Linq;
using cwUDTDEF;
using cwOPTDEF;
using System.Drawing.Design;



namespace LORRELIO
{
    public partial class EDMDDataSetBody : EDMDBase
    {
        /// <summary>
        /// Called once per geometry. When component is given, its instances, ID and name are used
        /// instead of those of geometry. brdAssyItem is created by the first call that reaches an
        /// unfiltered instance and is then shared by later calls. A sequence of 0 writes the
        /// predecessor side of a change set. itemNumber, instNumber and objArgInst feed only the
        /// component and package-cell path. objCompInst and isChild switch change lookup to that
        /// instance's own associated changes.
        /// </summary>
        private void AddItem_New(clsBaseComponent geometry, clsBaseComponent component, ref EDMDItem brdAssyItem, UnitsEnum units, AngularUnitsEnum angUnits,
            bool baseLine, string scope, string prefix, EDMDMain.EDMDBoardInfo bi, int sequence, bool useDelta, ref EDMDChanges changes, ref clsLayer[] objLayers,
            int itemNumber = -1, int instNumber = 1, clsInstance objArgInst = null, string transactionID = "", EDMDHistoryRecord[] histRecords = null, clsInstance objCompInst = null, bool isChild = false)
        {
            // Stays Baseline for baseline data sets and for sequence 0. It is only reassigned per
            // instance when writing a later sequence of a change set.
            EDMDChange.EDMDTransactionStateEnum acceptState = EDMDChange.EDMDTransactionStateEnum.Baseline;
            EDMDStratum objStratum = null;
            EDMDShapeElement objShapeElement = null;
            EDMDItem objItem = null;
            EDMDItem brdItem = null;
            EDMDChange objChange = null;
            InstanceChanged changeType = null;
            string itemId = "";
            string itemType = "";
            // Set only in the COMPONENT case: 0 for a top-side instance, 1 for a bottom-side one.
            // It is read again by the wrapping board item at the end.
            int assemble = 0;
            clsInstance[] instances = null;
            double angOffset = 0; // This is used when we are rotating the CAD Data, so the Item Instance rotation is rotated by this amount
            // Holds the shape location, and for a single-instance keepout also that instance's
            // position. In the COMPONENT case with useDelta, both offsets are replaced by the
            // instance delta rather than added to it.
            double xOffset = 0;
            double yOffset = 0;
            double rOffset = 0;
            // Both flags start true and are only cleared when writing sequence 0 of a change set.
            bool addShape = true;
            bool addItem = true;
            string name = "";
            string eId = "";

            // When true, every extrusion is written as an external-geometry placeholder instead of
            // its real geometry.
            bool alwaysDelete = false;
            // Calls AddExtrusion on a shape that has no extrusion array yet, before the check
            // below reads it.
            if (geometry.Shape.Extrusions == null)
            {
                geometry.Shape.AddExtrusion();
            }
            if (geometry.Shape.Extrusions != null)
            {
                // Holes are not offset by their shape location here; other geometries pass their
                // shape position to UDTExtrusionToShape through these offsets.
                if (geometry.Type != clsBaseComponent.ComponentType.enNonPlatedThroughHole &&
                    geometry.Type != clsBaseComponent.ComponentType.enPlatedThroughHole)
                {
                    xOffset = ((clsLocation)(geometry.Shape)).Xpos;
                    yOffset = ((clsLocation)(geometry.Shape)).Ypos;
                }
                // A keepout with exactly one instance has that instance's position folded into the
                // shape offset. For example, a shape at (5, 2) with its instance at (10, 1) gives
                // (15, 3), and an added delta of (0.5, 0) gives (15.5, 3).
                if (component != null && (component.GetType() == typeof(clsKeepout)) && component.nInstances == 1)
                {
                    xOffset = xOffset + component.Instances[0].Xpos;
                    yOffset = yOffset + component.Instances[0].Ypos;
                    if (useDelta)
                    {
                        xOffset += component.Instances[0].dLocation.Xpos;
                        yOffset += component.Instances[0].dLocation.Ypos;
                    }
                }
                // The name falls back to PartNumber when empty. The name and eId are used later to
                // build IDs for instances that have none.
                if (component != null)
                {
                    instances = component.Instances;
                    eId = component.ID;
                    name = component.Name;
                    if (name == "")
                    {
                        name = component.PartNumber;
                    }
                }
                else
                {
                    instances = geometry.Instances;
                    name = geometry.Name;
                    eId = geometry.ID;
                }
                if (!baseLine)
                {
                    // GetChangeType reduces the instance list to added, deleted and moved flags,
                    // which decide below what this data set writes.
                    changeType = GetChangeType(instances);
                    // Sequence 0 never writes shapes. An instance that was only added had no
                    // earlier state, so it also gets no item instance there.
                    if (sequence == 0)
                    {
                        addShape = false;
                        if (changeType.IsAdded && !changeType.IsDeleted && !changeType.IsMoved)
                        {
                            addItem = false;
                        }

                        // For version 3.0 a moved instance is written as a delete in
                        // sequence 0. Its shape becomes an external-geometry placeholder and its
                        // real geometry is not written.
                        if (changeType.IsMoved && version == Namespaces.EDMDSchemaVersion.v30)
                        {
                            alwaysDelete = true;
                        }
                        else if (changeType.IsDeleted && version != Namespaces.EDMDSchemaVersion.v30)
                        {
                            // Deleted instances in sequence 0 write nothing at all for schema
                            // versions other than 3.0.
                            return;
                        }
                    }
                    else if (changeType.IsDeleted && !changeType.IsAdded && !changeType.IsMoved && version == Namespaces.EDMDSchemaVersion.v30)
                    {
                        // In a later sequence of a 3.0 data set, a purely deleted instance keeps
                        // its items but its shapes become placeholders.
                        alwaysDelete = true;
                    }
                }
                if (addShape)
                {
                    // Collects the extrusions that will become shape elements.
                    List<clsExtrusion> exList = new List<clsExtrusion>();

                    // True until the geometry item has been created, so that item is made only
                    // once even when a board loops over several extrusions.
                    bool addBaseShape = true;
                    // Extracting the "Z Max Structured Body Extrusion" as the base Shape
                    if (clsBaseComponent.ComponentType.enBoard == geometry.Type)
                    {
                        // Keeps every extrusion whose zMin lies within 0.001 of the lowest zMin
                        // found so far. A lower one clears the list. For example, zMin values 1.6,
                        // 0 and 0.0005 end with the last two kept.
                        double ErrBand = 0.001;
                        double zMinTemp = 1000;
                        foreach (clsExtrusion ex in geometry.Shape.Extrusions)
                        {
                            if (ex.zMin < zMinTemp)     // find the true lowest surface..ALL surfaces that have the same zMin value.
                            {
                                zMinTemp = ex.zMin;
                                exList.Clear();
                                exList.Add(ex);
                            }
                            else if (Math.Abs(ex.zMin - zMinTemp) < ErrBand)  //got this surface.ADD IT!
                            {
                                exList.Add(ex);
                            }
                        }
                        
                        // Receives all board extrusions plus the count of lowest ones and fills
                        // objLayers. The length of objLayers later forms the assembly item's
                        // AssembleToName.
                        AddBoardLayers(geometry.Shape.Extrusions, units, baseLine, exList.Count, ref objLayers);   //add the layers of the board
                    }
                    else    // copy all extrusions in the shape
                    {
                        // All extrusions are listed, but the loop below stops after the first one
                        // for anything that is not a board.
                        foreach (clsExtrusion ex in geometry.Shape.Extrusions)
                        {
                            exList.Add(ex);
                        }
                    }
                    clsExtrusion[] exGeom = exList.ToArray();

                    foreach (clsExtrusion ex in exGeom)
                    {
                        if (alwaysDelete)
                        {
                            // Placeholder chain: an external source, then a geometric model
                            // referencing the source id, then a shape element referencing the
                            // model id. Each is appended to its own array on this object.
                            EDMDExternalSource4 objExternalSource = new EDMDExternalSource4("EXTERNALSOURCE", "", "", null);
                            EDMD.Common.AddItem<EDMDExternalSource>(ref this.ExternalSource5,
                                objExternalSource, "EXTERNALSOURCE", true);

                            EDMDExternalGeometricModel objExternalGeometricModel =
                                new EDMDExternalGeometricModel("EXTERNALGEOMETRY", "ExternalGeometricModel", objExternalSource.id);

                            EDMD.Common.AddItem<EDMDExternalGeometricModel>(ref this.ExternalGeometricModels,
                                objExternalGeometricModel, "EXTERNALGEOMETRY", true);

                            objShapeElement = new EDMDShapeElement(prefix + "SHAPE", "FeatureShapeElement",
                                objExternalGeometricModel.id);

                            EDMD.Common.AddItem<EDMDShapeElement>(ref this.ShapeElement,
                                objShapeElement, "SHAPE", true);
                        }
                        else
                        {
                            if (clsOptions.Instance.UseNewIDX3Project && clsBaseComponent.ComponentType.enBoard == geometry.Type)
                            {
                                // The board's z range runs from the lower bound of the first layer
                                // to the upper bound of the last layer of the parent ECAD stack.
                                double lowerBound = geometry.parentobjECAD.Layers[0].lowerBound;//(layer thickness are uniformly distributed by default. Start at 0
                                double upperBound = geometry.parentobjECAD.Layers[geometry.parentobjECAD.Layers.Length - 1].upperBound;
                                objShapeElement = UDTExtrusionToShape(ex, units, angUnits, xOffset, yOffset, prefix, useCompositeCurves, true, GetInstanceType(geometry), out _, lowerBound, upperBound);
                            }
                            else if (clsOptions.Instance.UseNewIDX3Project && (clsBaseComponent.ComponentType.enComponent == geometry.Type || clsBaseComponent.ComponentType.enPackageCell == geometry.Type))
                            {
                                // Bounds come from the first enZMinToPlane extrusion of the shape
                                // and stay 0 when there is none.
                                double lowerBound = 0, upperBound = 0;
                                for (int i = 0; i < geometry.Shape.nExtrusions; i++)
                                {
                                    if (geometry.Shape.Extrusions[i].ExtrudeType == clsExtrusion.enmExtrudeType.enZMinToPlane)
                                    {
                                        lowerBound = geometry.Shape.Extrusions[i].zMin;
                                        upperBound = geometry.Shape.Extrusions[i].zMax;
                                        break;
                                    }
                                }
                                objShapeElement = UDTExtrusionToShape(ex, units, angUnits, xOffset, yOffset, prefix, useCompositeCurves, true, GetInstanceType(geometry), out _, lowerBound, upperBound);
                            }
                            else if (clsOptions.Instance.UseNewIDX3Project && (clsBaseComponent.ComponentType.enPlacementGroupArea == geometry.Type))
                            {

                                // A placement group area uses the z range of each extrusion
                                // itself.
                                objShapeElement = UDTExtrusionToShape(ex, units, angUnits, xOffset, yOffset, prefix, useCompositeCurves, true, GetInstanceType(geometry), out _, ex.zMin, ex.zMax);
                            }
                            else if (isChild && !baseLine && prefix.Contains("KO") && geometry.OnTop)
                            {
                                // Child top-side keepouts in a change data set pass zero bounds
                                // and the isChild flag.
                                objShapeElement = UDTExtrusionToShape(ex, units, angUnits, xOffset, yOffset, prefix, useCompositeCurves, true,
                                    GetInstanceType(geometry), out _, 0, 0, isChild);
                            }
                            else
                            {
                                objShapeElement = UDTExtrusionToShape(ex, units, angUnits, xOffset, yOffset, prefix, useCompositeCurves, true,
                                    GetInstanceType(geometry), out _);
                            }
                            // When the conversion yields no shape, the same placeholder chain as
                            // above is written, so the code below always has an objShapeElement id
                            // to reference.
                            if (objShapeElement == null)
                            {
                                EDMDExternalSource4 objExternalSource = new EDMDExternalSource4("EXTERNALSOURCE", "", "", null);
                                EDMD.Common.AddItem<EDMDExternalSource>(ref this.ExternalSource5,
                                    objExternalSource, "EXTERNALSOURCE", true);

                                EDMDExternalGeometricModel objExternalGeometricModel =
                                    new EDMDExternalGeometricModel("EXTERNALGEOMETRY", "ExternalGeometricModel", objExternalSource.id);

                                EDMD.Common.AddItem<EDMDExternalGeometricModel>(ref this.ExternalGeometricModels,
                                    objExternalGeometricModel, "EXTERNALGEOMETRY", true);

                                objShapeElement = new EDMDShapeElement(prefix + "SHAPE", "FeatureShapeElement",
                                    objExternalGeometricModel.id);

                                EDMD.Common.AddItem<EDMDShapeElement>(ref this.ShapeElement,
                                    objShapeElement, "SHAPE", true);
                            }
                        }
                        // Creates the defining element that references the shape and sets
                        // itemType. itemType later selects the item instance and the transaction
                        // type. Types without a case leave itemId and itemType empty.
                        switch (geometry.Type)
                        {
                            case clsBaseComponent.ComponentType.enBoard:
                                // The first board extrusion creates the stratum. Later lowest
                                // extrusions add their shape id to that same stratum unless any
                                // stratum in Stratum5 already lists that id.
                                if (objStratum == null)
                                {
                                    objStratum = AddBoard_New(ex, objShapeElement.id);

                                }
                                // Multi instance may create new shapes to be added in a stratum that already exists. Check if shape already exists
                                else
                                {
                                    bool bExists = false;
                                    // A linear scan over every stratum's shape list; both loops
                                    // stop at the first match.
                                    for (int i = 0; i < this.Stratum5.GetLength(0); i++)  //search each stratum
                                    {
                                        for (int j = 0; j < this.Stratum5[i].ShapeElement.GetLength(0); j++)
                                        {
                                            if (this.Stratum5[i].ShapeElement[j] == objShapeElement.id)
                                            {
                                                bExists = true;
                                                break;
                                            }
                                        }
                                        if (bExists)
                                            break;
                                    }
                                    if (!bExists)
                                        objStratum.AddShapeId(objShapeElement.id);
                                }
                                // The board geometry item refers to the stratum.
                                itemId = objStratum.id;
                                itemType = "BOARD";
                                break;
                            case clsBaseComponent.ComponentType.enPlatedThroughHole:
                                // Each hole gets a stratum of its own that wraps the shape.
                                // AddHole_New then links the geometry to both. The hole kinds
                                // differ only in the stratum prefix.
                                EDMDStratum objStratumPth = new EDMDStratum("PTHSTM", objShapeElement.id,
                                    "DesignLayerStratum", "PrimarySurface");

                                EDMD.Common.AddItem<EDMDStratum>(ref this.Stratum5,
                                    objStratumPth, "PTHSTM", true);
                                itemId = AddHole_New(geometry, objShapeElement.id, objStratumPth.id);
                                itemType = "HOLE";
                                break;
                            case clsBaseComponent.ComponentType.CutOut:
                            case clsBaseComponent.ComponentType.enNonPlatedThroughHole:
                                EDMDStratum objStratumNpth = new EDMDStratum("NPTHSTM", objShapeElement.id,
                                    "DesignLayerStratum", "PrimarySurface");

                                EDMD.Common.AddItem<EDMDStratum>(ref this.Stratum5,
                                    objStratumNpth, "NPTHSTM", true);
                                itemId = AddHole_New(geometry, objShapeElement.id, objStratumNpth.id);
                                itemType = "HOLE";
                                break;
                            case clsBaseComponent.ComponentType.enVia:
                                EDMDStratum objStratumVia = new EDMDStratum("VIASTM", objShapeElement.id,
                                    "DesignLayerStratum", "PrimarySurface");

                                EDMD.Common.AddItem<EDMDStratum>(ref this.Stratum5,
                                    objStratumVia, "VIASTM", true);
                                itemId = AddHole_New(geometry, objShapeElement.id, objStratumVia.id);
                                itemType = "HOLE";
                                break;
                            case clsBaseComponent.ComponentType.enKeepin:
                                // Keepins and GM1 keepouts go through AddKeepIn but share the
                                // KEEPOUT item type for instance creation.
                                itemId = AddKeepIn(geometry, objShapeElement.id);
                                itemType = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.enKeepoutGM1:
                                itemId = AddKeepIn(geometry, objShapeElement.id);
                                itemType = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.enPlacementKeepout:
                            case clsBaseComponent.ComponentType.enViaKeepout:
                            case clsBaseComponent.ComponentType.enTraceKeepout:
                            case clsBaseComponent.ComponentType.enTestPointKeepout:
                            case clsBaseComponent.ComponentType.enKeepout:
                                // All these keepout kinds are defined by AddKeepOut.
                                itemId = AddKeepOut(geometry, objShapeElement.id);
                                itemType = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.enKeepoutGM2:
                                itemId = AddKeepOut(geometry, objShapeElement.id);
                                itemType = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.enKeepoutPins:
                                itemId = AddKeepOut(geometry, objShapeElement.id);
                                itemType = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.enKeepoutOutlineFlex:
                                itemId = AddKeepOut(geometry, objShapeElement.id);
                                itemType = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.enKeepoutPinsGM2:
                                itemId = AddKeepOut(geometry, objShapeElement.id);
                                itemType = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.enKeepoutPinsFlex:
                                itemId = AddKeepOut(geometry, objShapeElement.id);
                                itemType = "KEEPOUT";
                                break;
                            case clsBaseComponent.ComponentType.enComponent:
                                // Component and package-cell geometries share AddComponent and the
                                // COMPONENT item type.
                                itemId = AddComponent(geometry, objShapeElement.id);
                                itemType = "COMPONENT";
                                break;
                            case clsBaseComponent.ComponentType.enPackageCell:
                                itemId = AddComponent(geometry, objShapeElement.id);
                                itemType = "COMPONENT";
                                break;
                            case clsBaseComponent.ComponentType.enPlacementGroupArea:
                                // Placement group areas are defined by AddPlacementGroupArea_New.
                                itemId = AddPlacementGroupArea_New(geometry, objShapeElement.id);
                                itemType = "PlacementGroupArea";
                                break;
                            default:
                                break;
                        }
                        // exit after loop if ECAD geometry. This will add all the ECAD layers to the stratum
                        if (addBaseShape == true || geometry.Type != clsBaseComponent.ComponentType.enBoard)
                        {
                            // The board geometry item has the fixed number RBGEOM with sequence 1
                            // and references the stratum.
                            if (clsBaseComponent.ComponentType.enBoard == geometry.Type)
                            {
                                // Create item with identifier revision='1'
                                objItem = new EDMDItem(prefix + "ITEM", "PCB",
                                    GetItemDescription(geometry.Type, "GEOMETRY"), "single", new EDMDIdentifier(scope, "RBGEOM", 1, 0, 1), itemId, baseLine);
                                objItem.BaseLine = null;    // Not used
                            }
                            else if (clsBaseComponent.ComponentType.enComponent == geometry.Type || clsBaseComponent.ComponentType.enPackageCell == geometry.Type)
                            {
                                // ECAD Component has multiple instances and no name
                                // Create item with identifier revision='1'

                                clsComponent comp = (clsComponent)component;
                                {
                                    
                                        // Numbered by itemNumber and built with no reference to a
                                        // defining element.
                                        objItem = new EDMDItem(prefix + "ITEM", itemNumber.ToString(),
                                          "Component_Pin_1", "single", new EDMDIdentifier(scope, itemNumber.ToString(), 1, 0, 1),
                                          null, baseLine);
                                        objItem.BaseLine = null;    // Not used
                                }
                                
                            }
                            else if (clsBaseComponent.ComponentType.enKeepout == geometry.Type ||
                                  clsBaseComponent.ComponentType.enKeepoutGM1 == geometry.Type ||
                                  clsBaseComponent.ComponentType.enKeepoutPins == geometry.Type ||
                                  clsBaseComponent.ComponentType.enKeepoutOutlineFlex == geometry.Type ||
                                  clsBaseComponent.ComponentType.enKeepoutGM2 == geometry.Type ||
                                  clsBaseComponent.ComponentType.enKeepoutPinsGM2 == geometry.Type ||
                                  clsBaseComponent.ComponentType.enKeepoutPinsFlex == geometry.Type ||
                                  clsBaseComponent.ComponentType.enKeepin == geometry.Type ||
                                  clsBaseComponent.ComponentType.enKeepoutOutlineGM2 == geometry.Type ||
                                  clsBaseComponent.ComponentType.enBodyOutline == geometry.Type)
                            {
                                // Create item with identifier revision='1'
                                objItem = new EDMDItem(prefix + "ITEM", "PCB",
                                    GetItemDescription(geometry.Type, "GEOMETRY"), "single",
                                    new EDMDIdentifier(scope, "RBGEOM", 1, 0, 1), itemId,
                                    false);

                            }
                            else if (clsBaseComponent.ComponentType.enPlacementGroupArea == geometry.Type)
                            {
                                // Uses the fixed id PGAITEM with no prefix and the number PGAGEOM.
                                objItem = new EDMDItem("PGAITEM", "NEW PLACEMENT GROUP AREA",
                                    GetItemDescription(geometry.Type, "GEOMETRY"), "single",
                                    new EDMDIdentifier(scope, "PGAGEOM", 1, 0, 1), itemId,
                                    baseLine);
                                objItem.BaseLine = null;

                            }
                            else
                            {
                                // Create item with sequence='n'
                                objItem = new EDMDItem(prefix + "ITEM", "PCB",
                                    GetItemDescription(geometry.Type, "GEOMETRY"), "single",
                                    new EDMDIdentifier(scope, "RBGEOM", 1, 0, sequence), itemId,
                                    baseLine);
                            }
                            // The geometry item is appended once per call, and clearing
                            // addBaseShape prevents a second one for later board extrusions.
                            EDMD.Common.AddItem<EDMDItem>(ref this.Item5, objItem, prefix + "ITEM", true);
                            addBaseShape = false;
                        }
                        // Only a board keeps looping, so that each of its lowest extrusions
                        // reaches its stratum.
                        if (itemType != "BOARD")
                        {
                            // exit after the fist extrusion. This will loop only with an ECAD geometry
                            break;
                        }
                    }
                }
                // Without instances, only the shapes and the geometry item are written.
                if (instances == null)
                {
                    return;
                }
                // Components get a package-cell item numbered by part number and named through
                // PackageName. It is used as brdItem for the instance unless the shared assembly
                // item is being created in this call.
                if (geometry.Type == clsBaseComponent.ComponentType.enComponent || geometry.Type == clsBaseComponent.ComponentType.enPackageCell)
                {
                    //If we have an ECAD component create an MCAD board to transform and reference the instance of this component
                    string id = ((clsComponent)component).PartNumber;
                    //Create a new item with unique identifier
                    brdItem = new EDMDItem(prefix + "ITEM", "Package Cell",
                        GetItemDescription(geometry.Type, "GEOMETRY"), "single", new EDMDIdentifier(scope, id, 1, 0, 1), itemId,
                        baseLine);

                    brdItem.PackageName = new EDMDName();
                    brdItem.PackageName.SystemScope = "MCADSYSTEM";
                    brdItem.PackageName.ObjectName = ((clsComponent)component).Name;
                    brdItem.BaseLine = null;
                }
                else if (geometry.Type == clsBaseComponent.ComponentType.enPlacementGroupArea)
                {
                    // A placement group area is keyed on its first instance's ID and assembled to
                    // TOP or BOTTOM according to that instance's side.
                    string id = "";
                    if (geometry.Instances != null)
                    {
                        id = geometry.Instances[0].ID;
                    }
                    brdItem = new EDMDItem("ITEM", "PCB",
                        "NEW PLACEMENT GROUP AREA", "assembly",
                        new EDMDIdentifier("MCADSYSTEM", id, 1, 0, 1), "",
                        baseLine);
                    brdItem.AssembleToName = "TOP";

                    if (!(geometry.Instances[0].OnTop))
                    {
                        brdItem.AssembleToName = "BOTTOM";
                    }

                }
                //Loop on all geometry instances
                foreach (clsInstance inst in instances)
                {
                    // Filtered-out instances are skipped, but the component break below still ends
                    // the loop after the first instance.
                    if (!inst.IsFilteredOut())
                    {
                        // A counter on this object that keeps rising across calls, so generated
                        // IDs stay unique within the data set.
                        noInstances++;
                        if (brdAssyItem == null || itemType == "BOARD")
                        {
                            if (brdAssyItem == null)
                            {
                                // The first call to reach an instance creates the shared assembly
                                // item, numbered from bi. AssembleToName records the layer count,
                                // for example 4 layers gives layers_1_span_4. Board instances then
                                // reuse this single item.
                                brdAssyItem = new EDMDItem("ITEM", "PCB",
                                   "BOARD ASSEMBLY", "assembly",
                                   new EDMDIdentifier(scope, bi.ToString(), 1, 0, 1), "",
                                   baseLine);
                                brdAssyItem.AssembleToName = "layers_1_span_" + objLayers.Length.ToString();
                            }
                            brdItem = brdAssyItem;
                        }
                        else if (geometry.Type != clsBaseComponent.ComponentType.enComponent
                            && geometry.Type != clsBaseComponent.ComponentType.enPackageCell
                            && geometry.Type != clsBaseComponent.ComponentType.enPlacementGroupArea)
                        {   //Non board geometries reference the board with a unique id

                            // The generated ID is written back to the instance. For example, eId
                            // K1 with a counter of 3 gives K1::3, and without an eId the name
                            // takes its place.
                            if (String.IsNullOrEmpty(inst.ID))
                            {
                                if (eId != "")
                                {
                                    inst.ID = eId + "::" + noInstances.ToString();
                                }
                                else
                                {
                                    inst.ID = name + "::" + noInstances.ToString();
                                }
                            }
                            // Every other instance gets its own copy of the assembly item, keyed
                            // on the instance ID.
                            brdItem = brdAssyItem.Copy(inst.ID);

                            // The identifier scope follows the instance owner. A baseline
                            // overrides it to MCADSYSTEM just below.
                            if (inst.Owner == cwUDTDEF.clsInstance.InstanceOwner.enECAD)
                            {
                                brdItem.Identifier.SystemScope = "ECADSYSTEM";
                            }
                            else if (inst.Owner == cwUDTDEF.clsInstance.InstanceOwner.enMCAD)
                            {
                                brdItem.Identifier.SystemScope = "MCADSYSTEM";
                            }
                            else
                            {
                                brdItem.Identifier.SystemScope = "COMMON";
                            }

                            if (baseLine)
                            {
                                // If we have a new board outline, we will need the baseline
                                //  to reference this geometry. Set the id as MCADSYSTEM.
                                //  This means that the brd item will override this "base data-set"
                                //  If the new item exist in the base data-set, it will just bee ignored
                                brdItem.Identifier.SystemScope = "MCADSYSTEM";
                            }
                            // For a moved instance outside the new project mode, sequence 0 is
                            // written as sequence 1 and later sequences as 0.
                            if (inst.Changed == clsInstance.InstanceChanged.enMoved)
                            {
                                if (clsOptions.Instance.UseNewIDX3Project)
                                {
                                    //Use the version sequence when inst changed. 
                                    //if delete or move on MCAD w/o use changes phase, the only sequence that needs to show this change is the latest seq
                                    brdItem.Identifier.Sequence = sequence;
                                }
                                else if (sequence == 0)
                                {
                                    brdItem.Identifier.Sequence = 1; // This will only occur with real ECAD or refDes
                                }
                                else
                                {
                                    // always use 0 for the "deleted" brd item
                                    brdItem.Identifier.Sequence = 0;
                                }
                            }
                            else
                            {
                                brdItem.Identifier.Sequence = sequence;
                            }

                            //Bodyoutline and Keepouts we have to update the basic item description
                            if (geometry.Type == clsBaseComponent.ComponentType.enBodyOutline ||
                                geometry.Type == clsBaseComponent.ComponentType.enKeepout ||
                                geometry.Type == clsBaseComponent.ComponentType.enKeepin ||
                                geometry.Type == clsBaseComponent.ComponentType.enKeepoutGM1 ||
                                geometry.Type == clsBaseComponent.ComponentType.enKeepoutGM2 ||
                                geometry.Type == clsBaseComponent.ComponentType.enKeepoutPins ||
                                geometry.Type == clsBaseComponent.ComponentType.enKeepoutOutlineFlex ||
                                geometry.Type == clsBaseComponent.ComponentType.enKeepoutPinsGM2 ||
                                geometry.Type == clsBaseComponent.ComponentType.enKeepoutPinsFlex ||
                                geometry.Type == clsBaseComponent.ComponentType.enKeepoutOutlineGM2
                                )
                            {
                                // The baseline overrides the sequence chosen above to 1.
                                if (baseLine)
                                {
                                    // baseline with MCADSystem sould always be 1
                                    brdItem.Identifier.Sequence = 1;
                                }
                                brdItem.Description = GetItemDescription(geometry.Type, "ASSEMBLY");
                            }

                        }

                        // Only later sequences of a change set carry an accept or reject state.
                        // Anything other than accepted or rejected maps to Baseline.
                        if (!baseLine && sequence != 0)
                        {
                            brdItem.SetAccept(inst.Status, revStatus);
                            if (inst.Status == clsInstance.RevisionStatus.enAccepted)
                            {
                                acceptState = EDMDChange.EDMDTransactionStateEnum.Accept;
                            }
                            else if (inst.Status == clsInstance.RevisionStatus.enRejected)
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
                            // Non-child items look up their change by identifier in the whole
                            // change set.
                            if (!isChild)
                            {
                                // at this point it has all possible named
                                objChange = changes.FindChangeByIdentifier(brdItem.Identifier);
                            }
                            else
                            {
                                objChange = null;
                                // Children search only the changes associated with objCompInst and
                                // take the first change of the first entry that carries this
                                // identifier.
                                foreach (EDMDAbstractChange chan in (List<object>)objCompInst.compAssociatedChanges)
                                {
                                    if (chan.HasIdentifier(brdItem.Identifier))
                                    {
                                        objChange = chan.Change[0];
                                        break;
                                    }
                                }
                            }
                            if (objChange == null)
                            {
                                // When no change matches, a new one is created for this identifier
                                // and its first change is used.
                                objChange = changes.AddChange("", UDTOwnerToString(inst.Owner), brdItem.Identifier, objCompInst, isChild).GetFirstChange();
                            }
                        }
                        if (objChange != null)
                        {
                            // Sequence 0 fills the predecessor side. A deleted instance gets no
                            // predecessor, except for version 3.0.
                            if (sequence == 0)
                            {
                                // In a change data-set store the previous item information if applicable.
                                if ((inst.Changed != cwUDTDEF.clsInstance.InstanceChanged.enDeleted || version == Namespaces.EDMDSchemaVersion.v30))
                                    objChange.PredecessorItem = brdItem.Identifier.ToPredecessorItem();
                            }
                            else
                            {
                                // In a change data-set store the previous item information if applicable.
                                objChange.NewItem = brdItem.Identifier.ToNewItem();
                                // If the instance contains changes, then store that to changes under deleted instance name, keys:
                                // SourceComponentRevision
                                // SourceComponentObjectName
                                // SourceComponentObjectId
                                if (inst.Changed == clsInstance.InstanceChanged.enMoved)
                                {
                                    // Instace has changes
                                    objChange.DeletedInstanceName = brdItem.Identifier.ToDeletedInstanceName();
                                }
                            }
                            // With no transaction ID given, one is derived from the instance. Each
                            // branch pairs that ID with either the given history records or
                            // records looked up by the instance's EDMDAssemblyID.
                            if (transactionID == "")
                            {
                                // Without an item type, the transaction type is derived from the
                                // geometry's instance type.
                                if (String.IsNullOrEmpty(itemType) && geometry != null)
                                {
                                    if (histRecords == null)
                                    {
                                        objChange.SetProperties(
                                        GetTransactionIdByEDMAssyId(inst),
                                        UDTOwnerToString(inst.Owner),
                                        "SolidWorks",
                                        "",
                                        "",
                                        EDMDChange.EDMDTransactionType.FromGeometryType(
                                            GetInstanceType(geometry)),
                                        acceptState,
                                        GetHistoryRecordsFromChangesById(inst.EDMDAssemblyID),
                                        clsBaseComponent.ComponentType.enUnknown,
                                       false);
                                    }
                                    else
                                    {
                                        objChange.SetProperties(
                                       GetTransactionIdByEDMAssyId(inst),
                                       UDTOwnerToString(inst.Owner),
                                       "SolidWorks",
                                       "",
                                       "",
                                       EDMDChange.EDMDTransactionType.FromGeometryType(
                                           GetInstanceType(geometry)),
                                       acceptState,
                                       histRecords,
                                       clsBaseComponent.ComponentType.enUnknown,
                                      false);
                                    }
                                }
                                else
                                {
                                    if (histRecords == null)
                                    {
                                        objChange.SetProperties(
                                        GetTransactionIdByEDMAssyId(inst),
                                        UDTOwnerToString(inst.Owner),
                                        "SolidWorks",
                                        "",
                                        "",
                                        EDMDChange.EDMDTransactionType.FromGeometryType(itemType),
                                        acceptState,
                                        GetHistoryRecordsFromChangesById(inst.EDMDAssemblyID),
                                        clsBaseComponent.ComponentType.enUnknown,
                                       false);
                                    }
                                    else
                                    {
                                        objChange.SetProperties(
                                        GetTransactionIdByEDMAssyId(inst),
                                        UDTOwnerToString(inst.Owner),
                                        "SolidWorks",
                                        "",
                                        "",
                                        EDMDChange.EDMDTransactionType.FromGeometryType(itemType),
                                        acceptState,
                                        histRecords,
                                        clsBaseComponent.ComponentType.enUnknown,
                                       false);
                                    }
                                }
                            }
                            else
                            {
                                // A given transaction ID is used as it stands, with the type taken
                                // from itemType.
                                if (histRecords == null)
                                {
                                    objChange.SetProperties(
                                    transactionID,
                                    UDTOwnerToString(inst.Owner),
                                    "SolidWorks",
                                    "",
                                    "",
                                    EDMDChange.EDMDTransactionType.FromGeometryType(itemType),
                                    acceptState,
                                    GetHistoryRecordsFromChangesById(inst.EDMDAssemblyID),
                                    clsBaseComponent.ComponentType.enUnknown,
                                   false);
                                }
                                else
                                {
                                    objChange.SetProperties(
                                    transactionID,
                                    UDTOwnerToString(inst.Owner),
                                    "SolidWorks",
                                    "",
                                    "",
                                    EDMDChange.EDMDTransactionType.FromGeometryType(itemType),
                                    acceptState,
                                    histRecords,
                                    clsBaseComponent.ComponentType.enUnknown,
                                   false);
                                }
                            }
                        }
                        // Add the board item
                        EDMD.Common.AddItem<EDMDItem>(ref this.Item5, brdItem, "ITEM", true);

                        // When false (sequence 0 with a purely added instance), the board item is
                        // written without an item instance.
                        if (addItem)
                        {
                            // Create the item instance and reference the geometry item
                            switch (itemType)
                            {
                                case "HOLE":
                                    // Hole positions are converted from metric and rotations from
                                    // degrees into the output units. The instance references the
                                    // geometry item.
                                    brdItem.ItemInstance = new
                                        EDMDItemInstance(objItem.id, new EDMDName(scope, brdItem.Identifier.Number),
                                        ConvertUnits(inst.Xpos, UnitsEnum.Metric, units),
                                        ConvertUnits(inst.Ypos, UnitsEnum.Metric, units),
                                        ConvertAngularUnits(inst.Rotation, AngularUnitsEnum.Degs, angUnits),
                                        scope, geometry.Name, geometry.ID, version, angUnits);
                                    // Non-via holes carry the associated part stored on the hole
                                    // geometry.
                                    if (geometry.Type != clsBaseComponent.ComponentType.enVia)
                                    {
                                        //We stored a previously checked ID in the GetIdsFromChangeCluster, use that to display the correct NETLIST to idx3
                                        brdItem.ItemInstance.AssociatedPart = ((clsHole)geometry).AssociatedPart;
                                    }
                                      
                                    break;
                                case "KEEPOUT":
                                    //gets keepout type....mainly to deteremine whether it's keepout or keepin
                                    clsKeepout keepout = (clsKeepout)(component);

                                    // A keepout instance carries the geometry height and the
                                    // component's routing layers, upper-cased.
                                    brdItem.ItemInstance = new EDMDItemInstance(
                                        objItem.id,
                                        new EDMDName(scope, brdItem.Identifier.Number),
                                        GetInstanceType(geometry.Type),
                                        ConvertUnits(geometry.Height, UnitsEnum.Metric, units),
                                        scope,
                                        keepout.RoutingLayersAsString().ToUpper());

                                    break;
                                case "BOARD":
                                    if (clsOptions.Instance.UseNewIDX3Project)
                                    {
                                        // Height is the full layer span minus any MCAD layers at
                                        // the bottom or top. For example, a span of 0 to 1.8 with
                                        // both outer layers MCAD at 0.1 each gives 1.6.
                                        double height = geometry.parentobjECAD.Layers[geometry.parentobjECAD.Layers.Length - 1].upperBound - geometry.parentobjECAD.Layers[0].lowerBound;
                                        if (geometry.parentobjECAD.Layers != null && geometry.parentobjECAD.Layers.Length > 1)
                                        {
                                            if (geometry.parentobjECAD.Layers[0].type == clsLayer.layerType.enMCAD)
                                            {
                                                height -= geometry.parentobjECAD.Layers[0].height;
                                            }
                                            if (geometry.parentobjECAD.Layers[geometry.parentobjECAD.Layers.Length - 1].type == clsLayer.layerType.enMCAD)
                                            {
                                                height -= geometry.parentobjECAD.Layers[geometry.parentobjECAD.Layers.Length - 1].height;
                                            }
                                        }
                                        
                                        //negative heights to ECAD layers mess up the stackup.
                                        brdItem.ItemInstance = EDMDItemInstance.GetDefaultBoardInstance(ConvertUnits(height, UnitsEnum.Metric, units),
                                                bi, objItem.id, scope, version);
                                    } else {
                                        //negative heights to ECAD layers mess up the stackup.
                                        brdItem.ItemInstance = EDMDItemInstance.GetDefaultBoardInstance(ConvertUnits(geometry.Height, UnitsEnum.Metric, units),
                                                bi, objItem.id, scope, version);
                                    }
                                   
                                    break;
                                case "COMPONENT":
                                    // Bottom-side instances are assembled with 1. When bottom
                                    // components are rotated, v12 negates the rotation, and other
                                    // versions take the absolute rotation and turn it by 180. For
                                    // example, 90 becomes 270 and 200 becomes 20.
                                    rOffset = inst.Rotation;
                                    if (inst.OnTop)
                                    {
                                        assemble = 0;
                                    }
                                    else
                                    {
                                        assemble = 1;
                                        //correct rotation for reverse BOM
                                        if (EDMDMain.rotateBottomComponents)
                                        {
                                            //move matrix back to moved position before we apply reverse BOM
                                            if (EDMDMain.Version == Namespaces.EDMDSchemaVersion.v12)
                                            {
                                                rOffset = -inst.Rotation;
                                            }
                                            else
                                            {
                                                //currRot-prevRot:
                                                rOffset = EDMDTransformation.GetAbsRotation(rOffset, AngularUnitsEnum.Degs);
                                                if (rOffset >= 180)
                                                {
                                                    rOffset -= 180;
                                                }
                                                else
                                                {
                                                    rOffset += 180;
                                                }
                                            }
                                        }
                                    }
                                    // With deltas in use, the offsets become the instance's delta
                                    // location and delta rotation in place of the shape offsets.
                                    if (useDelta)
                                    {
                                        xOffset = inst.dLocation.Xpos;
                                        yOffset = inst.dLocation.Ypos;
                                        angOffset = inst.dLocation.Rotation;
                                    }
                                    if (geometry.Type != clsBaseComponent.ComponentType.enComponent && geometry.Type != clsBaseComponent.ComponentType.enPackageCell)
                                    {
                                        objItem.SetProperties(component.PartNumber, component.Name, scope, version);
                                        EDMD.Common.AddItem<EDMDUserProperty>(ref objItem.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "HEIGHT"), ConvertUnits(component.Height, UnitsEnum.Metric, units).ToString()), "", false);

                                        brdItem.ItemInstance = new EDMDItemInstance(
                                            objItem.id,
                                            new EDMDName(scope, brdItem.Identifier.Number),
                                            ConvertUnits(inst.Xpos + xOffset, UnitsEnum.Metric, units),
                                            ConvertUnits(inst.Ypos + yOffset, UnitsEnum.Metric, units),
                                            ConvertAngularUnits(rOffset + angOffset, AngularUnitsEnum.Degs, angUnits),
                                            assemble,
                                            inst.RefDes,
                                            component.PartNumber,
                                            component.Name,
                                            inst.OnTop,
                                            0,
                                            scope,
                                            angUnits,
                                            version);
                                        if (component.parentobjECAD != null && component.parentobjECAD.nLayers > 1)
                                        {
                                            brdItem.ItemInstance.SetStratumName(component.parentobjECAD.Layers[inst.Location.layer].name, scope);
                                        }
                                    }
                                    else
                                    {
                                        //Negative layers are ECAD components that are in reverse stackup.. old PCBs have the same stackup structure?
                                        EDMDItemInstance packageInstance = new
                                         EDMDItemInstance(
                                             objItem.id,
                                             new EDMDName(scope, itemNumber.ToString()),
                                             ConvertUnits(objArgInst.Xpos + xOffset, UnitsEnum.Metric, units),
                                             ConvertUnits(objArgInst.Ypos + yOffset, UnitsEnum.Metric, units),
                                             ConvertAngularUnits(rOffset + angOffset, AngularUnitsEnum.Degs, angUnits),
                                             assemble,
                                             "",
                                             component.PartNumber,
                                             component.Name,
                                             objArgInst.OnTop,
                                             0,
                                             scope,
                                             angUnits,
                                             version);
                                        // The package instance is placed at objArgInst plus the
                                        // offsets, named by itemNumber, and added to the item's
                                        // instance list instead of ItemInstance.
                                        packageInstance.Name = itemNumber.ToString();
                                        brdItem.nItemInstances.Add(packageInstance);

                                    }
                                    break;
                                case "PlacementGroupArea":
                                    // The side comes from the first geometry instance, whichever
                                    // instance is being processed.
                                    string side = "TOP";
                                    if (!geometry.Instances[0].OnTop)
                                    {
                                        side = "BOTTOM";
                                    }
                                    brdItem.ItemInstance = new
                                    EDMDItemInstance(objItem.id,
                                    new EDMDName(scope, brdItem.Identifier.Number),
                                    GetInstanceType(geometry.Type),
                                    ConvertUnits(geometry.Height, UnitsEnum.Metric, units),
                                        scope,
                                        side);

                                    // The placement group area gets an identity rotation matrix
                                    // with zero translation.
                                    brdItem.ItemInstance.Transformation = new EDMDTransformation();
                                    brdItem.ItemInstance.Transformation.xx = "1";
                                    brdItem.ItemInstance.Transformation.xy = "0";
                                    brdItem.ItemInstance.Transformation.xz = "0";
                                    brdItem.ItemInstance.Transformation.yx = "0";
                                    brdItem.ItemInstance.Transformation.yy = "1";
                                    brdItem.ItemInstance.Transformation.yz = "0";
                                    brdItem.ItemInstance.Transformation.zx = "0";
                                    brdItem.ItemInstance.Transformation.zy = "0";
                                    brdItem.ItemInstance.Transformation.zz = "1";
                                    brdItem.ItemInstance.Transformation.dx = new EDMDLengthProperty(0);
                                    brdItem.ItemInstance.Transformation.dy = new EDMDLengthProperty(0);
                                    brdItem.ItemInstance.Transformation.dz = new EDMDLengthProperty(0);

                                    break;
                                default:
                                    break;
                            }
                        }
                    }
                        // Components and package cells handle only the first instance in the list.
                        // Other instances come through objArgInst and instNumber on separate
                        // calls.
                        if (geometry.Type == clsBaseComponent.ComponentType.enComponent ||
                            geometry.Type == clsBaseComponent.ComponentType.enPackageCell)
                        {
                            break;
                        }
                }
                if (geometry.Type == clsBaseComponent.ComponentType.enComponent || geometry.Type == clsBaseComponent.ComponentType.enPackageCell)
                {
                    //add ECAD component, referenced from above
                    {
                        // The wrapping item is numbered from the geometry ID and the instance at
                        // the 1-based instNumber. For example, geometry G7 with instance ID I2
                        // gives SW::G7::I2.
                        string boardid = "SW::" + geometry.ID + "::" + component.Instances[instNumber - 1].ID;
                        EDMDItem tempItem = new EDMDItem("", "PCB",
                            "NEW BOARD DESCRIPTION", "assembly",
                            new EDMDIdentifier(scope, boardid, 1, 0, 1), itemId,
                            baseLine);

                        string id = "";
                        // objItem stays null when no shapes were written (sequence 0), and the
                        // instance then references an empty id.
                        if (objItem != null)
                        {
                            id = objItem.id;
                        }
                        // Transform to part
                        EDMDItemInstance tempItemInstance = new EDMDItemInstance(
                            id,
                            new EDMDName(scope, boardid),
                            ConvertUnits(objArgInst.Xpos + xOffset, UnitsEnum.Metric, units),
                            ConvertUnits(objArgInst.Ypos + yOffset, UnitsEnum.Metric, units),
                            ConvertAngularUnits(objArgInst.Rotation + angOffset, AngularUnitsEnum.Degs, angUnits),
                            assemble,
                            "",
                            component.PartNumber,
                            component.Name,
                            objArgInst.OnTop,
                            0,
                            scope,
                            angUnits,
                            version);

                        // Five user properties: reference designator, part number, package name,
                        // side and a placed flag.
                        tempItemInstance.UserProperty = new EDMDUserProperty[5];
                        tempItemInstance.UserProperty[0] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "REFDES"), objArgInst.RefDes);
                        tempItemInstance.UserProperty[1] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "PARTNUM"), component.PartNumber);
                        tempItemInstance.UserProperty[2] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "PKGNAME"), component.Name);
                        if (objArgInst.OnTop)
                        {
                            tempItemInstance.UserProperty[3] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "SIDE"), "TOP");
                        }
                        else
                        {
                            tempItemInstance.UserProperty[3] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "SIDE"), "BOTTOM");
                        }
                        tempItemInstance.UserProperty[4] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "PLACED"), "true");
                        //EDMDname name needs to be null to match old MD arbortext output.
                        tempItemInstance.Name = null;
                        // Points the wrapper's instance at the package-cell item built above.
                        tempItemInstance.Item = brdItem.id;
                        tempItem.nItemInstances.Add(tempItemInstance);
                        // The layer index is 0-based on the instance, so layer 0 gives
                        // INNER_LAYER_1.
                        tempItem.AssembleToName = "INNER_LAYER_" + (objArgInst.Location.layer + 1); ;

                        EDMD.Common.AddItem<EDMDItem>(ref this.Item5, tempItem, "ITEM", true);
                    }
                }
            }
        }
    }
}
