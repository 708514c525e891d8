/*
 * Turns geometry and component records into EDMD data-set entries: keep-ins, keep-outs, board
 * strata, holes, functional item shapes, assembly components, and the items and item instances
 * that describe components. The Get* mappers turn a component type into the description,
 * instance-type and purpose strings that the Add* builders store. Each builder creates an EDMD
 * object and appends it to one of the shared member arrays (KeepIn5, KeepOut5, Stratum5,
 * InterStratumFeature5, Item5 and others) through EDMD.Common.AddItem. It then returns the new
 * object's id, so a caller can link it from the next object it builds. AddChangedCompItem chains
 * AddComponent, the shape builder and several item builders for an added, moved or deleted
 * instance, then records the change in the supplied EDMDChanges.
 */
using System;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.Security.Cryptography;
using System.Diagnostics;

using cwUDTDEF;
using System.Runtime.CompilerServices;

namespace EDMD3X
{
    public partial class EDMDDataSetBody:EDMDBase
    {
        #region "Functions For Adding Objects"

        /// <summary>
        /// Builds a readable item description by putting a fixed label for the component type in
        /// front of appendStr. For example, (TRACE, " GEOMETRY ") gives "TRACE GEOMETRY".
        /// </summary>
        private string GetItemDescription(clsBaseComponent.ComponentType geoType, string appendStr)
        {
            string returnString = "";

            // The text is trimmed and given exactly one leading space, so the label and the suffix
            // come out separated by a single blank whatever spacing the caller passed. An empty
            // suffix leaves the label alone.
            if (appendStr != "")
                appendStr = " " + appendStr.Trim();


            switch (geoType)
            {
                case clsComponent.ComponentType.ANNOTATION:
                    returnString = "ANNOTATION" + appendStr;
                    break;

                case clsComponent.ComponentType.BOARD:
                    returnString = "BOARD" + appendStr;
                    break;

                case clsComponent.ComponentType.BOARD_OUTLINE:
                    returnString = "PLACEMENT OUTLINE" + appendStr;
                    break;

                case clsComponent.ComponentType.COMPONENT_OUTLINE:
                    returnString = "PLACEMENT OBSTRUCT" + appendStr;
                    break;

                case clsComponent.ComponentType.ELECTRIC_COMPONENT:
                    returnString = "ELECTRIC COMPONENT" + appendStr;
                    break;

                case clsComponent.ComponentType.FILLED_AREA:
                    returnString = "FILLED AREA" + appendStr;
                    break;

                case clsComponent.ComponentType.HOLE_OBSTRUCT:
                    returnString = "HOLE OBSTRUCT" + appendStr;
                    break;

                case clsComponent.ComponentType.MECHANICAL_COMPONENT:
                    returnString = "MECHANICAL COMPONENT" + appendStr;
                    break;

                case clsComponent.ComponentType.Padstack:
                    returnString = "Reusable Padstack" + appendStr;
                    break;

                case clsComponent.ComponentType.OTHER_OUTLINE:
                    returnString = "OTHER OUTLINE" + appendStr;
                    break;

                case clsComponent.ComponentType.PAD:
                    returnString = "PAD" + appendStr;
                    break;

                case clsComponent.ComponentType.PANEL:
                    returnString = "PANEL" + appendStr;
                    break;

                case clsComponent.ComponentType.PIN:
                    returnString = "PIN" + appendStr;
                    break;

                // This case returns the fixed label without appendStr.
                case clsComponent.ComponentType.ReusableFeatureInstance:
                    returnString = "Reusable Padstack";
                    break;

                case clsComponent.ComponentType.ROUTE_OUTLINE:
                    returnString = "ROUTE OUTLINE" + appendStr;
                    break;

                case clsComponent.ComponentType.ROUTE_OBSTRUCT:
                    returnString = "ROUTE OBSTRUCT" + appendStr;
                    break;

                case clsComponent.ComponentType.SILK_OBSTRUCT:
                    returnString = "SILK OBSTRUCT" + appendStr;
                    break;

                case clsComponent.ComponentType.TESTPOINT_OBSTRUCT:
                    returnString = "TESTPOINT OBSTRUCT" + appendStr;
                    break;

                case clsComponent.ComponentType.TRACE:
                    returnString = "TRACE" + appendStr;
                    break;

                case clsComponent.ComponentType.TRACE_OBSTRUCT:
                    returnString = "TRACE OBSTRUCT" + appendStr;
                    break;

                case clsComponent.ComponentType.UNKNOWN:
                    returnString = "UNKNOWN" + appendStr;
                    break;

                case clsComponent.ComponentType.Via:
                    returnString = "ROUTE OBSTRUCT" + appendStr;
                    break;

                case clsComponent.ComponentType.PlacementGroupArea:
                    returnString = "Placement Group Area" + appendStr;
                    break;

                // For a type with no case, the result is only the spaced suffix, for example "
                // GEOMETRY", or "" when appendStr is empty.
                default:
                    returnString += appendStr;
                    break;

            }
            return returnString;
        }

        /// <summary>
        /// Maps a component type to the instance-type string with no suffix. Some labels differ
        /// from GetItemDescription: BOARD gives "BOARDOUTLINE" here and "BOARD" there.
        /// </summary>
        private string GetInstanceType(clsBaseComponent.ComponentType geoType)
        {
            string returnString = "";

            switch (geoType)
            {
                case clsComponent.ComponentType.ANNOTATION:
                    returnString = "ANNOTATION";
                    break;

                case clsComponent.ComponentType.BOARD:
                    returnString = "BOARDOUTLINE";
                    break;

                case clsComponent.ComponentType.BOARD_OUTLINE:
                    returnString = "ROUTEOUTLINE";
                    break;

                case clsComponent.ComponentType.COMPONENT_OUTLINE:
                    returnString = "ROUTE OBSTRUCT";
                    break;

                case clsComponent.ComponentType.ELECTRIC_COMPONENT:
                    returnString = "ELECTRIC COMPONENT";
                    break;

                case clsComponent.ComponentType.FILLED_AREA:
                    returnString = "FILLED AREA";
                    break;

                case clsComponent.ComponentType.HOLE_OBSTRUCT:
                    returnString = "HOLE OBSTRUCT";
                    break;

                case clsComponent.ComponentType.MECHANICAL_COMPONENT:
                    returnString = "MECHANICAL COMPONENT";
                    break;

                case clsComponent.ComponentType.Padstack:
                    returnString = "Reusable Padstack";
                    break;

                case clsComponent.ComponentType.OTHER_OUTLINE:
                    returnString = "OTHER OUTLINE";
                    break;

                case clsComponent.ComponentType.PAD:
                    returnString = "PAD";
                    break;

                case clsComponent.ComponentType.PANEL:
                    returnString = "PANEL";
                    break;

                case clsComponent.ComponentType.PIN:
                    returnString = "PIN";
                    break;

                case clsComponent.ComponentType.ReusableFeatureInstance:
                    returnString = "Reusable Padstack";
                    break;

                case clsComponent.ComponentType.ROUTE_OUTLINE:
                    returnString = "ROUTE OUTLINE";
                    break;

                case clsComponent.ComponentType.ROUTE_OBSTRUCT:
                    returnString = "ROUTE OBSTRUCT";
                    break;

                case clsComponent.ComponentType.SILK_OBSTRUCT:
                    returnString = "SILK OBSTRUCT";
                    break;

                case clsComponent.ComponentType.TESTPOINT_OBSTRUCT:
                    returnString = "TESTPOINT OBSTRUCT";
                    break;

                case clsComponent.ComponentType.TRACE:
                    returnString = "TRACE";
                    break;

                case clsComponent.ComponentType.TRACE_OBSTRUCT:
                    returnString = "TRACE OBSTRUCT";
                    break;

                case clsComponent.ComponentType.UNKNOWN:
                    returnString = "UNKNOWN";
                    break;

                case clsComponent.ComponentType.Via:
                    returnString = "ROUTE OBSTRUCT";
                    break;

                case clsComponent.ComponentType.PlacementGroupArea:
                    returnString = "Placement Group Area";
                    break;

                // A type with no case returns the empty string.
                default:
                    break;

            }
            return returnString;
        }

        /// <summary>
        /// Maps a keep-in or keep-out component type to the purpose string that AddKeepIn and
        /// AddKeepOut pass to the EDMD constructors. Several types share one purpose: both outline
        /// kinds give "ComponentPlacement", and both route kinds give "Route".
        /// </summary>
        private string GetPurpose(clsBaseComponent.ComponentType geoType)
        {
            string returnString = "";

            switch (geoType)
            {
                case clsComponent.ComponentType.BOARD_OUTLINE:
                    returnString = "ComponentPlacement";
                    break;

                case clsComponent.ComponentType.COMPONENT_OUTLINE:
                    returnString = "ComponentPlacement";
                    break;

                case clsComponent.ComponentType.ViaKeepOut:
                    returnString = "Via";
                    break;

                case clsComponent.ComponentType.TRACE_OBSTRUCT:
                    returnString = "Trace";
                    break;

                case clsComponent.ComponentType.ROUTE_OUTLINE:
                    returnString = "Route";
                    break;

                case clsComponent.ComponentType.Route_KO:
                case clsComponent.ComponentType.ROUTE_OBSTRUCT:
                    returnString = "Route";
                    break;

                case clsComponent.ComponentType.SILK_OBSTRUCT:
                    returnString = "Silk";
                    break;

                case clsComponent.ComponentType.TESTPOINT_OBSTRUCT:
                    returnString = "TestPoint";
                    break;

                // Hole obstructs are given the "Pad" purpose, not a hole-specific one.
                case clsComponent.ComponentType.HOLE_OBSTRUCT:
                    returnString = "Pad";
                    break;

                // Any other type, including BOARD and ANNOTATION, gets an empty purpose.
                default:
                    break;
            }

            return returnString;
        }

        /// <summary>
        /// Wraps an already built shape in a keep-in whose name is the geometry's name and whose
        /// purpose comes from GetPurpose. It returns the new keep-in's id for the caller to
        /// reference.
        /// </summary>
        private string AddKeepIn(clsBaseComponent geometry, string shapeId)
        {
            //Create an EDMDKeepIn object.
            EDMDKeepIn keepIn = new EDMDKeepIn("KEEPIN", geometry.Name, GetPurpose(geometry.Type), shapeId);
            //Add the EDMDKeepIn object to the result.
            EDMD.Common.AddItem(ref KeepIn5, keepIn, "KEEPIN", true);

            return keepIn.id;
        }

        /// <summary>
        /// Finds or creates the board stratum for an extrusion and makes sure shapeId is listed in
        /// its ShapeElement array. Lookup order: a stratum whose rounded lower and upper bounds
        /// both match, then one whose lower bound alone matches, then a new "BOARDSTM" stratum.
        /// </summary>
        private EDMDStratum AddBoard(clsExtrusion ext, string shapeId)
        {
            EDMDStratum result = null;
            bool Match = false;

            // With no strata yet, a new stratum is created from shapeId and returned at once, so
            // the membership check below is skipped.
            if (Stratums() == null)
            {
                result = new EDMDStratum("BOARDSTM", shapeId, "DesignLayerStratum", "PrimarySurface");
                EDMD.Common.AddItem(ref Stratum5, result, "BOARDSTM", true);
            }
            else
            {
                // Tries the stricter match first. For an extrusion from 0 to 1.6, a stratum
                // spanning 0 to 1.6 wins over one spanning 0 to 0.8.
                result = GetStratumByBounds(ext.zMin, ext.zMax);

                if (result == null)
                {
                    // Falls back to any stratum that starts at the same height, even if its top
                    // differs.
                    result = GetStratumByLowerBound(ext.zMin);                    
                }
                if (result == null)
                {
                    result = new EDMDStratum("BOARDSTM", shapeId, "DesignLayerStratum", "PrimarySurface");
                    EDMD.Common.AddItem(ref Stratum5, result, "BOARDSTM", true);
                }

                // Linear search, so adding the same shapeId twice does not list it twice.
                for (int i = 0; i < result.ShapeElement.GetLength(0); i++)
                {
                    if (result.ShapeElement[i] == shapeId)
                    {
                        Match = true;
                        break;
                    }
                }

                // Grows the array by one and writes shapeId into the new last slot. A list holding
                // two ids becomes three with shapeId at index 2.
                if (!Match)
                {
                    Array.Resize(ref result.ShapeElement, result.ShapeElement.GetLength(0) + 1);
                    result.ShapeElement[result.ShapeElement.GetLength(0) - 1] = shapeId;
                }
            }           
            return result;
        }
        /// <summary>
        /// Unlike AddBoard, this always creates and appends a new board stratum, without looking
        /// for an existing one by its bounds.
        /// </summary>
        private EDMDStratum AddBoard_New(clsExtrusion ext, string shapeId)
        {
            EDMDStratum result = null;
            result = new EDMDStratum("BOARDSTM", shapeId, "DesignLayerStratum", "PrimarySurface");
            EDMD.Common.AddItem(ref Stratum5, result, "BOARDSTM", true);

            return result;
        }

        /// <summary>
        /// Wraps an already built shape in a keep-out named after the geometry, with its purpose
        /// from GetPurpose. It returns the keep-out's id.
        /// </summary>
        private string AddKeepOut(clsBaseComponent geometry, string shapeId)
        {
            //Create an EDMDKeepOut object.
            EDMDKeepOut keepOut = new EDMDKeepOut("KEEPOUT", geometry.Name, GetPurpose(geometry.Type), shapeId);
            //Add the EDMDKeepOut object to the result.
            EDMD.Common.AddItem(ref KeepOut5, keepOut, "KEEPOUT", true);

            return keepOut.id;
        }
        /// <summary>
        /// Adds a "PlacementGroupArea" functional item shape that points to shapeId. The geometry's
        /// Shape must be a clsLocation or the casts below throw InvalidCastException.
        /// </summary>
        private bool AddPlacementGroupArea(clsBaseComponent geometry, string shapeId)
        {
            EDMDFunctionalItemShape9 item = new EDMDFunctionalItemShape9();
            item.Name = geometry.Name;
            // The id depends only on the geometry name, so two areas with the same name get the
            // same id. AddPlacementGroupArea_New adds a counter to tell them apart.
            item.id = "PlacementGroupArea_" + geometry.Name;
            item.FunctionalItemShapeType = "PlacementGroupArea";
            item.ShapeElement = shapeId;
            
            double xPos = 0;
            xPos = ((clsLocation)geometry.Shape).Xpos;

            double yPos = 0;
            yPos = ((clsLocation)geometry.Shape).Ypos;

            EDMD.Common.AddItem(ref FunctionalItemShape5, item, "", false);

            return true;
        }
        /// <summary>
        /// Same as AddPlacementGroupArea, but it makes the id unique by adding a counter, and it
        /// returns that id instead of true.
        /// </summary>
        private string AddPlacementGroupArea_New(clsBaseComponent geometry, string shapeId)
        {
            EDMDFunctionalItemShape9 item = new EDMDFunctionalItemShape9();
            item.Name = geometry.Name;
            int counter = 1;

            // The counter is one more than the number of functional item shapes of every type
            // already stored, or 1 when the array does not exist yet.
            if (FunctionalItemShape5 != null)
            {
                counter = FunctionalItemShape5.Length + 1;
            }
            // For example, with two shapes already stored and the name "G1", the id becomes
            // "PlacementGroupArea_G1_3".
            item.id = "PlacementGroupArea_" + geometry.Name + "_" + counter.ToString();
            item.FunctionalItemShapeType = "PlacementGroupArea";
            item.ShapeElement = shapeId;

            double xPos = 0;
            xPos = ((clsLocation)geometry.Shape).Xpos;

            double yPos = 0;
            yPos = ((clsLocation)geometry.Shape).Ypos;

            EDMD.Common.AddItem(ref FunctionalItemShape5, item, "", false);

            return item.id;
        }
        /// <summary>
        /// Adds a "UserAreaLayer" functional item shape with id "UserAreaLayer_" plus the geometry
        /// name, pointing to shapeId. Like AddPlacementGroupArea, it needs a clsLocation shape.
        /// </summary>
        private bool AddUserAreaLayer(clsBaseComponent geometry, string shapeId)
        {
            EDMDFunctionalItemShape9 item = new EDMDFunctionalItemShape9();
            item.Name = geometry.Name;
            item.id = "UserAreaLayer_" + geometry.Name;
            item.FunctionalItemShapeType = "UserAreaLayer";
            item.ShapeElement = shapeId;
            

            double xPos = 0;
            xPos = ((clsLocation)geometry.Shape).Xpos;

            double yPos = 0;
            yPos = ((clsLocation)geometry.Shape).Ypos;

            EDMD.Common.AddItem(ref FunctionalItemShape5, item, "", false);
            return true;
        }

        

        /// <summary>
        /// Builds an inter-stratum hole feature from the geometry through CreateFeatureFromHole,
        /// passing this data set, and stores it in InterStratumFeature5. It returns the feature's
        /// id.
        /// </summary>
        private string AddHole(clsBaseComponent geometry, string shapeId)
        {
            //Create an EDMDInterStratumFeature object.
            EDMDInterStratumFeature interStratumFeature = EDMDInterStratumFeature.CreateFeatureFromHole("HOLEFEATURE", shapeId, geometry, this );

            //Add the EDMDInterStratumFeature object to the result.

            EDMD.Common.AddItem(ref InterStratumFeature5, interStratumFeature, "HOLEFEATURE", true);

            return interStratumFeature.id;
        }
        /// <summary>
        /// Same as AddHole, but it then ties the feature to exactly one named stratum.
        /// </summary>
        private string AddHole_New(clsBaseComponent geometry, string shapeId, string startumName)
        {
            //Create an EDMDInterStratumFeature object.
            EDMDInterStratumFeature interStratumFeature = EDMDInterStratumFeature.CreateFeatureFromHole("HOLEFEATURE", shapeId, geometry, this);
            // Resizes the Stratum array to a single slot, so any other entries
            // CreateFeatureFromHole placed there are dropped. The next line overwrites the
            // remaining slot.
            Array.Resize(ref interStratumFeature.Stratum, 1);
            interStratumFeature.Stratum[0] = startumName;

            //Add the EDMDInterStratumFeature object to the result.
            EDMD.Common.AddItem(ref InterStratumFeature5, interStratumFeature, "HOLEFEATURE", true);


            return interStratumFeature.id;
        }

        /// <summary>
        /// Creates a physical assembly component that references shapeId and returns its id. The
        /// geometry argument is not read here.
        /// </summary>
        private string AddComponent(clsBaseComponent geometry, string shapeId)
        {
            //Create an EDMDAssemblyComponent object.
            EDMDAssemblyComponent assyComp = new EDMDAssemblyComponent("COMPONENT", shapeId, "Physical");
            //Add the EDMDAssemblyComponent object to the result.
            EDMD.Common.AddItem(ref AssemblyComponent5, assyComp, "COMPONENT", true);

            return assyComp.id;
        }

        /// <summary>
        /// Finds the transaction that an instance's earlier change belongs to, searching
        /// mPreviousChanges by the instance's EDM assembly id.
        /// </summary>
        private string GetTransactionIdByEDMAssyId(cwUDTDEF.clsInstance inst)
        {
            EDMDChange change = null;
            EDMDTransaction transaction = null;
            

            string EDMAssemblyId = inst.EDMDAssemblyID;
            // Only an empty string falls back to the instance ID. Any other value, including one
            // never matched, is searched as it is.
            if (EDMAssemblyId == "")
            {
                EDMAssemblyId = inst.ID;
            }

            // With no previous changes loaded, change stays null and the method returns "".
            if (mPreviousChanges != null)
            {
                change = mPreviousChanges.GetChangeByIdNumber(EDMAssemblyId, out transaction);
            }

            if (change != null)
            {
                return change.GetTransactionId();
            }

            // The empty string means no previous change or transaction was found.
            return "";
        }

        /// <summary>
        /// Returns the history records held in mPreviousChanges for the given assembly id, or null
        /// when no previous changes are loaded.
        /// </summary>
        private EDMDHistoryRecord[] GetHistoryRecordsFromChangesById(string EDMDAssyId)
        {
            if (mPreviousChanges != null)
            {
                return mPreviousChanges.GetHistoryRecordsByIdNumber(EDMDAssyId);
            }

            return null;
        }

        /// <summary>
        /// Convenience overload that forwards every argument to the AddItem overload taking
        /// useDelta, with useDelta set to false.
        /// </summary>
        private void AddItem(clsBaseComponent geometry, clsBaseComponent component, ref EDMDItem brdAssyItem, EDMDBase.UnitsEnum units,
            EDMDBase.AngularUnitsEnum angUnits, bool baseLine, string scope, string prefix, EDMDMain.EDMDBoardInfo bi, int sequence, 
            ref EDMDChanges changes)
        {
            AddItem(geometry, component, ref brdAssyItem, units, angUnits, baseLine, scope, prefix, bi, sequence, false, ref changes);
        }
        /// <summary>
        /// Convenience overload that forwards to the AddItem_New overload taking useDelta, with
        /// useDelta false, passing the layers, item number and instance through unchanged.
        /// </summary>
        private void AddItem_New(clsBaseComponent geometry, clsBaseComponent component, ref EDMDItem brdAssyItem, EDMDBase.UnitsEnum units,
            EDMDBase.AngularUnitsEnum angUnits, bool baseLine, string scope, string prefix, EDMDMain.EDMDBoardInfo bi, int sequence,
            ref EDMDChanges changes, ref clsLayer[] objLayers, int itemNumber = -1, clsInstance objInst = null)
        {
            AddItem_New(geometry, component, ref brdAssyItem, units, angUnits, baseLine, scope, prefix, bi, sequence, false, ref changes,ref objLayers,itemNumber, objInst);
        }

        /// <summary>
        /// Writes the EDMD items for one component instance according to its Changed state. Added
        /// and moved instances get new geometry, a package cell item, a description item and an
        /// assembly item. Deleted instances get an external-geometry placeholder with old and new
        /// board items. Every call then records a change for fullAssyId in changes when changes is
        /// not null.
        /// </summary>
        private void AddChangedCompItem(clsBaseComponent geometry, clsBaseComponent component, ref EDMDItem brdAssyItem, EDMDBase.UnitsEnum units,
            EDMDBase.AngularUnitsEnum angUnits, bool baseLine, string scope, string prefix, EDMDMain.EDMDBoardInfo bi, int sequence,
            bool useDelta, ref EDMDChanges changes, ref clsLayer[] objLayers, int itemNumber = -1, clsInstance objArgInst = null, string msgType="")
        {
            // The part number is used as the number of the description item's identifier.
            string assyId = ((clsComponent)component).PartNumber;

            int zAxisRotation = 0;
            // The z-axis rotation flag is 1 for a bottom-side instance and 0 for a top-side one.
            // It is passed to every item instance built below.
            if (objArgInst.OnTop == false)
            {
                zAxisRotation = 1;
            }

            bool keepoutFront = false;
            double xPos = ((clsLocation)geometry.Shape).Xpos;

            double yPos = ((clsLocation)geometry.Shape).Ypos;

            string componentId = "1";
            string packageCellItemId = "";
            string fullAssyId = "";

            // Responses, and changes scoped to ECADSYSTEM, use the instance ID alone. Every other
            // case builds a composite id: geometry "G7" with instance "U3" gives "SW::G7::U3".
            if (msgType == "Response" || (msgType == "Change" && scope == "ECADSYSTEM"))
            {
                fullAssyId = objArgInst.ID;
            }
            else
            {
                fullAssyId = "SW::" + geometry.ID + "::" + objArgInst.ID;
            }
            

            
            EDMDIdentifier identifier;

            // Added and moved instances are handled the same way: new shape, component and items.
            // Other states, apart from deleted, skip both branches and get only the change record.
            if (objArgInst.Changed == clsInstance.InstanceChanged.insAdded || objArgInst.Changed == clsInstance.InstanceChanged.insMoved)
            
            {
                double layerLowerBound, layerUpperBound;
                layerLowerBound = layerUpperBound = 0;
                int i;

                // Uses the bounds of the first extrusion that spans both sides. When none matches,
                // the bounds stay 0 and the first extrusion gives the shape.
                for (i = 0; i < geometry.Shape.nExtrusions; i++)
                {
                    if (geometry.Shape.Extrusions[i].ExtrudeType == clsExtrusion.enmExtrudeType.exBothOf)
                    {
                        layerLowerBound = geometry.Shape.Extrusions[i].zMin;
                        layerUpperBound = geometry.Shape.Extrusions[i].zMax;
                        break;
                    }
                }

                // When the loop found an extrusion of type exBothOf, i is its index. Otherwise i
                // equals nExtrusions and the first extrusion is used, with both bounds left at 0.
                // Coordinates are given as the geometry location's X and Y.
                EDMDShapeElement componentShape = UDTExtrusionToShape(geometry.Shape.Extrusions[i < geometry.Shape.nExtrusions ? i : 0], units, angUnits, xPos, yPos, prefix,
                    useCompositeCurves, true, GetInstanceType(geometry), out keepoutFront, layerLowerBound, layerUpperBound);
                componentId = AddComponent(geometry, componentShape.id);
                
                clsComponent comp = (clsComponent)component;
                
                EDMDItem packageCellItem = null;
                
                // The package cell item is numbered by itemNumber. With the default of -1 its
                // number is "-1". Its BaseLine is cleared after construction.
                packageCellItem = new EDMDItem(prefix + "ITEM", itemNumber.ToString(), "Component_Pin_1", "single", new EDMDIdentifier(scope, itemNumber.ToString(), 1, 0, 1), null, baseLine);        
                packageCellItem.BaseLine = null;
                
                EDMD.Common.AddItem(ref Item5, packageCellItem, prefix + "ITEM", true);


                // Create Component Description Item
                EDMDItem description = null;                
                // The description item's identifier uses the part number, it references the new
                // assembly component, and its package name is the component's name in MCADSYSTEM
                // scope.
                description = new EDMDItem(prefix + "ITEM", "Package Cell", GetItemDescription(geometry.Type, "GEOMETRY"), "single", new EDMDIdentifier(scope, assyId, 1, 0, 1), componentId, baseLine);
                description.PackageName = new EDMDName();
                description.PackageName.SystemScope = "MCADSYSTEM";
                description.PackageName.ObjectName = ((clsComponent)component).Name;
                description.BaseLine = null;
                EDMDItemInstance des2 = null;
                                
                // Instance positions are stored in metric and converted to the output units, and
                // rotation is converted from degrees to angUnits. The description's instance
                // points to the package cell item.
                des2 = new EDMDItemInstance(packageCellItem.id, new EDMDName(scope, itemNumber.ToString()),EDMDBase.ConvertUnits(objArgInst.Xpos, EDMDBase.UnitsEnum.Metric, units),
                 EDMDBase.ConvertUnits(objArgInst.Ypos, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertAngularUnits(objArgInst.Rotation, EDMDBase.AngularUnitsEnum.Degs, angUnits), zAxisRotation, "", component.PartNumber, component.Name, objArgInst.OnTop, 0, scope, angUnits, version);
                des2.Name = itemNumber.ToString();
                description.nItemInstances.Add(des2);

                EDMD.Common.AddItem(ref Item5, description, "ITEM", true);

                if (packageCellItem != null)
                {
                    packageCellItemId = packageCellItem.id;
                }

                EDMDItem assyItem = null;                
                // The assembly item carries fullAssyId at sequence 1 and holds the one placed
                // instance of this component.
                assyItem = new EDMDItem("", "PCB", "NEW BOARD DESCRIPTION", "assembly", new EDMDIdentifier(scope, fullAssyId, 1, 0, 1), componentId, baseLine);
                EDMDItemInstance ii1 = null;                
                ii1 = new EDMDItemInstance(packageCellItemId, new EDMDName(scope, fullAssyId), EDMDBase.ConvertUnits(objArgInst.Xpos, EDMDBase.UnitsEnum.Metric, units),
                EDMDBase.ConvertUnits(objArgInst.Ypos, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertAngularUnits(objArgInst.Rotation, EDMDBase.AngularUnitsEnum.Degs, angUnits), zAxisRotation, "", component.PartNumber, component.Name, objArgInst.OnTop, 0, scope, angUnits, version);          
                // Four user properties go in fixed order: REFDES, PARTNUM, PKGNAME, SIDE. SIDE is
                // "TOP" or "BOTTOM" from OnTop.
                ii1.UserProperty = new EDMDUserProperty[4];
                ii1.UserProperty[0] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "REFDES"), objArgInst.RefDes);
                ii1.UserProperty[1] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "PARTNUM"), component.PartNumber);
                ii1.UserProperty[2] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "PKGNAME"), component.Name);

                if (objArgInst.OnTop == true)
                {
                    ii1.UserProperty[3] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "SIDE"), "TOP");
                }
                else
                {
                    ii1.UserProperty[3] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "SIDE"),"BOTTOM");
                }
                

                ii1.Name = null;
                // After construction, the instance's Item is set to the description item's id,
                // replacing the package cell id passed to the constructor.
                ii1.Item = description.id;
                assyItem.nItemInstances.Add(ii1);

                // For a response, the first instance's revision status sets Accept. A status that
                // is neither Accept nor Reject leaves Accept unset.
                if (msgType == "Response") 
                {
                    if (((clsComponent)component).Instances[0].Status == clsInstance.RevisionStatus.Accept)
                    {
                        assyItem.Accept = new EDMDAccept(true);
                    }
                    else if (((clsComponent)component).Instances[0].Status == clsInstance.RevisionStatus.Reject)
                    {
                        assyItem.Accept = new EDMDAccept(false);
                    }
                }
                
                // Layers are numbered from zero in the location but from one in the name, so layer
                // 0 gives "INNER_LAYER_1".
                assyItem.AssembleToName = "INNER_LAYER_" + (objArgInst.Location.layer + 1).ToString();                

                EDMD.Common.AddItem(ref Item5, assyItem, "ITEM", true);
                

                

            }

            // - This tag denotes that the MCAD object is deleted
            else if (objArgInst.Changed == clsInstance.InstanceChanged.insDeleted)
            {
                // For a deleted instance, the geometry is an external source with empty fields,
                // wrapped in an external geometric model and then a feature shape element. Each
                // object is stored before the next one references its id.
                EDMDExternalSource4 extSource = new EDMDExternalSource4("EXTERNALSOURCE", "", "", null);
            
                EDMD.Common.AddItem(ref ExternalSource5, extSource, "EXTERNALSOURCE", true);

                EDMDExternalGeometricModel extGeomModel = new EDMDExternalGeometricModel("EXTERNALGEOMETRY", "ExternalGeometricModel", extSource.id);

                EDMD.Common.AddItem(ref ExternalGeometricModels, extGeomModel, "EXTERNALGEOMETRY", true);

                // The shape element is given the model's id as its third constructor argument.
                EDMDShapeElement componentShape = new EDMDShapeElement(prefix + "SHAPE", "FeatureShapeElement", extGeomModel.id);
            
                EDMD.Common.AddItem(ref ShapeElement, componentShape, "SHAPE", true);

                componentId = AddComponent(geometry, componentShape.id);
                clsComponent comp = (clsComponent)component;

                // The geometry item is always scoped to MCADSYSTEM at sequence 0, whatever scope
                // is passed in.
                EDMDItem geoItem = new EDMDItem(prefix + "ITEM", "PCB", "Component geometry", "single", new EDMDIdentifier("MCADSYSTEM", fullAssyId, 1, 0, 0), componentId, baseLine);
                geoItem.BaseLine = null;
                geoItem.PackageName = new EDMDName();
                geoItem.PackageName.SystemScope = "MCADSYSTEM";
                geoItem.PackageName.ObjectName = ((clsComponent)component).Name;
                EDMD.Common.AddItem(ref Item5, geoItem, prefix + "ITEM", true);

                EDMDItem oldAssyItem = null;

                // Change messages scope the old board item to MCADSYSTEM. Other messages use the
                // caller's scope.
                if (msgType=="Change")
                {
                    oldAssyItem = new EDMDItem(prefix + "ITEM", "PCB", "OLD BOARD DESCRIPTION", "assembly", new EDMDIdentifier("MCADSYSTEM", fullAssyId, 1, 0, 0), null, baseLine);
                }
                else
                {
                    oldAssyItem = new EDMDItem(prefix + "ITEM", "PCB", "OLD BOARD DESCRIPTION", "assembly", new EDMDIdentifier(scope, fullAssyId, 1, 0, 0), null, baseLine);
                }                
                oldAssyItem.BaseLine = null;
                // The old board description holds one instance of the geometry item, named by part
                // number, with the same four user properties as in the added case.
                EDMDItemInstance ii3 = new EDMDItemInstance(geoItem.id, new EDMDName(scope, component.PartNumber));
                
                ii3.UserProperty = new EDMDUserProperty[4];
                ii3.UserProperty[0] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "REFDES"), objArgInst.RefDes);
                ii3.UserProperty[1] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "PARTNUM"), component.PartNumber);
                ii3.UserProperty[2] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "PKGNAME"), component.Name);

                if (objArgInst.OnTop == true)
                {
                    ii3.UserProperty[3] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "SIDE"), "TOP");
                }
                else
                {
                    ii3.UserProperty[3] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "SIDE"),"BOTTOM");
                }

                // The instance name is set to fullAssyId in MCADSYSTEM scope, the same name the
                // change record marks as deleted.
                ii3.InstanceName = new EDMDName("MCADSYSTEM", fullAssyId);
                
                oldAssyItem.nItemInstances.Add(ii3);

                EDMD.Common.AddItem(ref Item5, oldAssyItem, "ITEM", true);

                if (geoItem != null)
                {
                    packageCellItemId = geoItem.id;
                }


                EDMDItem newAssyItem = null;
                
                // The new board description is at sequence 1 and has its item instances set to
                // null, so it lists no instance.
                newAssyItem = new EDMDItem("", "PCB", "NEW BOARD DESCRIPTION", "assembly", new EDMDIdentifier ("MCADSYSTEM", fullAssyId, 1, 0, 1), null, baseLine);
                newAssyItem.ItemInstance = null;

                if (msgType == "Response")
                {
                    if (((clsComponent)component).Instances[0].Status == clsInstance.RevisionStatus.Accept)
                    {
                        newAssyItem.Accept = new EDMDAccept(true);
                    }
                    else if (((clsComponent)component).Instances[0].Status == clsInstance.RevisionStatus.Reject)
                    {
                        newAssyItem.Accept = new EDMDAccept(false);
                    }
                }
                EDMD.Common.AddItem(ref Item5, newAssyItem, "ITEM", true);


            }

            // The change identifier uses the caller's scope and sequence, for every Changed state.
            identifier = new EDMDIdentifier(scope, fullAssyId, 1, 0, sequence);

            // When changes is null, no change is recorded. The items added above stay in Item5
            // either way.
            if (changes != null)
            {
                EDMDAbstractChange change = changes.AddChange("", Environment.UserName, identifier);
                change.Change[0].Actor = Environment.UserName;
                change.Change[0].PredecessorItem = new EDMDIdentifier();
                change.Change[0].PredecessorItem.Name = "PCB";
                change.Change[0].PredecessorItem.Description = "THIS IS THE PREVIOUS VERSION";
                change.Change[0].PredecessorItem.SystemScope = "MCADSYSTEM";
                change.Change[0].PredecessorItem.Number = fullAssyId;
                change.Change[0].PredecessorItem.Version = 1;
                change.Change[0].PredecessorItem.Revision = 0;
                change.Change[0].PredecessorItem.Sequence = 0;
                change.Change[0].NewItem = new EDMDIdentifier();
                change.Change[0].NewItem.Name = "PCB";
                change.Change[0].NewItem.Description = "THIS IS THE NEW VERSION";
                change.Change[0].NewItem.SystemScope = "MCADSYSTEM";
                change.Change[0].NewItem.Number = fullAssyId;
                change.Change[0].NewItem.Version = 1;
                change.Change[0].NewItem.Revision = 0;
                change.Change[0].NewItem.Sequence = 1;

                // Only deletions name the removed instance. Added and moved instances leave
                // DeletedInstanceName unset.
                if (objArgInst.Changed == clsInstance.InstanceChanged.insDeleted)
                {
                    change.Change[0].DeletedInstanceName = new EDMDName("MCADSYSTEM", fullAssyId);
                }

                
                

                
            }
        }

        #endregion

        #region "Utility Functions"

        /// <summary>
        /// Summarises a set of instances into moved, added and deleted flags. Each flag is set if
        /// at least one instance has that state, so one call can report several states at once.
        /// </summary>
        private InstanceChanged GetChangeType(clsInstance[] instances)
        {
            InstanceChanged ret = new InstanceChanged();

            // Flags are only ever set to true, never cleared, so their order in the array does not
            // matter.
            foreach (clsInstance instance in instances)
            {
                if (instance.Changed == clsInstance.InstanceChanged.insMoved)
                {
                    ret.IsMoved = true;
                }

                if (instance.Changed == clsInstance.InstanceChanged.insAdded)
                {
                    ret.IsAdded = true;
                }

                if (instance.Changed == clsInstance.InstanceChanged.insDeleted)
                {
                    ret.IsDeleted = true;
                }
            }

            return ret;
        }

        /// <summary>
        /// Stores a prepared inter-stratum feature along with its shape element and curve set, then
        /// links each parent to its child by id. A null feature is ignored.
        /// </summary>
        private void AddInterStratumFeature(EDMDInterStratumFeature stratumFeature)
        {
            if (stratumFeature != null)
            {
                EDMD.Common.AddItem(ref InterStratumFeature9, stratumFeature, stratumFeature.id, true);
                if (stratumFeature.ShapeElementObj != null)
                {
                    EDMD.Common.AddItem(ref ShapeElement, stratumFeature.ShapeElementObj, stratumFeature.ShapeElementObj.id, true);
                    // The reference is filled after the element is stored, using the id it has at
                    // that point.
                    stratumFeature.ShapeElement = stratumFeature.ShapeElementObj.id;

                    if (stratumFeature.ShapeElementObj.DefiningShapeCurveSetObj != null)
                    {
                        EDMD.Common.AddItem(ref CurveSet2d5, stratumFeature.ShapeElementObj.DefiningShapeCurveSetObj, stratumFeature.ShapeElementObj.DefiningShapeCurveSetObj.id, true);
                        stratumFeature.ShapeElementObj.DefiningShape = stratumFeature.ShapeElementObj.DefiningShapeCurveSetObj.id;
                    }
                }
            }
        }

        /// <summary>
        /// Stores a prepared stratum in Stratum5, followed by whichever of its technology, shape
        /// element and curve set exist. Unlike AddInterStratumFeature, it does not rewrite any
        /// reference fields.
        /// </summary>
        private void AddStratum(EDMDStratum stratum)
        {
            if (stratum != null)
            {
                // These calls pass an empty prefix and false, unlike the keep-in and board
                // builders, which pass a prefix and true.
                EDMD.Common.AddItem(ref Stratum5, stratum, "", false);

                if (stratum.StratumTechnologyObj != null)
                {
                    EDMD.Common.AddItem(ref StratumTechnology, stratum.StratumTechnologyObj, "", false);
                }

                if (stratum.ShapeElementObj != null)
                {
                    EDMD.Common.AddItem(ref ShapeElement, stratum.ShapeElementObj, "", false);

                    if (stratum.ShapeElementObj.DefiningShapeCurveSetObj != null)
                    {
                        EDMD.Common.AddItem(ref CurveSet2d5, stratum.ShapeElementObj.DefiningShapeCurveSetObj, "", false);
                    }
                }
            }
        }

        /// <summary>
        /// Returns the first stratum, in Stratums() order, whose lower bound matches lowerBound
        /// after both are rounded to EDMDMain.RoundAccuracy decimals. It returns null when none
        /// match or no strata exist.
        /// </summary>
        private EDMDStratum GetStratumByLowerBound(double lowerBound)
        {
            if (Stratums() != null)
            {
                foreach (EDMDStratum stratum in Stratums())
                {
                    // Rounding both sides absorbs floating-point noise: with 3 decimals, 1.6002
                    // and 1.6004 both become 1.6 and count as equal.
                    if (Math.Round(stratum.GetLowerBound(), EDMDMain.RoundAccuracy) == Math.Round(lowerBound, EDMDMain.RoundAccuracy))
                    {
                        return stratum;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Like GetStratumByLowerBound, but both the rounded lower and upper bounds must match.
        /// AddBoard tries this before falling back to the lower bound alone.
        /// </summary>
        private EDMDStratum GetStratumByBounds(double lowerBound, double upperBound)
        {
            if (Stratums() != null)
            {
                foreach (EDMDStratum stratum in Stratums())
                {
                    if (Math.Round(stratum.GetLowerBound(), EDMDMain.RoundAccuracy) == Math.Round(lowerBound, EDMDMain.RoundAccuracy) && Math.Round(stratum.GetUpperBound(), EDMDMain.RoundAccuracy) == Math.Round(upperBound, EDMDMain.RoundAccuracy))
                    {
                        return stratum;
                    }
                }
            }

            return null;
        }
        
        #endregion
    }
}
