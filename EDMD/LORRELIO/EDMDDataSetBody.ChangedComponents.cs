/*
 * Builds the items, instances and change records that describe changed PCB components in this data
 * set body, plus helpers for strata, inter-stratum features, type mapping and change lookups.
 * AddChangedCompItem branches on the instance's change state. An added or moved instance yields a
 * package item, a component item and an assembly item with a placed instance. A deleted instance
 * yields an external source, model and shape chain, then a delete item, an old item and an
 * instance-less new item. If a changes collection is given, it then appends a change record with
 * predecessor and new identifiers and transaction properties. Objects go into shared arrays
 * through EDMD.Common.AddItem, and later objects refer to earlier ones by id, so creation order
 * matters.
 */
using System;
using System.Xml.Serialization;
using cwUDTDEF;
using System.Windows.Forms;

namespace LORRELIO
{
    public partial class EDMDDataSetBody : EDMDBase
    {
        #region Adding subelements

        /// <summary>
        /// Appends the items for one changed component instance to this body and, when changes is
        /// not null, a change record for it. geometry is cast to clsComponent, so it must be one.
        /// objArgInst supplies placement: position, rotation, side and the REFDES property.
        /// objCompInst supplies the id, change state, status and associated changes. Positions are
        /// read as metric and converted to units; rotation is read in degrees and converted to
        /// angUnits. An instance that is not ADDED, MOVED or Deleted adds no items but can still
        /// get a change record.
        /// </summary>
        private void AddChangedCompItem(clsBaseComponent geometry, clsInstance objCompInst, ref EDMDItem brdAssyItem, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, bool baseLine,
            string scope, string prefix, EDMDMain.EDMDBoardInfo bi, int sequence, bool useDelta, ref EDMDChanges changes, ref clsLayer[] objLayers, int itemNumber = -1,
            clsInstance objArgInst = null, string msgType = "", string transactionID = "", string changeID = "", EDMDHistoryRecord[] historyRecords = null)
        {
            string compPartNum = ((clsComponent)geometry).PartNumber;
            // Side code passed to the item instances: 0 for top, 1 for bottom.
            int side = 0;
            if (!objArgInst.OnTop)
                side = 1;
            bool multiComponentInstance = false;
            // Shape origin, handed to the extrusion-to-shape conversion below.
            double x = geometry.Shape.Xpos;
            double y = geometry.Shape.Ypos;
            string shaperef = "1";
            string itemref = "";
            string instId = "";
            // For responses, and for changes scoped to ECADSYSTEM, the raw instance ID is used,
            // and an empty transaction ID is built from both IDs. For geometry "G7" and instance
            // "12" that gives "SW::G7::12". Otherwise an ID already containing "SW" in any case is
            // kept, and any other ID gets the same "SW::geometry::instance" prefix.
            if (msgType == "Response" || (msgType == "Change" && scope == "ECADSYSTEM")) {
                instId = objCompInst.ID;
                if (transactionID == "") {
                    transactionID = "SW::" + geometry.ID + "::" + objCompInst.ID;
                }
            } else if (objCompInst.ID.ToUpper().Contains("SW")) {
                instId = objCompInst.ID;
            } else {
                instId = "SW::" + geometry.ID + "::" + objCompInst.ID;
            }

            EDMDIdentifier identifier;
            // The outer choice uses the instance's change state, while the nested branches below
            // choose scope and description from geometry.Changed.
            if (objCompInst.Changed == clsInstance.InstanceChanged.ADDED || objCompInst.Changed == clsInstance.InstanceChanged.MOVED) {
                double currentZmin, currentZmax;
                currentZmin = currentZmax = 0;
                int i = 0;
                // Finds the first PROFILE extrusion and takes its Z range; if none exists, the
                // loop leaves i equal to nExtrusions and both heights stay 0.
                for (; i < geometry.Shape.nExtrusions; i++) {
                    if (geometry.Shape.Extrusions[i].ExtrudeType == clsExtrusion.enmExtrudeType.PROFILE) {
                        currentZmin = geometry.Shape.Extrusions[i].zMin;
                        currentZmax = geometry.Shape.Extrusions[i].zMax;
                        break;
                    }
                }
                // With a profile, the extrusion is converted to a shape element and registered
                // through AddComponent, which yields the shape reference used by the component
                // items; otherwise the reference comes from registering "NO_SHAPE".
                if (i < geometry.Shape.nExtrusions && geometry.Shape.Extrusions != null) {
                    EDMDShapeElement fse = UDTExtrusionToShape(geometry.Shape.Extrusions[i], units, angUnits, x, y, prefix, useCompositeCurves, true, GetInstanceType(geometry), out multiComponentInstance,
                        currentZmin, currentZmax, false);
                    shaperef = AddComponent(geometry, fse.id);
                } else {
                    shaperef = AddComponent(geometry, "NO_SHAPE");
                }
                clsComponent comp = (clsComponent)geometry;
                EDMDItem packageItem = null;
                // Across the package item, component item, item instance and assembly item,
                // identifiers use the "MCADSYSTEM" scope when the geometry is ADDED and msgType is
                // "Change". In every other case they use the caller's scope. itemNumber becomes
                // the name and identifier number, so the default gives "-1".
                if ((geometry.Changed == clsInstance.InstanceChanged.ADDED) && (msgType == "Change")) {
                    packageItem = new EDMDItem(prefix + "ITEM", itemNumber.ToString(), "Component_Pin_1", "single",
                        new EDMDIdentifier("MCADSYSTEM", itemNumber.ToString(), 1, 0, 1), null, baseLine);
                } else {
                    packageItem = new EDMDItem(prefix + "ITEM", itemNumber.ToString(), "Component_Pin_1", "single",
                        new EDMDIdentifier(scope, itemNumber.ToString(), 1, 0, 1), null, baseLine);
                }

                // BaseLine is cleared after construction, so the baseLine argument does not remain
                // on this item.
                packageItem.BaseLine = null;
                // The package item is stored before its id is read by the item instance and by
                // itemref below.
                EDMD.Common.AddItem(ref Item5, packageItem, prefix + "ITEM", true);
                EDMDItem comp_item = null;
                // The component item is keyed by the part number and carries the shape reference
                // obtained above.
                if ((geometry.Changed == clsInstance.InstanceChanged.ADDED) &&
                        (msgType == "Change")) {
                        comp_item = new EDMDItem(prefix + "ITEM",
                            "Package Cell", GetItemDescription(geometry.Type, "GEOMETRY"), "single",
                            new EDMDIdentifier("MCADSYSTEM", compPartNum, 1, 0, 1), shaperef, baseLine);
                   } else {
                        comp_item = new EDMDItem(prefix + "ITEM",
                            "Package Cell", GetItemDescription(geometry.Type, "GEOMETRY"), "single",
                            new EDMDIdentifier(scope, compPartNum, 1, 0, 1), shaperef, baseLine);
                   }

                // The package name is always in "MCADSYSTEM" scope, whatever scope the item uses.
                comp_item.PackageName = new EDMDName();
                comp_item.PackageName.SystemScope = "MCADSYSTEM";
                comp_item.PackageName.ObjectName = ((clsComponent)geometry).Name;
                comp_item.BaseLine = null;
                // With rotateBottomComponents set, bottom-side parts are turned half a turn while
                // staying within 0 to 360 for inputs in that range. For example, 90 becomes 270,
                // 270 becomes 90 and 180 becomes 0.
                double rotation = objArgInst.Rotation;
                if (EDMDMain.rotateBottomComponents && !objArgInst.OnTop) {
                    if (rotation < 180) rotation += 180;
                    else rotation -= 180;
                }
                EDMDItemInstance itemInst = null;
                if ((geometry.Changed == clsInstance.InstanceChanged.ADDED) && (msgType == "Change")) {
        // Instance of the package item placed on the component item, at the converted board
        // position and rotation.
        itemInst = new EDMDItemInstance(packageItem.id, new EDMDName("MCADSYSTEM", itemNumber.ToString()),
            EDMDBase.ConvertUnits(objArgInst.Xpos, EDMDBase.UnitsEnum.Metric, units),
            EDMDBase.ConvertUnits(objArgInst.Ypos, EDMDBase.UnitsEnum.Metric, units),
            EDMDBase.ConvertAngularUnits(rotation, EDMDBase.AngularUnitsEnum.Degs, angUnits),
            side, "", geometry.PartNumber, geometry.Name, objArgInst.OnTop, 0, "MCADSYSTEM", angUnits, version);
                } else {
        itemInst = new EDMDItemInstance(packageItem.id, new EDMDName(scope, itemNumber.ToString()),
            EDMDBase.ConvertUnits(objArgInst.Xpos, EDMDBase.UnitsEnum.Metric, units),
            EDMDBase.ConvertUnits(objArgInst.Ypos, EDMDBase.UnitsEnum.Metric, units),
            EDMDBase.ConvertAngularUnits(rotation, EDMDBase.AngularUnitsEnum.Degs, angUnits),
            side, "", geometry.PartNumber, geometry.Name, objArgInst.OnTop, 0, scope, angUnits, version);
                }

                // The instance name is replaced by the plain item number.
                itemInst.Name = itemNumber.ToString();
                comp_item.nItemInstances.Add(itemInst);
                EDMD.Common.AddItem(ref Item5, comp_item, "ITEM", true);
                // itemref becomes the package item's id, which the assembly instance below
                // references.
                if (packageItem != null)
                    itemref = packageItem.id;

                EDMDItem item = null;
                string name = "";
                // Mechanical components get an empty assembly item name; others use their
                // reference designator.
                if (!objCompInst.isMechComp) {
                    name = objCompInst.RefDes;
                }
                // Added components get the "New" description, with scope following the message
                // type. Moved components always use the caller's scope.
                if (geometry.Changed == clsInstance.InstanceChanged.ADDED) {
                    if (msgType == "Change") {
                        item = new EDMDItem("", name, "New Component Description", "assembly",
            new EDMDIdentifier("MCADSYSTEM", instId, 1, 0, 1), shaperef, baseLine);
                    } else {
                        item = new EDMDItem("", name, "New Component Description", "assembly",
                        new EDMDIdentifier(scope, instId, 1, 0, 1), shaperef, baseLine);
                    }
                } else {
                    item = new EDMDItem("", name, "Moved Component Description", "assembly",
                        new EDMDIdentifier(scope, instId, 1, 0, 1), shaperef, baseLine);
                }

                // The assembly item's instance points at the package item through itemref, and at
                // the component item through Item, set further down.
                EDMDItemInstance baseInst = null;
                if (geometry.Changed == clsInstance.InstanceChanged.ADDED) {
                    if (msgType == "Change") {
                        baseInst = new EDMDItemInstance(itemref, new EDMDName("MCADSYSTEM", instId),
                            EDMDBase.ConvertUnits(objArgInst.Xpos, EDMDBase.UnitsEnum.Metric, units),
                            EDMDBase.ConvertUnits(objArgInst.Ypos, EDMDBase.UnitsEnum.Metric, units),
                            EDMDBase.ConvertAngularUnits(rotation, EDMDBase.AngularUnitsEnum.Degs, angUnits),
                            side, "", geometry.PartNumber, geometry.Name, objArgInst.OnTop, 0, "MCADSYSTEM", angUnits, version);
                    } else {
                        baseInst = new EDMDItemInstance(itemref, new EDMDName(scope, instId),
                            EDMDBase.ConvertUnits(objArgInst.Xpos, EDMDBase.UnitsEnum.Metric, units),
                            EDMDBase.ConvertUnits(objArgInst.Ypos, EDMDBase.UnitsEnum.Metric, units),
                            EDMDBase.ConvertAngularUnits(rotation, EDMDBase.AngularUnitsEnum.Degs, angUnits),
                            side, "", geometry.PartNumber, geometry.Name, objArgInst.OnTop, 0, scope, angUnits, version);
                    }
                } else {
                    baseInst = new EDMDItemInstance(itemref, new EDMDName(scope, instId),
                        EDMDBase.ConvertUnits(objArgInst.Xpos, EDMDBase.UnitsEnum.Metric, units),
                        EDMDBase.ConvertUnits(objArgInst.Ypos, EDMDBase.UnitsEnum.Metric, units),
                        EDMDBase.ConvertAngularUnits(rotation, EDMDBase.AngularUnitsEnum.Degs, angUnits),
                        side, "", geometry.PartNumber, geometry.Name, objArgInst.OnTop, 0, scope, angUnits, version);
                }
                // Five slots: REFDES, PARTNUM, PKGNAME, SIDE and PLACED. Slot 0 stays null for
                // mechanical components.
                baseInst.UserProperty = new EDMDUserProperty[5];
                if (!objCompInst.isMechComp) {
                    baseInst.UserProperty[0] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "REFDES"), objArgInst.RefDes);
                }
                baseInst.UserProperty[1] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "PARTNUM"), geometry.PartNumber);
                baseInst.UserProperty[2] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "PKGNAME"), geometry.Name);
                // SIDE follows the same top flag that set the side code and the rotation flip.
                if (objArgInst.OnTop) {
                    baseInst.UserProperty[3] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "SIDE"), "TOP");
                } else {
                    baseInst.UserProperty[3] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "SIDE"), "BOTTOM");
                }
                baseInst.UserProperty[4] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "PLACED"), "true");
                // Unlike the package item's instance, this instance keeps no name.
                baseInst.Name = null;
                baseInst.Item = comp_item.id;
                item.nItemInstances.Add(baseInst);
                // Only responses carry an accept flag, and only for Accept or Reject status. Other
                // statuses leave Accept unset.
                if (msgType == "Response") {
                    if (objCompInst.Status == clsInstance.RevisionStatus.Accept) {
                        item.Accept = new EDMDAccept(true);
                    } else if (objCompInst.Status == clsInstance.RevisionStatus.Reject) {
                        item.Accept = new EDMDAccept(false);
                    }
                }
                item.AssembleToName = objCompInst.AssembleToName;
                EDMD.Common.AddItem(ref Item5, item, "ITEM", true);
            } else if (objCompInst.Changed == clsInstance.InstanceChanged.Deleted) {
                EDMDExternalSource4 externalSource = new EDMDExternalSource4("EXTERNALSOURCE", "", "", null);
                EDMD.Common.AddItem(ref ExternalSource5, externalSource, "EXTERNALSOURCE", true);
                EDMDExternalGeometricModel external = new EDMDExternalGeometricModel("EXTERNALGEOMETRY", "ExternalGeometricModel", externalSource.id);
                EDMD.Common.AddItem(ref ExternalGeometricModels, external, "EXTERNALGEOMETRY", true);

                EDMDShapeElement fse = new EDMDShapeElement(prefix + "SHAPE", "FeatureShapeElement", external.id);
                EDMD.Common.AddItem(ref ShapeElement, fse, "SHAPE", true);
                shaperef = AddComponent(geometry, fse.id);

                clsComponent comp = (clsComponent)geometry;
                // The delete item uses "MCADSYSTEM" scope and sequence 0, whereas the assembly
                // items for added or moved components use sequence 1.
                EDMDItem delete_item = new EDMDItem(prefix + "ITEM",
                    "PCB", "Component geometry", "single",
                 new EDMDIdentifier("MCADSYSTEM", instId, 1, 0, 0), shaperef, baseLine);
                 delete_item.BaseLine = null;
                delete_item.PackageName = new EDMDName();
                delete_item.PackageName.SystemScope = "MCADSYSTEM";
                delete_item.PackageName.ObjectName = ((clsComponent)geometry).Name;

                EDMD.Common.AddItem(ref Item5, delete_item, prefix + "ITEM", true);

                // The old item's scope depends only on the message type, not on the geometry's
                // change state.
                EDMDItem old_item = null;
                if (msgType == "Change") {
                    old_item = new EDMDItem(prefix + "ITEM", "PCB", "OLD BOARD DESCRIPTION", "assembly",
                        new EDMDIdentifier("MCADSYSTEM", instId, 1, 0, 0), null, baseLine);
                } else {
                    old_item = new EDMDItem(prefix + "ITEM", "PCB", "OLD BOARD DESCRIPTION", "assembly",
                        new EDMDIdentifier(scope, instId, 1, 0, 0), null, baseLine);
                }

                old_item.BaseLine = null;
                // The old item's single instance references the delete item. It is named by part
                // number in the caller's scope and carries four properties, with no PLACED entry.
                EDMDItemInstance delItemRef = new EDMDItemInstance(delete_item.id, new EDMDName(scope, geometry.PartNumber));
                delItemRef.UserProperty = new EDMDUserProperty[4];
                if (!objCompInst.isMechComp) {
                    delItemRef.UserProperty[0] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "REFDES"), objArgInst.RefDes);
                }
                delItemRef.UserProperty[1] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "PARTNUM"), geometry.PartNumber);
                delItemRef.UserProperty[2] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "PKGNAME"), geometry.Name);
                if (objArgInst.OnTop) {
                    delItemRef.UserProperty[3] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "SIDE"), "TOP");
                } else {
                    delItemRef.UserProperty[3] = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "SIDE"), "BOTTOM");
                }
                // The instance name uses the same instance ID that the change record's
                // DeletedInstanceName uses.
                delItemRef.InstanceName = new EDMDName("MCADSYSTEM", instId);
                old_item.nItemInstances.Add(delItemRef);

                EDMD.Common.AddItem(ref Item5, old_item, "ITEM", true);

                if (delete_item != null)
                    itemref = delete_item.id;

                string name = "";
                if (!objCompInst.isMechComp) {
                    name = objCompInst.RefDes;
                }
                // The new item for a deletion always uses "MCADSYSTEM" scope and carries no item
                // instance.
                EDMDItem item = new EDMDItem("", name,
                    "NEW BOARD DESCRIPTION", "assembly",
                    new EDMDIdentifier("MCADSYSTEM", instId, 1, 0, 1), null, baseLine);
                item.ItemInstance = null;

                if (msgType == "Response") {
                    if (objCompInst.Status == clsInstance.RevisionStatus.Accept) {
                        item.Accept = new EDMDAccept(true);
                    } else if (objCompInst.Status == clsInstance.RevisionStatus.Reject) {
                        item.Accept = new EDMDAccept(false);
                    }
                }

                EDMD.Common.AddItem(ref Item5, item, "ITEM", true);
            }

            // The change identifier uses the caller's scope and sequence in every branch.
            identifier = new EDMDIdentifier(scope, instId, 1, 0, sequence);
            if (changes != null) {
                EDMDAbstractChange emdlChangeMain = null;
                string status = "";
                // A non-empty associated-change list gives a grouped status such as
                // "GroupedChanges_U5" for RefDes "U5"; otherwise the status stays empty.
                if (objCompInst.compAssociatedChanges.Count > 0) {
                    status = "GroupedChanges_" + objCompInst.RefDes;
                }
                // AddChange returns a record whose first entry is filled here, with the current
                // operating-system user as actor.
                emdlChangeMain = changes.AddChange(status, global::System.Environment.UserName, identifier, null, false);
                emdlChangeMain.Change[0].Actor = global::System.Environment.UserName;
                // The predecessor and new identifiers share the name "PCB", number instId, version
                // 1 and revision 0, and differ only in description and in sequence (0 versus 1).
                emdlChangeMain.Change[0].PredecessorItem = new EDMDIdentifier();
                emdlChangeMain.Change[0].PredecessorItem.Name = "PCB";
                emdlChangeMain.Change[0].PredecessorItem.Description = "THIS IS THE PREVIOUS VERSION";
                emdlChangeMain.Change[0].PredecessorItem.SystemScope = scope;
                emdlChangeMain.Change[0].PredecessorItem.Number = instId;
                emdlChangeMain.Change[0].PredecessorItem.Version = 1;
                emdlChangeMain.Change[0].PredecessorItem.Revision = 0;
                emdlChangeMain.Change[0].PredecessorItem.Sequence = 0;
                emdlChangeMain.Change[0].NewItem = new EDMDIdentifier();
                emdlChangeMain.Change[0].NewItem.Name = "PCB";
                emdlChangeMain.Change[0].NewItem.Description = "THIS IS THE NEW VERSION";
                emdlChangeMain.Change[0].NewItem.SystemScope = scope;
                emdlChangeMain.Change[0].NewItem.Number = instId;
                emdlChangeMain.Change[0].NewItem.Version = 1;
                emdlChangeMain.Change[0].NewItem.Revision = 0;
                emdlChangeMain.Change[0].NewItem.Sequence = 1;
                // Deletions also record the removed instance's name.
                if (objCompInst.Changed == clsInstance.InstanceChanged.Deleted) {
                    emdlChangeMain.Change[0].DeletedInstanceName = new EDMDName(scope, instId);
                }
                // For changes and responses the entry takes the transaction ID. History records
                // are looked up by assembly ID. The historyRecords argument is used only when that
                // lookup returns null and a transaction ID exists.
                if (msgType == "Change" || msgType == "Response") {
                    emdlChangeMain.Change[0].id = transactionID;
                    EDMDHistoryRecord[] histories = GetHistoryRecordsFromChangesById(objCompInst.EDMDAssemblyID);
                    if (transactionID != "" && histories == null) {
                        histories = historyRecords;
                    }
                    // Only added instances ask SetProperties to include an item instance.
                    bool addItemInstance = false;
                    if (objCompInst.Changed == clsInstance.InstanceChanged.ADDED) { addItemInstance = true; }
                    // The transaction state is Accept only for Accept status; Reject and any other
                    // status produce Reject.
                    if (objCompInst.Status == clsInstance.RevisionStatus.Accept) {
                        emdlChangeMain.Change[0].SetProperties(transactionID, "ECADSYSTEM", "SolidWorks", "", "",
                            EDMDChange.EDMDTransactionTypeEnum.IDX_OBJECT_COMPONENT, EDMDChange.EDMDTransactionStateEnum.Accept, histories, default(clsBaseComponent.ComponentType), addItemInstance);
                    } else {
                        emdlChangeMain.Change[0].SetProperties(transactionID, "ECADSYSTEM", "SolidWorks", "", "",
                            EDMDChange.EDMDTransactionTypeEnum.IDX_OBJECT_COMPONENT, EDMDChange.EDMDTransactionStateEnum.Reject, histories, default(clsBaseComponent.ComponentType), addItemInstance);
                    }
                    EDMDAbstractChange associatedChange;

                    // Each associated change contributes its first entry, growing the array by one
                    // each time. With two associated changes, Change ends with three entries.
                    if (objCompInst.compAssociatedChanges != null) {
                        for (int j = 0; j < objCompInst.compAssociatedChanges.Count; j++) {
                            associatedChange = (EDMDAbstractChange)objCompInst.compAssociatedChanges[j];
                            Array.Resize(ref emdlChangeMain.Change, emdlChangeMain.Change.Length + 1);
                            emdlChangeMain.Change[emdlChangeMain.Change.Length - 1] = associatedChange.Change[0];
                        }
                    }
                } else {
                    // Other message types get an empty id and the Baseline state. Added geometry
                    // keeps the transaction ID with an ADD transaction for CELL components.
                    // Deleted and other geometry both use an empty transaction ID with the
                    // component transaction type.
                    emdlChangeMain.Change[0].id = "";
                    EDMDHistoryRecord[] histories = GetHistoryRecordsFromChangesById(objCompInst.EDMDAssemblyID);
                    if (geometry.Changed == clsInstance.InstanceChanged.ADDED) {
                        emdlChangeMain.Change[0].SetProperties(transactionID, "ECADSYSTEM", "SolidWorks", "", "",
                            EDMDChange.EDMDTransactionTypeEnum.IDX_TRANSACTION_TYPE_ADD, EDMDChange.EDMDTransactionStateEnum.Baseline, histories, clsBaseComponent.ComponentType.CELL, false);
                    }else if (geometry.Changed == clsInstance.InstanceChanged.Deleted) {
                        emdlChangeMain.Change[0].SetProperties("", "ECADSYSTEM", "SolidWorks", "", "",
                            EDMDChange.EDMDTransactionTypeEnum.IDX_OBJECT_COMPONENT, EDMDChange.EDMDTransactionStateEnum.Baseline, histories, default(clsBaseComponent.ComponentType), false);
                    }else {
                        emdlChangeMain.Change[0].SetProperties("", "ECADSYSTEM", "SolidWorks", "", "",
                            EDMDChange.EDMDTransactionTypeEnum.IDX_OBJECT_COMPONENT, EDMDChange.EDMDTransactionStateEnum.Baseline, histories, default(clsBaseComponent.ComponentType), false);
                    }
                }
            }
        }

        /// <summary>
        /// Sets a flag for each change kind seen in the array, so several flags can be true at
        /// once. An empty array, or instances in other states, leave every flag false.
        /// </summary>
        private InstanceChanged GetChangeType(clsInstance[] instances) {
            InstanceChanged changeType = new InstanceChanged();
            foreach (clsInstance inst in instances) {
                if (inst.Changed == clsInstance.InstanceChanged.MOVED) {
                    changeType.IsMoved = true;
                } else if (inst.Changed == clsInstance.InstanceChanged.ADDED) {
                    changeType.IsAdded = true;
                } else if (inst.Changed == clsInstance.InstanceChanged.Deleted) {
                    changeType.IsDeleted = true;
                }
            }
            return changeType;
        }

        /// <summary>
        /// Stores the feature, then its shape element, then that element's curve set, each keyed by
        /// its own id. After storing a child, it writes the child's id into the parent's reference
        /// field. Null objects at any level are skipped.
        /// </summary>
        private void AddInterStratumFeature(EDMDInterStratumFeature stratumFeature) {
            if (stratumFeature != null) {
                // Add feature
                EDMD.Common.AddItem(ref InterStratumFeature9, stratumFeature, stratumFeature.id, true);
                if (stratumFeature.ShapeElementObj != null) {
                    // Add ShapeElement
                    EDMD.Common.AddItem(ref ShapeElement, stratumFeature.ShapeElementObj, stratumFeature.ShapeElementObj.id, true);
                    stratumFeature.ShapeElement = stratumFeature.ShapeElementObj.id;

                    if (stratumFeature.ShapeElementObj.DefiningShapeCurveSetObj != null) {
                        // Add CurveSet2d
                        EDMD.Common.AddItem(ref CurveSet2d5, stratumFeature.ShapeElementObj.DefiningShapeCurveSetObj, stratumFeature.ShapeElementObj.DefiningShapeCurveSetObj.id, true);
                        stratumFeature.ShapeElementObj.DefiningShape = stratumFeature.ShapeElementObj.DefiningShapeCurveSetObj.id;
                    }
                }
            }
        }

        /// <summary>
        /// Stores the stratum with its technology, shape element and curve set, passing an empty
        /// key and false. Unlike the inter-stratum helper above, it does not write child ids back
        /// into the parent's reference fields.
        /// </summary>
        private void AddStratum(EDMDStratum stratum) {
            if (stratum != null) {
                // Add stratum
                EDMD.Common.AddItem(ref Stratum5, stratum, "", false);
                if (stratum.StratumTechnologyObj != null) {
                    // Add StratumTechnology
                    EDMD.Common.AddItem(ref StratumTechnology, stratum.StratumTechnologyObj, "", false);
                }
                if (stratum.ShapeElementObj != null) {
                    // Add ShapeElement
                    EDMD.Common.AddItem(ref ShapeElement, stratum.ShapeElementObj, "", false);
                    if (stratum.ShapeElementObj.DefiningShapeCurveSetObj != null) {
                        // Add CurveSet2d
                        EDMD.Common.AddItem(ref CurveSet2d5, stratum.ShapeElementObj.DefiningShapeCurveSetObj, "", false);
                    }
                }
            }
        }

        /// <summary>
        /// Returns the first stratum whose lower bound equals the given value after both are
        /// rounded to RoundAccuracy decimals. With 3 decimals, 1.6004 and 1.6001 both round to 1.6
        /// and match. Returns null when nothing matches or Stratums() is null.
        /// </summary>
        private EDMDStratum GetStratumByLowerBound(double lowerBound) {
            if (Stratums() != null) {
                foreach (EDMDStratum stratum in Stratums()) {
                    if (Math.Round(stratum.GetLowerBound(), EDMDMain.RoundAccuracy) ==
                        Math.Round(lowerBound, EDMDMain.RoundAccuracy)) return stratum;
                }
            }
            return null;
        }
        /// <summary>
        /// Same rounded comparison as above, but both lower and upper bounds must match; the first
        /// stratum that matches wins.
        /// </summary>
        private EDMDStratum GetStratumByBounds(double lowerBound, double upperBound) {
            if (Stratums() != null) {
                foreach (EDMDStratum stratum in Stratums()) {
                    if (Math.Round(stratum.GetLowerBound(), EDMDMain.RoundAccuracy) == Math.Round(lowerBound, EDMDMain.RoundAccuracy) &&
                        Math.Round(stratum.GetUpperBound(), EDMDMain.RoundAccuracy) == Math.Round(upperBound, EDMDMain.RoundAccuracy)) {
                        return stratum;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Maps a component type to the category string passed to the extrusion-to-shape
        /// conversion. All hole kinds map to "HOLE", all keepout kinds to "KEEPOUT", and CELL and
        /// INSTANCE to "COMPONENT". Any unlisted type yields an empty string.
        /// </summary>
        private string GetInstanceType(clsBaseComponent geometry) {
            string shapeType = "";
            switch (geometry.Type) {
                case clsBaseComponent.ComponentType.BOARD:
                    shapeType = "BOARD";
                    break;
                case clsBaseComponent.ComponentType.MAPPED_HOLE:
                    shapeType = "HOLE";
                    break;
                case clsBaseComponent.ComponentType.HOLE:
                    shapeType = "HOLE";
                    break;
                case clsBaseComponent.ComponentType.SLOT_HOLE:
                    shapeType = "HOLE";
                    break;
                case clsBaseComponent.ComponentType.TRACE:
                    shapeType = "TRACE";
                    break;
                case clsBaseComponent.ComponentType.COMPONENT_KEEPOUT:
                    shapeType = "KEEPOUT";
                    break;
                case clsBaseComponent.ComponentType.KEEPOUT_BOTH:
                    shapeType = "KEEPOUT";
                    break;
                case clsBaseComponent.ComponentType.KEEPOUT_DRILL:
                    shapeType = "KEEPOUT";
                    break;
                case clsBaseComponent.ComponentType.KEEPOUT_OUTLINE:
                    shapeType = "KEEPOUT";
                    break;
                case clsBaseComponent.ComponentType.KEEPOUT_TOP:
                    shapeType = "KEEPOUT";
                    break;
                case clsBaseComponent.ComponentType.KEEPOUT_BOT:
                    shapeType = "KEEPOUT";
                    break;
                case clsBaseComponent.ComponentType.KEEPOUT_INNER:
                    shapeType = "KEEPOUT";
                    break;
                case clsBaseComponent.ComponentType.KEEPOUT_OUTTER:
                    shapeType = "KEEPOUT";
                    break;
                case clsBaseComponent.ComponentType.CELL:
                    shapeType = "COMPONENT";
                    break;
                case clsBaseComponent.ComponentType.INSTANCE:
                    shapeType = "COMPONENT";
                    break;
                case clsBaseComponent.ComponentType.PLACEMENT_GROUP_AREA:
                    shapeType = "PlacementGroupArea";
                    break;
            }
            return shapeType;
        }

        #endregion
        /// <summary>
        /// Checks if the change exists in this Dataset; Change should hold NewItem (child) 
        /// </summary>
        /// <param name="change">Change which involves 2 items</param>
        /// <returns>true if change (child) was found; and false if change (child) was not found</returns>
        public bool ChangeExistsInDataSet(EDMDChange change) {
            string refDes = "";
            string compId = "";
            EDMDItem chgItem = null;
            compId = change.GetItemId();
            refDes = change.GetRefDes();

            // A reference designator takes priority. If one is present but matches no item, the id
            // lookups are not tried.
            if (!string.IsNullOrEmpty(refDes)) {
                chgItem = GetItemByRefDes(refDes, Items());
            } else if (!string.IsNullOrEmpty(compId)) {
                // Without a reference designator, the id is tried as item id, then as instance
                // name, then as identifier number, and the first hit wins. If both values are
                // empty, the result is false.
                chgItem = GetItemById(compId, Items());
                if (chgItem == null) {
                    chgItem = GetItemByInstanceName(compId, Items());
                }
                if (chgItem == null) {
                    chgItem = GetItemByIdentifierNumber(compId, Items());
                }
            }
            return chgItem != null;
        }

        /// <summary>
        /// Copy the parent and child item from this Dataset to the destination Dataset unchanged, if the parent item does not already exist. A new Item is created for the 
        ///     parent Item so that the related change ID can be attached to that new parent Item
        /// </summary>
        /// <param name="change">Change which involves 2 items</param>
        /// <param name="destBody">Destionation dataset</param>
        /// <param name="copyReference">True to add to the destination change as a reference (no action to item); False to add to the destination change as non-reference (action to the item)</param>
        /// <returns>0 item(s) copied; > 1 => number of items copied</returns>
        public int CopyCompleteItemTo(EDMDChange change, ref EDMDDataSetBody destBody, bool copyReference) {
            string refDes = "";
            string compId = "";
            int numCopied = 0;

            // Takes the id and reference designator from the change and delegates to the
            // string-based overload, returning its count unchanged.
            compId = change.GetItemId();
            refDes = change.GetRefDes();
            numCopied = CopyCompleteItemTo(compId, refDes, ref destBody, copyReference);
            return numCopied;
        }
    }
}
