/*
 * Builds the board-level content of an EDMD data set body from geometry objects. It maps component
 * types to instance-type and purpose strings and appends keep-ins, keep-outs, strata,
 * inter-stratum features, holes, assembly components and functional item shapes to this object's
 * growing arrays, mostly returning the id each new element ends up with. The two board routines
 * walk a geometry's extrusions. Each extrusion becomes a shape element, bound either to a fresh
 * board stratum or to a cutout inter-stratum feature, and each pass adds a single geometry item
 * plus a "BOARD ASSEMBLY" item whose instance points at it. AddChangedBoardItem can also write one
 * change record per extrusion, with transaction data and history records taken from
 * mPreviousChanges. All of these share the arrays Item5, Stratum5, InterStratumFeature5 and their
 * siblings, so call order decides element order and array-length-based numbering.
 */
using System;
using System.Xml.Serialization;
using System.Collections.Generic;
using System.ComponentModel;
using cwUDTDEF;

namespace LORRELIO
{
    public partial class EDMDDataSetBody : EDMDBase
    {
        /// <summary>
        /// Maps a component type to the instance-type label that the board routines hand to
        /// UDTExtrusionToShape. Several types share a label: BOARDOUTLINECUTOUTOBSTRUCT,
        /// ROUTEOUTLINEOBSTRUCT and VIAOBSTRUCT all give "ROUTE OBSTRUCT", and OBSTRUCT and
        /// PRIMITIVECOMPONENT both give "Reusable Padstack". Any value not listed falls to the
        /// default and yields an empty string.
        /// </summary>
        private string GetInstanceType(clsBaseComponent.ComponentType geoType)
        {
            switch (geoType)
            {
                case clsBaseComponent.ComponentType.ANNOTATION:
                    return "ANNOTATION";
                case clsBaseComponent.ComponentType.BOARDOUTLINE:
                    return "BOARDOUTLINE";
                case clsBaseComponent.ComponentType.BOARDOUTLINECUTOUT:
                    return "ROUTEOUTLINE";
                case clsBaseComponent.ComponentType.BOARDOUTLINECUTOUTOBSTRUCT:
                    return "ROUTE OBSTRUCT";
                case clsBaseComponent.ComponentType.Component:
                    return "ELECTRIC COMPONENT";
                case clsBaseComponent.ComponentType.FILLEDAREA:
                    return "FILLED AREA";
                case clsBaseComponent.ComponentType.HOLECOMPONENT:
                    return "HOLE OBSTRUCT";
                case clsBaseComponent.ComponentType.MechanicalComponent:
                    return "MECHANICAL COMPONENT";
                case clsBaseComponent.ComponentType.OBSTRUCT:
                    return "Reusable Padstack";
                case clsBaseComponent.ComponentType.OBSTRUCTOUTLINE:
                    return "OTHER OUTLINE";
                case clsBaseComponent.ComponentType.PAD:
                    return "PAD";
                case clsBaseComponent.ComponentType.PANEL:
                    return "PANEL";
                case clsBaseComponent.ComponentType.PIN:
                    return "PIN";
                case clsBaseComponent.ComponentType.PRIMITIVECOMPONENT:
                    return "Reusable Padstack";
                case clsBaseComponent.ComponentType.ROUTEOUTLINE:
                    return "ROUTE OUTLINE";
                case clsBaseComponent.ComponentType.ROUTEOUTLINEOBSTRUCT:
                    return "ROUTE OBSTRUCT";
                case clsBaseComponent.ComponentType.SILKOBSTRUCT:
                    return "SILK OBSTRUCT";
                case clsBaseComponent.ComponentType.TESTPOINTOBSTRUCT:
                    return "TESTPOINT OBSTRUCT";
                case clsBaseComponent.ComponentType.TRACE:
                    return "TRACE";
                case clsBaseComponent.ComponentType.TRACEOBSTRUCT:
                    return "TRACE OBSTRUCT";
                case clsBaseComponent.ComponentType.UNKNOWN:
                    return "UNKNOWN";
                case clsBaseComponent.ComponentType.VIAOBSTRUCT:
                    return "ROUTE OBSTRUCT";
                case clsBaseComponent.ComponentType.PlacementGroupArea:
                    return "Placement Group Area";
                default:
                    return "";
            }
        }


        /// <summary>
        ///    Converts the component type to a purpose for a keepin/keepout
        /// </summary>
        /// <param name="geoType">The component type</param>
        /// <returns></returns>
        private string GetPurpose(clsBaseComponent.ComponentType geoType)
        {
            // Only nine types get a purpose. Both board-cutout types give "ComponentPlacement",
            // both route-outline types give "Route", and HOLECOMPONENT gives "Pad". Every other
            // type, BOARDOUTLINE included, yields an empty string, which AddKeepIn and AddKeepOut
            // pass into the new element unchanged.
            switch (geoType)
            {
                case clsBaseComponent.ComponentType.BOARDOUTLINECUTOUT:
                    return "ComponentPlacement";
                case clsBaseComponent.ComponentType.BOARDOUTLINECUTOUTOBSTRUCT:
                    return "ComponentPlacement";
                case clsBaseComponent.ComponentType.VIAOBSTRUCT:
                    return "Via";
                case clsBaseComponent.ComponentType.TRACEOBSTRUCT:
                    return "Trace";
                case clsBaseComponent.ComponentType.ROUTEOUTLINE:
                    return "Route";
                case clsBaseComponent.ComponentType.ROUTEOUTLINEOBSTRUCT:
                    return "Route";
                case clsBaseComponent.ComponentType.SILKOBSTRUCT:
                    return "Silk";
                case clsBaseComponent.ComponentType.TESTPOINTOBSTRUCT:
                    return "TestPoint";
                case clsBaseComponent.ComponentType.HOLECOMPONENT:
                    return "Pad";
                default:
                    return "";
            }
        }

        /// <summary>
        /// Builds a keep-in named after the geometry, with the purpose derived from its type and a
        /// reference to the already created shape element shapeId.
        /// </summary>
        private string AddKeepIn(clsBaseComponent geometry, string shapeId)
        {
            EDMDKeepIn newKeepIn = new EDMDKeepIn("KEEPIN", geometry.Name, GetPurpose(geometry.Type), shapeId);
            // Appends to KeepIn5 under the "KEEPIN" prefix. The id is read only after this append,
            // so the caller gets whatever id the element carries once it sits in the array.
            EDMD.Common.AddItem(ref this.KeepIn5, newKeepIn, "KEEPIN", true);
            return newKeepIn.id;
        }

        /// <summary>
        /// Returns the stratum that should own an extrusion's shape. When no strata exist yet, it
        /// creates a new board stratum from shapeId and returns at once. Otherwise it looks for a
        /// stratum matching both zMin and zMax, then one matching zMin alone, and creates a new one
        /// only if both lookups fail.
        /// </summary>
        private EDMDStratum AddBoard(clsExtrusion ext, string shapeId)
        {
            EDMDStratum newStratum = null;
            bool bFound = false;

            if (this.Stratums() == null)
            {
                newStratum = new EDMDStratum("BOARDSTM", shapeId, "DesignLayerStratum", "PrimarySurface");
                EDMD.Common.AddItem(ref this.Stratum5, newStratum, "BOARDSTM", true);
            }
            else
            {
                // The exact-bounds lookup runs before the lower-bound lookup, so a stratum
                // spanning the same z range is preferred over one that merely starts at the same
                // height.
                newStratum = this.GetStratumByBounds(ext.zMin, ext.zMax);
                if (newStratum == null)
                {
                    newStratum = this.GetStratumByLowerBound(ext.zMin);
                }
                if (newStratum == null)
                {
                    newStratum = new EDMDStratum("BOARDSTM", shapeId, "DesignLayerStratum", "PrimarySurface");
                    EDMD.Common.AddItem(ref this.Stratum5, newStratum, "BOARDSTM", true);
                }
                // check to see if this shape ID is already attached to the stratum
                for (int i = 0; i < newStratum.ShapeElement.GetLength(0); ++i)
                {
                    // A duplicate check keeps each shape id listed at most once per stratum. For
                    // example, ShapeElement ["S1"] with shapeId "S1" stays unchanged, while
                    // shapeId "S2" grows it to ["S1","S2"].
                    if (newStratum.ShapeElement[i] == shapeId)
                    {
                        bFound = true;
                        break;
                    }
                }
                // resize the array to accomodate the new shape element id and add the new id
                if (false == bFound)
                {
                    Array.Resize(ref newStratum.ShapeElement, newStratum.ShapeElement.GetLength(0) + 1);
                    newStratum.ShapeElement[newStratum.ShapeElement.GetLength(0) - 1] = shapeId;
                }
            }
            return newStratum;
        }

        //Added to handle returning a new BOARDSTM everytime we need to add substrate
        private EDMDStratum AddBoard_New(clsExtrusion ext, string shapeId)
        {
            // Unlike AddBoard, this never searches existing strata, so every call appends another
            // "BOARDSTM" stratum to Stratum5. Callers rely on this to give each board outline its
            // own stratum.
            EDMDStratum newStratum = null;
            newStratum = new EDMDStratum("BOARDSTM", shapeId, "DesignLayerStratum", "PrimarySurface");
            EDMD.Common.AddItem(ref this.Stratum5, newStratum, "BOARDSTM", true);
            return newStratum;
        }

        //Added to keep tracking of the multiple ISF that needs to be added
        private EDMDInterStratumFeature AddBoard_NewISF(clsExtrusion ext, int extCount)
        {
            // Represents a non-first extrusion as a "Cutout" inter-stratum feature. Its id is
            // "BOARDSTM" plus extCount+1, so the extrusion at position 1 becomes "BOARDSTM2" and
            // the one at position 2 becomes "BOARDSTM3".
            EDMDInterStratumFeature newISF = null;
            newISF = new EDMDInterStratumFeature();
            newISF.InterStratumFeatureType = "Cutout";
            string id = "BOARDSTM" + (extCount + 1).ToString();
            EDMD.Common.AddItem(ref this.InterStratumFeature5, newISF, "", true);
            (newISF as EDMDInterStratumFeature).id = id;
            return (newISF as EDMDInterStratumFeature);
        }

        private string AddKeepOut(clsBaseComponent geometry, string shapeId)
        {
            // Mirrors AddKeepIn, but builds a keep-out element and appends it to KeepOut5 under
            // the "KEEPOUT" prefix.
            EDMDKeepOut newKeepOut = new EDMDKeepOut("KEEPOUT", geometry.Name, GetPurpose(geometry.Type), shapeId);
            EDMD.Common.AddItem(ref this.KeepOut5, newKeepOut, "KEEPOUT", true);
            return newKeepOut.id;
        }

        /// <summary>
        /// Registers a "PlacementGroupArea" functional item shape that points at shapeId. Its id is
        /// built from the geometry name alone, so two geometries with the same name produce the
        /// same id here. It returns true on every path that does not throw.
        /// </summary>
        private bool AddPlacementGroupArea(clsBaseComponent geometry, string shapeId)
        {
            EDMDFunctionalItemShape9 intStratum = new EDMDFunctionalItemShape9();
            intStratum.Name = geometry.Name;
            intStratum.id = "PlacementGroupArea_" + geometry.Name;
            intStratum.FunctionalItemShapeType = "PlacementGroupArea";
            intStratum.ShapeElement = shapeId;
            // The cast needs geometry.Shape to be a clsLocation; any other shape type throws
            // InvalidCastException here.
            double x = ((clsLocation)geometry.Shape).Xpos;
            double y = ((clsLocation)geometry.Shape).Ypos;
            EDMD.Common.AddItem(ref this.FunctionalItemShape5, intStratum, "", false);
            return true;
        }

        //Added a new function to handle returning Functional item id for checking unwanted documentInfo Reference id's for the test rig to pass for non image files
        private string AddPlacementGroupArea_New(clsBaseComponent geometry, string shapeId)
        {
            // Same as AddPlacementGroupArea, but the id gets a running number so repeated names
            // stay distinct, and the method returns that id instead of a flag.
            EDMDFunctionalItemShape9 intStratum = new EDMDFunctionalItemShape9();
            intStratum.Name = geometry.Name;

            int GeometryCount = 1;
            if (this.FunctionalItemShape5 != null)
            {
                // The number is the current FunctionalItemShape5 length plus one. With three
                // entries and a geometry named "G", the id becomes "PlacementGroupArea_G_4"; with
                // a null array it becomes "PlacementGroupArea_G_1".
                GeometryCount = (this.FunctionalItemShape5.Length + 1);
            }
            intStratum.id = "PlacementGroupArea_" + geometry.Name + "_" + GeometryCount.ToString();
            intStratum.FunctionalItemShapeType = "PlacementGroupArea";
            intStratum.ShapeElement = shapeId;
            double x = ((clsLocation)geometry.Shape).Xpos;
            double y = ((clsLocation)geometry.Shape).Ypos;
            EDMD.Common.AddItem(ref this.FunctionalItemShape5, intStratum, "", false);
            return intStratum.id;
        }

        private bool AddUserAreaLayer(clsBaseComponent geometry, string shapeId)
        {
            // Same pattern as AddPlacementGroupArea, but the type is "UserAreaLayer" and the id
            // prefix is "UserAreaLayer_". The id again depends only on the geometry name.
            EDMDFunctionalItemShape9 intStratum = new EDMDFunctionalItemShape9();
            intStratum.Name = geometry.Name;
            intStratum.id = "UserAreaLayer_" + geometry.Name;
            intStratum.FunctionalItemShapeType = "UserAreaLayer";
            intStratum.ShapeElement = shapeId;
            double x = ((clsLocation)geometry.Shape).Xpos;
            double y = ((clsLocation)geometry.Shape).Ypos;
            EDMD.Common.AddItem(ref this.FunctionalItemShape5, intStratum, "", false);
            return true;
        }

        private string AddHole(clsBaseComponent geometry, string shapeId)
        {
            // The feature is built by EDMDInterStratumFeature.CreateFeatureFromHole, which
            // receives this body, then appended to InterStratumFeature5 under the "HOLEFEATURE"
            // prefix.
            EDMDInterStratumFeature newFeat = EDMDInterStratumFeature.CreateFeatureFromHole("HOLEFEATURE", shapeId, geometry, this);
            EDMD.Common.AddItem(ref this.InterStratumFeature5, newFeat, "HOLEFEATURE", true);
            return newFeat.id;
        }

        //Added to assign appropriate Stratum for PIN object
        private string AddHole_New(clsBaseComponent geometry, string shapeId, string startumName)
        {
            EDMDInterStratumFeature newFeat = EDMDInterStratumFeature.CreateFeatureFromHole("HOLEFEATURE", shapeId, geometry, this);
            // Array.Resize to length 1 creates a one-slot array when Stratum is null and truncates
            // it when it is longer. The hole then references only the given stratum name, whatever
            // strata the factory assigned.
            Array.Resize(ref newFeat.Stratum, 1);
            newFeat.Stratum[0] = startumName;
            EDMD.Common.AddItem(ref this.InterStratumFeature5, newFeat, "HOLEFEATURE", true);
            return newFeat.id;
        }

        private string AddComponent(clsBaseComponent geometry, string shapeId)
        {
            // Adds a "Physical" assembly component bound to shapeId and returns its id as it
            // stands after the append to AssemblyComponent5.
            EDMDAssemblyComponent newAssy = new EDMDAssemblyComponent("COMPONENT", shapeId, "Physical");
            EDMD.Common.AddItem(ref this.AssemblyComponent5, newAssy, "COMPONENT", true);
            return newAssy.id;
        }

        private string GetTransactionIdByEDMAssyId(clsInstance inst)
        {
            EDMDChange oldChange = null;
            EDMDTransaction trans = null;
            // The lookup key is the instance's EDMDAssemblyID, falling back to its ID only when
            // that is exactly the empty string. AddBaselineBoardItem stores names such as "PCB" in
            // EDMDAssemblyID.
            string nameToCheck = inst.EDMDAssemblyID;
            if (nameToCheck == "")
            {
                nameToCheck = inst.ID;
            }
            // With no previous change set, or no change matching the key, the method returns an
            // empty string rather than null.
            if (this.mPreviousChanges != null)
            {
                oldChange = this.mPreviousChanges.GetChangeByIdNumber(nameToCheck, out trans);
            }
            if (oldChange != null)
            {
                return oldChange.GetTransactionId();
            }
            else
            {
                return "";
            }
        }
        private EDMDHistoryRecord[] GetHistoryRecordsFromChangesById(string EDMDAssyId)
        {
            // Returns null when there is no previous change set, so callers pass null history
            // records on to SetHistoryRecord and SetProperties.
            if (this.mPreviousChanges != null)
            {
                return this.mPreviousChanges.GetHistoryRecordsByIdNumber(EDMDAssyId);
            }
            else
            {
                return null;
            }
        }

        private void AddItem(clsBaseComponent geometry, clsBaseComponent component, ref EDMDItem brdAssyItem,
            UnitsEnum units, AngularUnitsEnum angUnits, bool baseLine, string scope, string prefix, EDMDMain.EDMDBoardInfo bi, int sequence, ref EDMDChanges changes)
        {
            // Forwards to the AddItem overload that takes one more flag, passing false in the slot
            // just before changes.
            AddItem(geometry, component, ref brdAssyItem,
             units, angUnits, baseLine, scope, prefix, bi, sequence, false, ref changes);
               
        }

        private void AddItem_New(clsBaseComponent geometry, clsBaseComponent component, ref EDMDItem brdAssyItem,
            UnitsEnum units, AngularUnitsEnum angUnits, bool baseLine, string scope, string prefix, EDMDMain.EDMDBoardInfo bi, int sequence, ref EDMDChanges changes, ref clsLayer [] objLayers, int itemNumber = -1, int instNumber = 1,
            clsInstance objInst = null, string transactionID = "", EDMDHistoryRecord[] histRecords = null, clsInstance objCompInst = null, bool isChild = false)
        {
            // Forwards every argument to the longer AddItem_New overload, inserting false in the
            // same position as AddItem does.
            AddItem_New(geometry, component, ref brdAssyItem,
             units, angUnits, baseLine, scope, prefix, bi, sequence, false, ref changes, ref objLayers,
             itemNumber, instNumber, objInst, transactionID, histRecords, objCompInst, isChild);
        }

        /// <summary>
        /// Writes the baseline board for a geometry. Only the extrusions at the lowest zMin form
        /// the board. The first of them is bound to a new board stratum and the rest become cutout
        /// inter-stratum features. For each one, it adds a geometry item and a "BOARD ASSEMBLY"
        /// item carrying an instance with the board thickness. It also records the instance name
        /// and assembly name back on the extrusion, where AddChangedBoardItem reads them later.
        /// </summary>
        private void AddBaselineBoardItem(clsBaseComponent geometry, clsBaseComponent component, ref EDMDItem brdAssyItem,
            UnitsEnum units, AngularUnitsEnum angUnits, bool baseLine, string scope, string prefix, EDMDMain.EDMDBoardInfo bi, int sequence, ref EDMDChanges changes, ref clsLayer[] objLayers, int itemNumber = -1, int instNumber = 1,
            clsInstance objInst = null, string transactionID = "", EDMDHistoryRecord[] histRecords = null)
        {
            EDMDStratum brdStm = null;
            EDMDShapeElement shapeElem = null;
            EDMDItem subGeomItem = null;
            EDMDItem asmCompItem = null;
            string shapeId = "";
            double xLoc = 0, yLoc = 0;
            bool itemAssembled = true;
            bool clipSoldermask = false;

            // The cast requires geometry.Shape to be a clsLocation. These coordinates place every
            // extrusion's shape.
            xLoc = ((clsLocation)geometry.Shape).Xpos;
            yLoc = ((clsLocation)geometry.Shape).Ypos;

            var Instances = component.Instances;
            var ID = component.ID;
            var Name = component.Name;
            // This is a board item because it is the first and lowest of the elements
            // so we'll attach the instance information to the item.

            //Added for handling U-shaped outlines (i.e outlines or cutouts with multiple extrusions)
            List<clsExtrusion> tempExtrusions = new List<clsExtrusion>();
            // Two extrusions count as starting at the same height when their zMin values differ by
            // less than 0.001. An extrusion can only start the set if its zMin is below the
            // initial 1000.
            double epsilon = 0.001;
            double minZvalue = 1000;

            // Keeps the extrusions with the lowest zMin. With zMin values 0, 0.0005 and 0.2, the
            // first starts the set, the second joins within epsilon and the third is ignored. A
            // later lower value clears the set: 0.0005 followed by 0 leaves only the zMin 0
            // extrusion.
            foreach (clsExtrusion ext in geometry.Shape.Extrusions)
            {
                if (ext.zMin < minZvalue)
                {
                    minZvalue = ext.zMin;
                    tempExtrusions.Clear();
                    tempExtrusions.Add(ext);
                }
                else if (Math.Abs(ext.zMin - minZvalue) < epsilon)
                {
                    tempExtrusions.Add(ext);
                }
            }

            //Added to extract layer DATA from the outlines
            this.AddBoardLayers(geometry.Shape.Extrusions, units, baseLine, tempExtrusions.Count, ref objLayers);

            //Added to resolve the EDMD shapeElement Order issue while arrangig multiple outlines
            clsExtrusion[] tempArr = tempExtrusions.ToArray();
            // extCount tracks the position among the selected extrusions. Position 0 becomes the
            // board stratum, later positions become cutouts, and the first always keeps the
            // assembly name "PCB".
            int extCount = 0;
            string boardAsyName = "PCB";

            foreach (clsExtrusion tExt in tempArr)
            {
                // The range covers the whole layer stack, from the first layer's lower bound to
                // the last layer's upper bound, and is the same for every extrusion. An empty
                // Layers array throws IndexOutOfRangeException here.
                double MinValue = geometry.parentobjECAD.Layers[0].lowerBound;
                double MaxValue = geometry.parentobjECAD.Layers[geometry.parentobjECAD.Layers.Length - 1].upperBound;
                shapeElem = UDTExtrusionToShape(tExt, units, angUnits, xLoc, yLoc, prefix, this.useCompositeCurves, true, GetInstanceType(geometry), out clipSoldermask, MinValue, MaxValue, false);
                if (extCount == 0)
                {
                    // The nested scan below looks through every stratum in Stratum5, not just the
                    // new one. The shape id is added to the new stratum only if no stratum lists
                    // it yet, and a match breaks out of both loops.
                    brdStm = AddBoard_New(tExt, shapeElem.id);
                    bool bFound = false;
                    for (int i = 0; i < (int)Stratum5.GetLength(0); ++i)
                    {
                        for (int j = 0; j < Stratum5[i].ShapeElement.GetLength(0); ++j)
                        {
                            if (Stratum5[i].ShapeElement[j] == shapeElem.id)
                            {
                                bFound = true; ;
                                break;
                            }
                        }
                        if (bFound)
                        {
                            break;
                        }
                    }
                    if (bFound == false) // If the shapeId does not exist under brdStm.ShapeElement
                    {
                        brdStm.AddShapeId(shapeElem.id);
                    }
                    // From here the geometry item references the stratum id rather than the shape
                    // element id.
                    shapeId = brdStm.id;
                }
                else
                {
                    // Later extrusions at the same lowest height become cutout features. The
                    // feature, not the shape element, is what the geometry item references.
                    EDMDInterStratumFeature newISF = AddBoard_NewISF(tExt, extCount);
                    newISF.ShapeElement = shapeElem.id;
                    shapeId = newISF.id;

                    //Added to support SAB (Substrate Added Beyond Board outline)
                    try
                    {
                        // Any part of the extrusion name beyond BoardOutlineStringLength
                        // characters is appended to "PCB". For example, with a length of 5, a name
                        // "ABCDE_2" gives "PCB_2". A null name throws and is caught, leaving
                        // "PCB".
                        if (tExt.Name.Length > this.BoardOutlineStringLength)
                        {
                            boardAsyName = "PCB" + tExt.Name.Substring(BoardOutlineStringLength);
                        }
                        else
                        {
                            boardAsyName = "PCB";
                        }
                    }
                    catch (Exception)
                    {
                        boardAsyName = "PCB";
                    }
                }

                // Each extrusion gets its own single geometry item with the identifier number
                // "RBGEOM", pointing at the stratum or feature id chosen above. Its BaseLine is
                // cleared after construction.
                subGeomItem = new EDMDItem(prefix + "ITEM", "PCB", GetItemDescription(geometry.Type, "GEOMETRY"),
                    "single", new EDMDIdentifier(scope, "RBGEOM", 1, 0, 1), shapeId, baseLine);
                subGeomItem.BaseLine = null;
                EDMD.Common.AddItem(ref this.Item5, subGeomItem, prefix + "ITEM", true);

                // A new assembly item is built on every pass, so the caller's ref brdAssyItem ends
                // up holding the one for the last extrusion. Its identifier number is
                // boardAsyName.
                brdAssyItem = new EDMDItem("ITEM", "PCB", "BOARD ASSEMBLY", "assembly",
                    new EDMDIdentifier(scope, boardAsyName, 1, 0, 1), "", baseLine);
                // The span uses the length of objLayers as AddBoardLayers left it. Six layers give
                // "layers_1_span_6".
                brdAssyItem.AssembleToName = "layers_1_span_" + objLayers.Length.ToString();
                asmCompItem = brdAssyItem;

                EDMD.Common.AddItem(ref this.Item5, asmCompItem, "ITEM", true);

                // Now need to add instance data
                if (itemAssembled == true)
                {
                    // Thickness is the full stack height, less the bottom and top layers' heights
                    // when those are SOLDERMASK and the stack has more than one layer. For
                    // example, an upper bound of 1.7 and a lower bound of 0 with 0.02 of mask on
                    // each side give 1.66, before conversion from metric.
                    double boardThickness = geometry.parentobjECAD.Layers[geometry.parentobjECAD.Layers.Length - 1].upperBound -
                    geometry.parentobjECAD.Layers[0].lowerBound;

                    if (geometry.parentobjECAD.Layers != null && geometry.parentobjECAD.Layers.Length > 1)
                    {
                        if (geometry.parentobjECAD.Layers[0].type == clsLayer.layerType.SOLDERMASK)
                        {
                            boardThickness -= geometry.parentobjECAD.Layers[0].height;
                        }
                        if (geometry.parentobjECAD.Layers[geometry.parentobjECAD.Layers.Length - 1].type == clsLayer.layerType.SOLDERMASK)
                        {
                            boardThickness -= geometry.parentobjECAD.Layers[geometry.parentobjECAD.Layers.Length - 1].height;
                        }
                    }
                    // The default board instance references the geometry item created in this
                    // pass, which links the assembly to its shape.
                    asmCompItem.ItemInstance = EDMDItemInstance.GetDefaultBoardInstance(ConvertUnits(boardThickness, UnitsEnum.Metric, units), bi, subGeomItem.id, scope, this.version);
                    asmCompItem.ItemInstance.InstanceName.ObjectName = tExt.Name;
                    // The extrusion keeps its instance name in Identifier and the assembly name in
                    // EDMDAssemblyID. AddChangedBoardItem reads both back when isChangeFile is
                    // false, and GetTransactionIdByEDMAssyId uses EDMDAssemblyID as its lookup
                    // key.
                    tExt.Identifier = asmCompItem.ItemInstance.InstanceName.ObjectName;
                    if (tExt.SingleInstance == null)
                        tExt.SingleInstance = new clsInstance();

                    tExt.SingleInstance.Owner = clsInstance.InstanceOwner.MCAD;
                    tExt.SingleInstance.EDMDAssemblyID = boardAsyName;
                }
                extCount = extCount + 1;
            }
        }

        //Added to save changes into Change file
        private void AddChangedBoardItem(clsBaseComponent geometry, clsBaseComponent component, ref EDMDItem brdAssyItem,
            UnitsEnum units, AngularUnitsEnum angUnits, bool isChangeFile, string scope, string prefix, EDMDMain.EDMDBoardInfo bi, int sequence, ref EDMDChanges changes, ref clsLayer[] objLayers, 
            int itemNumber = -1, int instNumber = 1,
            clsInstance objInst = null, string transactionID = "", EDMDHistoryRecord[] histRecords = null)
        {
            // Rewrites the board for change output. Unlike the baseline pass, it walks every
            // extrusion: each OUTLINE extrusion gets its own stratum and every other extrusion a
            // cutout feature. Each one receives a geometry item, an assembly item whose instance
            // scope and name depend on who owns the instance, and a THICKNESS user property. When
            // changes is not null, a second pass writes one change record per extrusion with
            // predecessor and new identifiers, transaction properties and history records.
            EDMDStratum brdStm = null;
            EDMDShapeElement shapeElem = null;
            EDMDItem subGeomItem = null;
            string shapeId = "";
            double xLoc = 0, yLoc = 0;
            bool clipSoldermask = false;

            xLoc = ((clsLocation)geometry.Shape).Xpos;
            yLoc = ((clsLocation)geometry.Shape).Ypos;

            var Instances = component.Instances;
            var ID = component.ID;
            var Name = component.Name;
            int extCount = 0;
            string boardAsyName = "";
            // When no change file is being written, the scope is forced to "ECADSYSTEM" for every
            // identifier and change built below.
            if (isChangeFile == false)
            {
                scope = "ECADSYSTEM";//Since new board changes are sent from ecad to mcad
            }

            // Now added to make sure first item always goes to the Board (BOARDSTM) even if MCAD changes the Board thickness
            //(in case ECAD also added any cutouts or fblind/buried outlines then those items will go to BOARDSTM1, BOARDSTM2 etc)
            foreach (clsExtrusion ext in geometry.Shape.Extrusions)
            {
                // In change-file mode, the assembly name comes from the suffix of the extrusion's
                // name. Otherwise it is the EDMDAssemblyID stored by AddBaselineBoardItem. A null
                // name or SingleInstance throws and falls back to "PCB".
                try
                {
                    if (isChangeFile)
                    {
                        if (ext.Name.Length > this.BoardOutlineStringLength)
                        {
                            boardAsyName = "PCB" + ext.Name.Substring(BoardOutlineStringLength);
                        }
                        else
                        {
                            boardAsyName = "PCB";
                        }
                    }
                    else
                    {
                        boardAsyName = ext.SingleInstance.EDMDAssemblyID;
                    }
                }
                catch (Exception)
                {
                    boardAsyName = "PCB";
                }

                // Unlike the baseline pass, each shape is produced with the extrusion's own zMin
                // and zMax as its range rather than the full layer stack.
                shapeElem = UDTExtrusionToShape(ext, units, angUnits, xLoc, yLoc, prefix, this.useCompositeCurves, true, GetInstanceType(geometry), out clipSoldermask, ext.zMin, ext.zMax, false);
                if (ext.ExtrudeType == clsExtrusion.enmExtrudeType.OUTLINE)
                {
                    // Every OUTLINE extrusion gets a fresh stratum. The shape id is added only
                    // when no stratum in Stratum5 lists it yet, and the nested loops stop at the
                    // first hit.
                    brdStm = AddBoard_New(ext, shapeElem.id);
                    bool bFound = false;
                    for (int i = 0; i < (int)Stratum5.GetLength(0); ++i)
                    {
                        for (int j = 0; j < Stratum5[i].ShapeElement.GetLength(0); ++j)
                        {
                            if (Stratum5[i].ShapeElement[j] == shapeElem.id)
                            {
                                bFound = true; ;
                                break;
                            }
                        }
                        if (bFound)
                        {
                            break;
                        }
                    }
                    if (bFound == false) // If the shapeId does not exist under brdStm.ShapeElement
                    {
                        brdStm.AddShapeId(shapeElem.id);
                    }
                    shapeId = brdStm.id;
                }
                else
                {
                    // The cutout number counts all extrusions seen so far, outlines included.
                    // Extrusions ordered [OUTLINE, CUTOUT, CUTOUT] give cutouts "BOARDSTM2" and
                    // "BOARDSTM3".
                    EDMDInterStratumFeature newISF = AddBoard_NewISF(ext, extCount);
                    newISF.ShapeElement = shapeElem.id;
                    shapeId = newISF.id;
                }
                subGeomItem = new EDMDItem(prefix + "ITEM", "PCB", GetItemDescription(geometry.Type, "GEOMETRY"),
                    "single", new EDMDIdentifier(scope, "RBGEOM", 1, 0, 1), shapeId, false);

                subGeomItem.BaseLine = null;
                EDMD.Common.AddItem(ref this.Item5, subGeomItem, prefix + "ITEM", true);

                brdAssyItem = new EDMDItem("ITEM", "PCB", "BOARD ASSEMBLY", "assembly",
                    new EDMDIdentifier(scope, boardAsyName, 1, 0, 1), "", false);

                // Outside change-file mode, the assembly item records acceptance. Accepted writes
                // EDMDAccept(true), Rejected writes EDMDAccept(false), and any other status writes
                // no Accept element.
                if (isChangeFile == false)
                {
                    if (ext.SingleInstance.Status == clsInstance.RevisionStatus.Accepted)
                    {
                        brdAssyItem.Accept = new EDMDAccept(true);
                    }
                    else if (ext.SingleInstance.Status == clsInstance.RevisionStatus.Rejected)
                    {
                        brdAssyItem.Accept = new EDMDAccept(false);
                    }

                }
                // Unlike the baseline pass, the assembly item is appended with the caller's prefix
                // plus "ITEM".
                EDMD.Common.AddItem(ref this.Item5, brdAssyItem, prefix + "ITEM", true);

                // The thickness here is the extrusion's own span. A zMin of 0 and a zMax of 1.6
                // give 1.6 before unit conversion.
                double boardThickness = ext.zMax - ext.zMin;
                // In change-file mode, newly added extrusions are made MCAD-owned before the scope
                // and name are chosen, so they take the MCAD branches below.
                if (isChangeFile == true && ext.SingleInstance.Changed == clsInstance.InstanceChanged.ADDED)
                {
                    ext.SingleInstance.Owner = clsInstance.InstanceOwner.MCAD;
                }
                EDMDName instanceName = new EDMDName();
                // The owner picks the system scope of the instance name. An owner that is neither
                // MCAD nor ECAD leaves SystemScope unset.
                if (clsInstance.InstanceOwner.MCAD == ext.SingleInstance.Owner)
                {
                    instanceName.SystemScope = "MCADSYSTEM";
                }
                else if (ext.SingleInstance.Owner == clsInstance.InstanceOwner.ECAD)
                {
                    instanceName.SystemScope = "ECADSYSTEM";

                }
                // Outside change-file mode, the name is the Identifier stored earlier. In
                // change-file mode, MCAD-owned instances take the extrusion name and copy it back
                // into Identifier, while ECAD-owned ones keep Identifier.
                if (isChangeFile == false) //First time file generation and oldfile generation (due to change)
                {
                    instanceName.ObjectName = ext.Identifier;
                }
                else // For subsequent run (during files comparision), the logic should work as we have extracted all required data from refXML
                {
                    // In case if the changes are from MCAD then we should save the name of the instance into IDX_OBJECTSNAME user property value
                    if (clsInstance.InstanceOwner.MCAD == ext.SingleInstance.Owner)
                    {
                        instanceName.ObjectName = ext.Name;
                        ext.Identifier = instanceName.ObjectName;
                    }
                    else if (ext.SingleInstance.Owner == clsInstance.InstanceOwner.ECAD)
                    {
                        instanceName.ObjectName = ext.Identifier;
                    }
                }
                brdAssyItem.ItemInstance = new EDMDItemInstance(subGeomItem.id, instanceName);

                //Added to save SoldermaskThickness value
                brdAssyItem.ItemInstance.UserProperty = new EDMDUserProperty[1];
                //Added extra checking of ext.type
                if (isChangeFile == false && ext.ExtrudeType == clsExtrusion.enmExtrudeType.OUTLINE)
                {
                    // An OUTLINE extrusion outside change-file mode records a THICKNESS of "0".
                    // Every other case records the converted span as text.
                    brdAssyItem.ItemInstance.UserProperty[0] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "THICKNESS"), "0");
                }
                else
                {
                    brdAssyItem.ItemInstance.UserProperty[0] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "THICKNESS"), ConvertUnits(boardThickness, UnitsEnum.Metric, units).ToString());
                }

                extCount = extCount + 1;
            }

            // The second pass is skipped entirely when changes is null. It recomputes the assembly
            // name for each extrusion in the same way as the first pass.
            if (changes != null)
            {
                foreach (clsExtrusion ext in geometry.Shape.Extrusions)
                {
                    try
                    {
                        if (isChangeFile)
                        {
                            if (ext.Name.Length > this.BoardOutlineStringLength)
                            {
                                boardAsyName = "PCB" + ext.Name.Substring(BoardOutlineStringLength);
                            }
                            else
                            {
                                boardAsyName = "PCB";
                            }
                        }
                        else
                        {
                            boardAsyName = ext.SingleInstance.EDMDAssemblyID;
                        }
                    }
                    catch (Exception)
                    {
                        boardAsyName = "PCB";
                    }

                    EDMDIdentifier newItem = null;
                    // The new item's identifier carries the caller's sequence value, unlike the
                    // fixed 0 and 1 on the predecessor and new identifiers set below.
                    newItem = new EDMDIdentifier(scope, boardAsyName, 1, 0, sequence);

                    EDMDAbstractChange newChange = null;
                    // Both the change author and the Actor are the operating-system user name from
                    // Environment.UserName.
                    newChange = changes.AddChange("", global::System.Environment.UserName, newItem, null, false);
                    newChange.Change[0].Actor = global::System.Environment.UserName;
                    // An extrusion marked ADDED gets no predecessor. Any other state gets a
                    // predecessor identifier with sequence 0, paired with a new identifier with
                    // sequence 1 under the same number.
                    if (ext.SingleInstance.Changed == clsInstance.InstanceChanged.ADDED)//For ECAD,MCAD,Pairing
                        newChange.Change[0].PredecessorItem = null;
                    else
                    {
                        newChange.Change[0].PredecessorItem = new EDMDIdentifier();
                        newChange.Change[0].PredecessorItem.Name = "PCB";
                        newChange.Change[0].PredecessorItem.Description = "THIS IS THE PREVIOUS VERSION";
                        newChange.Change[0].PredecessorItem.SystemScope = scope;
                        newChange.Change[0].PredecessorItem.Number = boardAsyName;
                        newChange.Change[0].PredecessorItem.Version = 1;
                        newChange.Change[0].PredecessorItem.Revision = 0;
                        newChange.Change[0].PredecessorItem.Sequence = 0;
                    }

                    newChange.Change[0].NewItem = new EDMDIdentifier();
                    newChange.Change[0].NewItem.Name = "PCB";
                    newChange.Change[0].NewItem.Description = "THIS IS THE NEW VERSION";
                    newChange.Change[0].NewItem.SystemScope = scope;
                    newChange.Change[0].NewItem.Number = boardAsyName;
                    newChange.Change[0].NewItem.Version = 1;
                    newChange.Change[0].NewItem.Revision = 0;
                    newChange.Change[0].NewItem.Sequence = 1;

                    // Only in change-file mode does a deleted extrusion record its instance name
                    // as deleted, scoped by scope and numbered by the assembly name.
                    if (isChangeFile == true && ext.SingleInstance.Changed == clsInstance.InstanceChanged.Deleted)
                    {
                        newChange.Change[0].DeletedInstanceName = new EDMDName(scope, boardAsyName);
                    }

                    bool bFound = false;
                    //Now retrieve or fetch history records to save (via IDX|<boardName>|1|0|<sequenceValue> AssemblyID)
                    EDMDHistoryRecord[] histRec = null;
                    // Searches the previous transactions for the first change whose new item
                    // number equals the assembly name and takes its IDX_TRANSACTION_ID property,
                    // comparing keys case-insensitively. A matching change without that property
                    // ends the inner search only, so later transactions are still examined. With
                    // no match, transactionID keeps the value passed in.
                    if (isChangeFile == false)
                    {
                        foreach (EDMDTransaction transaction in mPreviousChanges.AbstractChanges)
                        {
                            if (transaction.Change != null)
                            {
                                foreach (EDMDChange changex in transaction.Change)
                                {
                                    if (changex.NewItem.Number == boardAsyName)
                                    {
                                        // TransactionID is found here..
                                        foreach (EDMDUserProperty usr in changex.UserProperty)
                                        {
                                            if (usr.Key.ObjectName.ToUpper() == "IDX_TRANSACTION_ID")
                                            {
                                                transactionID = usr.GetValue();
                                                bFound = true;
                                                break;
                                            }
                                        }
                                        break;
                                    }
                                }
                            }
                            if (bFound)
                            {
                                break;
                            }
                        }
                    }
                    // The history records are keyed by the assembly name, which makes them per
                    // extrusion whenever the names differ.
                    histRec = this.GetHistoryRecordsFromChangesById(boardAsyName);
                    // Outside change-file mode, the change id is the found transaction id, and
                    // properties record it together with a change type. SUBTYPE1 is delete, add or
                    // modify according to the extrusion's Changed state, and SUBTYPE2 is board
                    // outline or cutout according to its extrude type.
                    if (isChangeFile == false)
                    {
                        newChange.Change[0].id = transactionID;
                        EDMD.Common.AddItem(ref newChange.Change[0].UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_TRANSACTION_ID"), transactionID), "", false);
                        EDMD.Common.AddItem(ref newChange.Change[0].UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_TRANSACTION_TYPE"), "IDX_TRANSACTION_TYPE_CHANGE"), "", false);
                        if (isChangeFile == false && ext.SingleInstance.Changed == clsInstance.InstanceChanged.Deleted)
                        {
                            EDMD.Common.AddItem(ref newChange.Change[0].UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_TRANSACTION_SUBTYPE1"), "IDX_TRANSACTION_TYPE_DELETE"), "", false);
                        }
                        else if (isChangeFile == false && ext.SingleInstance.Changed == clsInstance.InstanceChanged.ADDED)
                        {
                            EDMD.Common.AddItem(ref newChange.Change[0].UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_TRANSACTION_SUBTYPE1"), "IDX_TRANSACTION_TYPE_ADD"), "", false);
                        }
                        else
                        {
                            EDMD.Common.AddItem(ref newChange.Change[0].UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_TRANSACTION_SUBTYPE1"), "IDX_TRANSACTION_TYPE_MODIFY"), "", false);
                        }
                        if (ext.ExtrudeType == clsExtrusion.enmExtrudeType.OUTLINE)
                        {
                            EDMD.Common.AddItem(ref newChange.Change[0].UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_TRANSACTION_SUBTYPE2"), "IDX_OBJECT_BOARD_OUTLINE"), "", false);
                        }
                        else
                        {
                            EDMD.Common.AddItem(ref newChange.Change[0].UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_TRANSACTION_SUBTYPE2"), "IDX_OBJECT_BOARD_CUTOUT"), "", false);
                        }
                        if (ext.SingleInstance.Status == clsInstance.RevisionStatus.Accepted)//pairing
                        {
                            // An Accepted instance gets an Accept history state; every other
                            // status gets Reject. Both use "ECADSYSTEM" and the same fixed system
                            // name and version string.
                            newChange.Change[0].SetHistoryRecord(EDMDChange.EDMDTransactionStateEnum.Accept, "ECADSYSTEM",
                                "SolidWorks", "34.2.1.0002", "", histRec);
                        }
                        else
                        {
                            //For ECAD or MCAD or No pairfile
                            newChange.Change[0].SetHistoryRecord(EDMDChange.EDMDTransactionStateEnum.Reject, "ECADSYSTEM",
                                "SolidWorks", "34.2.1.0002", "", histRec);
                        }
                    }
                    else if (isChangeFile == true && geometry.Changed == clsInstance.InstanceChanged.ADDED)//For Added Board Item, keep the transaction id
                    {
                        // In change-file mode, the branch is chosen from the geometry's Changed
                        // state, not the extrusion's. An added geometry keeps transactionID with
                        // type UNKNOWN, while every other state gets an empty transaction id with
                        // type BOARDOUTLINE.
                        newChange.Change[0].id = "";
                        newChange.Change[0].SetProperties(transactionID, "ECADSYSTEM", "SolidWorks", "", "", EDMDChange.EDMDTransactionTypeEnum.IDX_OBJECT_BOARD,
                            EDMDChange.EDMDTransactionStateEnum.Baseline, histRec, clsBaseComponent.ComponentType.UNKNOWN, false);
                    }
                    else if (isChangeFile == true && geometry.Changed == clsInstance.InstanceChanged.Deleted)//For Deleted Board Item
                    {
                        newChange.Change[0].id = "";
                        newChange.Change[0].SetProperties("", "ECADSYSTEM", "SolidWorks", "", "", EDMDChange.EDMDTransactionTypeEnum.IDX_OBJECT_BOARD,
                            EDMDChange.EDMDTransactionStateEnum.Baseline, histRec, clsBaseComponent.ComponentType.BOARDOUTLINE, false);
                    }
                    else//For all other Board Items
                    {
                        newChange.Change[0].id = "";
                        newChange.Change[0].SetProperties("", "ECADSYSTEM", "SolidWorks", "", "", EDMDChange.EDMDTransactionTypeEnum.IDX_OBJECT_BOARD,
                            EDMDChange.EDMDTransactionStateEnum.Baseline, histRec, clsBaseComponent.ComponentType.BOARDOUTLINE, false);
                    }
                }
            }
        }
    }
}
