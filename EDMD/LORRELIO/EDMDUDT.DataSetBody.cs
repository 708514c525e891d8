/*
 * Translates the cutout and outline geometry of an EDMD design into the UDT board model. It reads
 * inter-stratum features, design-layer strata, items, instances and change transactions through
 * members shared across the partial class. ToUDTCutOuts takes each cutout feature down one of
 * three paths chosen by msgType. A "Response" appends the Copy() of a matching extrusion from the
 * newest previous revision, a "Change" builds a fresh board extrusion, and any other case builds
 * per-instance extrusions or holes; deleted holes and extrusions are then added.
 * ToUDTBoardoutlineChange treats design-layer strata unused by any feature the same way and
 * replaces extrusions with the same identifier. Results go onto brd, and hasRejections and
 * revStatus are set on the instance.
 */
using System;
using System.Windows.Forms;
using System.Xml.Schema;
using System.Xml.Serialization;
using cwUDTDEF;
using cwOPTDEF;
using belbeLor;
using static cwUDTDEF.clsDataTable;

namespace LORRELIO {
    public partial class EDMDDataSetBody : EDMDBase {

        /// <summary>
        /// Returns the Cutout objects and adds them to the clsBoard object in the UDT design.
        /// </summary>
        /// <param name="boardInfo">Parent component object in the EDMD design containing the interstratum features and items</param> 
        /// <param name="brd">the board object in the UDT design</param>  
        private void ToUDTCutOuts(EDMDMain.EDMDBoardInfo boardInfo, clsBoard brd, clsECADRevisions prevRevs, bool isChangeFile, string msgType) {
            // These locals are declared once and reused for every feature in the loop below rather
            // than per feature, so a value such as parentItem is assigned only when its own search
            // succeeds.
            EDMDCurveSet2d defShape = null;
            EDMDCompositeCurve[] cc = null;
            EDMDItem itm = null;
            EDMDItemInstance[] instances = null;
            double dX = 0;
            double dY = 0;
            clsBaseGeometry prevGeomEle = null;
            clsBaseComponent.ComponentType objType;
            EDMDCircleCenter circleCenter = null;
            EDMDCartesianPoint pt = null;
            clsInstance prevRevInst = null;
            EDMDItem parentItem = null;
            #region cutouts
            // When no inter-stratum features exist the whole loop is skipped, but the deleted-hole
            // and deleted-extrusion handling after the region still runs against the previous
            // revisions.
            if (InterStratumFeatures() != null) {

                foreach (EDMDInterStratumFeature isf in InterStratumFeatures()) {

                    // Features with a type other than CUTOUT or PLATEDCUTOUT (any case) are also
                    // dropped further down, once the component type is chosen.
                    if (isf.InterStratumFeatureType == "") {
                        continue; //not a packaging feature.  Skip it 
                    }

                    // A shape element whose type contains "VIA" in any letter case is skipped, so
                    // vias never become board cutouts or holes; a null type passes through.
                    EDMDShapeElement shapeElement = GetShapeById(isf.ShapeElement);
                    if (shapeElement.ShapeElementType !=null && shapeElement.ShapeElementType.ToUpper().Contains("VIA")) {
                        continue;
                    }
                    // This flag sends a feature to the per-instance branch, where it becomes a
                    // clsHole on the board instead of a board extrusion; it can only turn true
                    // under the UseNewIDX3Project option.
                    bool isHoleWithMCADSystem = false;
                    if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                    {
                        if(isf.InterStratumFeatureType.ToUpper()=="CUTOUT" || isf.InterStratumFeatureType.ToUpper()=="PLATEDCUTOUT")
                        {
                            // Two-level search: the first item of type "single" whose Shape is
                            // this feature's id, then the first "assembly" item whose ItemInstance
                            // refers to that single item; the outer loop stops after the first
                            // single item whether or not an assembly parent was found.
                            foreach(EDMDItem itm2 in Items())
                            {
                                if(itm2.ItemType=="single" && itm2.Shape==isf.id)
                                {
                                    foreach(EDMDItem assemblyParent in Items())
                                    {
                                        if(assemblyParent.ItemType == "assembly" && assemblyParent.ItemInstance != null && assemblyParent.ItemInstance.Item == itm2.id)
                                        {
                                            // The assembly parent found here supplies the Accept
                                            // value and the EDMDAssemblyID used by the Response
                                            // and Change branches below.
                                            parentItem = assemblyParent;
                                            if (assemblyParent.ItemInstance.UserProperty != null)
                                            {
                                                foreach (EDMDUserProperty usrProp in assemblyParent.ItemInstance.UserProperty)
                                                {
                                                    // The key match upper-cases the property name and
                                                    // tests containment, so any key holding
                                                    // ICMIDX_ATTRIBUTE_HOLE_ASSOCIATED_PART in any case
                                                    // marks the feature as a hole tied to the mechanical
                                                    // system.
                                                    if (usrProp.Key.ObjectName.ToUpper().Contains("ICMIDX_ATTRIBUTE_HOLE_ASSOCIATED_PART"))
                                                    {
                                                        isHoleWithMCADSystem = true;
                                                        break;
                                                    }
                                                }
                                            }
                                            break;
                                        }
                                    }
                                    break;
                                }

                            }
                        }
                    }
                    // The feature type maps to the UDT component type: CUTOUT to ctCutout,
                    // PLATEDCUTOUT to ctCutoutPlated; the plated type later decides which hole
                    // list AddHole targets.
                    if (isf.InterStratumFeatureType.ToUpper() == "CUTOUT") {
                        objType = clsBaseComponent.ComponentType.ctCutout;
                    } else if (isf.InterStratumFeatureType.ToUpper() == "PLATEDCUTOUT") {
                        objType = clsBaseComponent.ComponentType.ctCutoutPlated;
                    } else {
                        continue;
                    }
                    // instances is cleared for each feature, so a shape with no item has none.
                    instances = null;
                    // The item whose shape is this feature is looked up, then its instances
                    // filtered by GetLatestInstances; if no item is found, instances stays null
                    // and none of the three branches below runs for this feature.
                    itm = GetItemByShapeId(isf.id, Items());
                    if(itm!=null)
                    {
                        instances = GetItemInstancesByItemName(itm.id, Items());
                        instances = GetLatestInstances(instances);

                    }
                    
                    // Branch choice: a Response or Change message for a feature that is not an
                    // associated-part hole takes the first or second branch; associated-part
                    // holes, and all other message types, fall through to the per-instance branch.
                    if (!isHoleWithMCADSystem && msgType == "Response" && instances != null)
                    {
                        //Add code for board cutout addition from response xml
                        string id = instances[0].InstanceName.ObjectName;
                        // The owner is taken from the System entry whose id equals the first
                        // instance's SystemScope: a GlobalName containing the lowercase marker
                        // tested below gives MCAD, any other matching entry gives ECAD, and no
                        // matching entry leaves Unknown.
                        clsInstance.InstanceOwner instanceOwner = clsInstance.InstanceOwner.Unknown;
                        for (int i = 0; i < System.Length; i++)
                        {
                            if (System[i].id == instances[0].InstanceName.SystemScope)
                            {

                                if (System[i].GlobalName.ToLower().Contains("solidworks"))
                                {
                                    instanceOwner = clsInstance.InstanceOwner.MCAD;
                                    break;
                                }
                                else
                                {
                                    instanceOwner = clsInstance.InstanceOwner.ECAD;
                                    break;
                                }

                            }
                        }
                        // Only board 0 of the newest previous revision (index nRevisions - 1) is
                        // searched for the extrusion to bring back.
                        clsExtrusion[] newExtrusions = prevRevs.Revisions[prevRevs.nRevisions - 1].objECAD.Boards[0].Shape.Extrusions;
                        int number = prevRevs.Revisions[prevRevs.nRevisions - 1].objECAD.Boards[0].Shape.nExtrusions;
                        bool matchedExtrusion = false;
                        for (int i = 0; i < number; i++)
                        {
                            // A name match counts for any owner; an identifier match counts for
                            // ECAD owners, and for MCAD owners only when EDMDMain.ReloadIDX is
                            // set. For example, id "C7" with MCAD owner matches an extrusion whose
                            // Identifier is "C7" only on reload; the first match ends the search.
                            if (id == newExtrusions[i].Name || (instanceOwner == clsInstance.InstanceOwner.ECAD && id == newExtrusions[i].Identifier) || (EDMDMain.ReloadIDX && instanceOwner == clsInstance.InstanceOwner.MCAD && id == newExtrusions[i].Identifier))
                            {
                                clsExtrusion tempExtrusion = newExtrusions[i].Copy();
                                brd.Shape.AddExistingExtrusion(ref tempExtrusion);
                                matchedExtrusion = true;
                                break;
                            }
                        }
                        if(parentItem!=null)
                        {
                            // Accept is compared case-insensitively; when Accept is null the
                            // null-conditional chain yields null, neither test holds, and the
                            // appended extrusion keeps its existing status.
                            if (matchedExtrusion && parentItem.Accept?.Value.ToLower() == "true")
                            {
                                // The matching extrusion was appended above, so it is the last
                                // on the board.
                                brd.Shape.Extrusions[brd.Shape.nExtrusions - 1].SingleInstance.Status = clsInstance.RevisionStatus.eAccepted;
                            }
                            else if (matchedExtrusion && parentItem.Accept?.Value.ToLower() == "false")
                            {
                                brd.Shape.Extrusions[brd.Shape.nExtrusions - 1].SingleInstance.Status = clsInstance.RevisionStatus.eRejected;
                                hasRejections = true;
                            }
                            // This runs whenever an assembly parent was found, even if no
                            // extrusion matched.
                            this.revStatus = clsRevision.RevisionStatus.eSuccess;   // We have to set to successful,
                                                                                    // to match the default state for responses
                        }
                        
                    }
                    else if (!isHoleWithMCADSystem && msgType == "Change" && instances != null) {
                        //Add code for board cutout addition from change xml
                        clsExtrusion tempExt=null;
                        // In the Change branch only the first latest instance is used; its
                        // instance name becomes the identifier of one new board extrusion.
                        string id = instances[0].InstanceName.ObjectName;
                        tempExt = brd.Shape.AddExtrusion();
                        tempExt.SingleInstance = new clsInstance();
                        tempExt.Identifier = instances[0].InstanceName.ObjectName;
                        for (int i = 0; i < System.Length; i++)
                        {
                            if (System[i].id == instances[0].InstanceName.SystemScope)
                            {

                                if (System[i].GlobalName.ToLower().Contains("solidworks"))
                                {
                                    tempExt.SingleInstance.Owner = clsInstance.InstanceOwner.MCAD;
                                    break;
                                }
                                else
                                {
                                    tempExt.SingleInstance.Owner = clsInstance.InstanceOwner.ECAD;
                                    break;
                                }

                            }
                        }
                        // GetBoardCutoutStatus takes the assembly parent by reference and returns
                        // the change state; the parent's identifier number is stored so the
                        // extrusion can be traced back to its assembly.
                        tempExt.SingleInstance.Changed = GetBoardCutoutStatus(ref parentItem);
                        tempExt.SingleInstance.EDMDAssemblyID = parentItem.Identifier.Number;
                        // A name is recovered from previous revisions only when the newest
                        // previous board has extrusions and the cutout is not newly added; added
                        // cutouts, or cutouts with no history, get an empty name.
                        if (prevRevs != null && prevRevs.nRevisions > 0 && prevRevs.Revisions[prevRevs.nRevisions - 1].objECAD.Boards[0].Shape.nExtrusions > 0 && tempExt.SingleInstance.Changed !=clsInstance.InstanceChanged.eAdded)
                        {
                            tempExt.Name = GetBoardCutoutNameFromPreviousRevisions(ref prevRevs, tempExt.Identifier);
                        }
                        else
                        {
                            tempExt.Name = "";
                        }
                        // The feature's shape element resolves to a defining curve set, which
                        // yields either composite curves or a circle centre; a circle centre takes
                        // precedence below.
                        defShape = GetDefiningShape(GetShapeById(isf.ShapeElement));

                        if (defShape != null) {
                            cc = GetCompositeCurves(defShape);
                            circleCenter = GetCircleCentre(defShape);
                        }

                        if (cc != null || circleCenter != null) {
                            // pt is the resolved centre point only for circle shapes; a null pt
                            // later selects the composite-curve path.
                            if (circleCenter != null) {
                                pt = GetPointById(circleCenter.Center, CartesianPoints());
                            } else {
                                pt = null;
                            }


                            // Cutout extrusions are always typed as line extrusions here, unlike
                            // the board-outline method which can pick the outline type.
                            tempExt.ExtrudeType = clsExtrusion.enmExtrudeType.extLine;
                            if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                            {

                                double tempUpperBound = 0;
                                // TryParse writes 0 on failure, so an unparsable upper or lower
                                // bound gives a z limit of 0; the same temporary variable is
                                // reused for the lower bound after being reset.
                                double.TryParse(defShape.UpperBound.Value, out tempUpperBound);
                                tempExt.zMax = tempUpperBound;
                                tempUpperBound = 0;
                                double.TryParse(defShape.LowerBound.Value, out tempUpperBound);
                                tempExt.zMin = tempUpperBound;
                            }
                            // The circle is turned into line segments with zero offsets, so its
                            // geometry comes only from the centre and circle data.
                            if (pt != null) {
                                //actually it's a circle and not a cutout - copy the values from the circle object to the cutout proper
                                pt.ToLineSegment(tempExt, circleCenter, 0, 0, mUnits);
                            } else {
                                ShapeFromCompositeCurves(cc, tempExt);

                                //include porosity shape tranformations
                                double hangle = 0;
                                // The determinant of the 2x2 part of the transformation detects
                                // mirroring: xx=-1, yy=1, xy=0, yx=0 gives det = -1, so the
                                // rotation read from the transformation is negated before use.
                                if (instances[0].Transformation != null) {
                                    double a = double.Parse(instances[0].Transformation.xx);
                                    double b = double.Parse(instances[0].Transformation.yy);
                                    double c = double.Parse(instances[0].Transformation.xy);
                                    double d = double.Parse(instances[0].Transformation.yx);
                                    double det = a * b - c * d;
                                    hangle = instances[0].Transformation.GetRotation(AngularUnitsEnum.Degs);
                                    if (det < 0)
                                        hangle = -hangle;
                                }
                                // The rotation is applied about the extrusion's own centre, not
                                // the instance position; a zero angle leaves the shape as built.
                                if (0 != hangle) {
                                    //Rotate the holes object as well
                                    double xp = 0, yp = 0;
                                    tempExt.GetCentre(ref xp, ref yp);
                                    tempExt.Rotate(hangle, xp, yp);
                                }
                            }
                        }
                    } else if (instances != null) {
                        // The per-instance branch handles every latest instance, converting its
                        // position from mUnits into metric values for later use as hole
                        // coordinates.
                        foreach (EDMDItemInstance singleInst in instances) {
                            dX = singleInst.GetX(mUnits, UnitsEnum.Metric);
                            dY = singleInst.GetY(mUnits, UnitsEnum.Metric);

                            //Cut out shape
                            cc = null;
                            circleCenter = null;
                            pt = null;

                            if (mChanges != null) {
                                // With change data loaded, revStatus is overwritten for every
                                // instance, so after the loop it reflects the parent status of the
                                // last instance processed.
                                revStatus = singleInst.GetParent().GetRevisionStatus(Items()); //this item is a cutout object, so revision status
                            }

                            defShape = GetDefiningShape(GetShapeById(isf.ShapeElement));

                            if (defShape != null) {
                                cc = GetCompositeCurves(defShape);
                                circleCenter = GetCircleCentre(defShape);
                            }


                            if (cc != null || circleCenter != null) {
                                if (circleCenter != null) {
                                    pt = GetPointById(circleCenter.Center, CartesianPoints());
                                } else {
                                    pt = null;
                                }





                                clsHole cutOut = null;
                                clsExtrusion tempExt;
                                // An associated-part hole is added to the plated or non-plated
                                // hole list according to objType; the SystemScope test here sets a
                                // first owner that is replaced further down by GetUDTOwner.
                                if (isHoleWithMCADSystem) {
                                    cutOut = brd.AddHole(objType == clsBaseComponent.ComponentType.ctCutoutPlated);
                                    if (singleInst.InstanceName.SystemScope.ToUpper().Contains("MCADSYSTEM")) {
                                        cutOut.HoleOwner = clsHole.enmHoleOwner.MCAD;
                                        cutOut.Instances[0].Owner = clsInstance.InstanceOwner.MCAD;
                                    } else {
                                        cutOut.HoleOwner = clsHole.enmHoleOwner.ECAD;
                                        cutOut.Instances[0].Owner = clsInstance.InstanceOwner.ECAD;
                                    }
                                    tempExt = cutOut.Shape.AddExtrusion();
                                    cutOut.Type = objType;
                                } else {
                                    // A plain cutout becomes a board extrusion identified by this
                                    // instance's name, while its owner is resolved from the first
                                    // instance's SystemScope for every instance of the feature.
                                    tempExt = brd.Shape.AddExtrusion();
                                    tempExt.SingleInstance = new clsInstance();
                                    tempExt.Identifier = singleInst.InstanceName.ObjectName;
                                    for (int i = 0; i < System.Length; i++)
                                    {
                                        if (System[i].id == instances[0].InstanceName.SystemScope)
                                        {

                                            if (System[i].GlobalName.ToLower().Contains("solidworks"))
                                            {
                                                tempExt.SingleInstance.Owner = clsInstance.InstanceOwner.MCAD;
                                                break;
                                            }
                                            else
                                            {
                                                tempExt.SingleInstance.Owner = clsInstance.InstanceOwner.ECAD;
                                                break;
                                            }

                                        }
                                    }
                                    // Change state and assembly ID come from the assembly parent,
                                    // so all instances of the feature share them.
                                    tempExt.SingleInstance.Changed = GetBoardCutoutStatus(ref parentItem);
                                    tempExt.SingleInstance.EDMDAssemblyID = parentItem.Identifier.Number;
                                    // Here the previous-revision name is looked up whenever the
                                    // newest previous board has extrusions; added cutouts are not
                                    // excluded and no empty name is set otherwise.
                                    if (prevRevs != null &&  prevRevs.nRevisions > 0 && prevRevs.Revisions[prevRevs.nRevisions - 1].objECAD.Boards[0].Shape.nExtrusions >0)
                                    {
                                        tempExt.Name = GetBoardCutoutNameFromPreviousRevisions(ref prevRevs, tempExt.Identifier);
                                    }
                                    
                                }

                                // Extrusion type and z bounds are set the same way for holes and
                                // board cutouts.
                                tempExt.ExtrudeType = clsExtrusion.enmExtrudeType.extLine;
                                if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                                {
                                    double tempUpperBound = 0;
                                    double.TryParse(defShape.UpperBound.Value, out tempUpperBound);
                                    tempExt.zMax = tempUpperBound;
                                    tempUpperBound = 0;
                                    double.TryParse(defShape.LowerBound.Value, out tempUpperBound);
                                    tempExt.zMin = tempUpperBound;
                                }
                                // For these holes the CustomName user property on the instance
                                // supplies the hole's display name; only the first such property
                                // is read.
                                if (isHoleWithMCADSystem) {
                                    //This is a hole with no physical representation - the key for this is the CustomName
                                    //userproperty
                                    if (singleInst.UserProperty != null) {
                                        foreach (EDMDUserProperty ud in singleInst.UserProperty) {
                                            if (ud.Key.ObjectName == "CustomName") {
                                                cutOut.customName = ud.GetValue();
                                                break;
                                            }
                                        }
                                    }
                                }

                                // Circle shapes go through the centre point; other shapes are
                                // built from the composite curves and then rotated for the
                                // instance.
                                if (pt != null) {
                                    //actually it's a circle and not a cutout - copy the values from the circle object to the hole
                                    pt.ToLineSegment(tempExt, circleCenter, 0, 0, mUnits);
                                } else {
                                    ShapeFromCompositeCurves(cc, tempExt);

                                    //include porosity shape tranformations
                                    double hangle = 0;
                                    // The same mirror check as in the Change branch: a negative
                                    // determinant flips the sign of the rotation angle.
                                    if (singleInst.Transformation != null) {
                                        double a = double.Parse(singleInst.Transformation.xx);
                                        double b = double.Parse(singleInst.Transformation.yy);
                                        double c = double.Parse(singleInst.Transformation.xy);
                                        double d = double.Parse(singleInst.Transformation.yx);
                                        double det = a * b - c * d;
                                        hangle = singleInst.Transformation.GetRotation(AngularUnitsEnum.Degs);
                                        if (det < 0)
                                            hangle = -hangle;
                                    }
                                    if (0 != hangle) {
                                        //Rotate the holes object as well
                                        double xp = 0, yp = 0;
                                        tempExt.GetCentre(ref xp, ref yp);
                                        tempExt.Rotate(hangle, xp, yp);
                                    }
                                }

                                if (isHoleWithMCADSystem) {
                                    // The hole, its first instance and its assembly ID are keyed
                                    // by the instance name and the item that owns this instance;
                                    // HoleOwner is then cast directly from the instance owner
                                    // value.
                                    cutOut.SetId( singleInst.InstanceName.ObjectName);
                                    cutOut.Instances[0].ID = singleInst.InstanceName.ObjectName;
                                    cutOut.Instances[0].EDMDAssemblyID = GetItemByInstance(singleInst, Items()).Identifier.Number;
                                    cutOut.Instances[0].Owner = GetUDTOwner(singleInst.InstanceName.SystemScope);
                                    cutOut.HoleOwner=(cwUDTDEF.clsHole.enmHoleOwner)(cutOut.Instances[0].Owner );
                                    
                                    // Change state: with no previous revisions the hole is
                                    // unchanged, a deleted instance is marked deleted, and
                                    // otherwise it is provisionally added until a
                                    // previous-revision instance is found.
                                    prevRevInst = null;
                                    if (prevRevs == null)
                                    {
                                        cutOut.Instances[0].Changed = clsInstance.InstanceChanged.eUnchanged;
                                    }
                                    else if (IsInstanceDeleted(cutOut.Instances[0]))
                                    {
                                        cutOut.Instances[0].Changed = clsInstance.InstanceChanged.eDeleted;
                                    }
                                    else
                                    {
                                        cutOut.Instances[0].Changed = clsInstance.InstanceChanged.eAdded;
                                        prevRevInst = FindInstanceInPreviousRevision(boardInfo, objType, cutOut.Instances[0], prevRevs, ref prevGeomEle, msgType);
                                    }
                                    // setting original x,y from previous revision
                                    if (prevRevInst != null) {
                                        // A Response keeps the change state recorded in the
                                        // previous revision; a change message marks a found
                                        // instance as Unknown so it is no longer counted as added.
                                        if (IsResponse()) {
                                            cutOut.Instances[0].Changed = prevRevInst.Changed;
                                        } else {
                                            cutOut.Instances[0].Changed = clsInstance.InstanceChanged.eUnknown;
                                        }
                                        // The location delta is previous position minus current: a
                                        // previous X of 10 and a current X of 12 gives a delta of
                                        // -2.
                                        cutOut.Instances[0].dLocation.Xpos =prevRevInst.Xpos- dX ;
                                        cutOut.Instances[0].dLocation.Ypos = prevRevInst.Ypos-dY;
                                    }
                                    cutOut.Instances[0].Xpos = dX;
                                    cutOut.Instances[0].Ypos = dY;
                                    
                                    // Deleted instances get their status with the change-file flag
                                    // forced to false; all others pass isChangeFile through.
                                    if (cutOut.Instances[0].Changed == clsInstance.InstanceChanged.eDeleted) {
                                        cutOut.Instances[0].Status = singleInst.GetStatus(Items(), ref hasRejections, mChanges, false);
                                    } else {
                                        cutOut.Instances[0].Status = singleInst.GetStatus(Items(), ref hasRejections, mChanges, isChangeFile);
                                    }
                                    cutOut.AssociatedPart = singleInst.AssociatedPart;
                                    // The sketch id comes from the feature first and falls back to
                                    // the previous revision's hole when the feature has none.
                                    cutOut.SWSketchId = isf.GetSketchId();
                                    if (String.IsNullOrEmpty(cutOut.SWSketchId)) {
                                        if (prevRevInst != null) {
                                            cutOut.SWSketchId = ((clsHole)prevRevInst.parentComponent).SWSketchId;
                                        }
                                    }

                                    if (prevRevInst != null) {
                                        clsHole prevComponent = (clsHole)prevRevInst.parentComponent;
                                        // Per-segment sketch ids are carried over only when the
                                        // previous hole's first extrusion has more than one
                                        // segment, pairing segments by index.
                                        if (prevComponent.Shape.Extrusions[0].nLineSegments > 1) {
                                            for (int i = 0; i < cutOut.Shape.Extrusions[0].nLineSegments; i++) {
                                                cutOut.Shape.Extrusions[0].LineSegments[i].SWSketchId = prevComponent.Shape.Extrusions[0].LineSegments[i].SWSketchId;
                                            }
                                        }
                                    }

                                    // Change messages store a change note and responses store a
                                    // response note, both taken from the same instance with a flag
                                    // that selects the kind.
                                    if (mChanges != null) {
                                        if (!IsResponse()) {
                                            cutOut.Instances[0].EDMDChangeNote = singleInst.GetChangeNote(Items(), mChanges, false);
                                        } else {
                                            cutOut.Instances[0].EDMDResponseNote = singleInst.GetChangeNote(Items(), mChanges, true);
                                        }
                                    }
                                    
                                }
                            }
                        }
                    }
                }
            }
            // If no reloaded IDX- EDMD file is detected, then use existing logic of making deleted holes from previous revision, else make these deleted holes as part of holes from reloaded IDX
            bool deletedHolepresent= isDeletedHolePresent();
            // Since | binds tighter than &&, the deleted-hole flag is only considered once
            // previous revisions exist; it then adds deleted non-plated holes even when the
            // previous board had none.
            if (prevRevs != null && prevRevs.nRevisions > 0 && prevRevs.Revisions[prevRevs.nRevisions - 1].objECAD.Boards[0].nNonPlatedHoles > 0 | deletedHolepresent)
            {
                // The hole count travels by reference through AddDeletedHoleFromECADChangeFile and
                // is written back, so the board count matches any holes appended.
                int holeCount = brd.nNonPlatedHoles;
                AddDeletedHoleFromECADChangeFile(ref prevRevs, ref brd.NonPlatedHoles, ref holeCount, false, msgType);
                brd.nNonPlatedHoles = holeCount;
            }
            // The same rule as above for plated holes, with the plated flag set to true.
            if (prevRevs != null && prevRevs.nRevisions > 0 && prevRevs.Revisions[prevRevs.nRevisions - 1].objECAD.Boards[0].nPlatedHoles > 0 | deletedHolepresent) {
                int holeCount = brd.nPlatedHoles;
                AddDeletedHoleFromECADChangeFile(ref prevRevs, ref brd.PlatedHoles, ref holeCount, true,msgType);
                brd.nPlatedHoles = holeCount;
            }
            // Extrusions deleted since the newest previous revision are added only when that
            // revision's board had any extrusions.
            if (prevRevs != null && prevRevs.nRevisions > 0 && prevRevs.Revisions[prevRevs.nRevisions - 1].objECAD.Boards[0].Shape.nExtrusions > 0) {
                AddDeletedExtrusionFromECADChangeFile(brd, ref prevRevs,msgType);
            }
            #endregion
        }

        /// <summary>
        ///Handle shape element of type "BoardOutline" - which represents the board outline 
        /// </summary>
        private void ToUDTBoardoutlineChange(EDMDMain.EDMDBoardInfo boardInfo, clsBoard brd, cwUDTDEF.clsECADRevisions prevRevs, bool isChangeFile, string msgType) {
            // Each design-layer stratum is treated as an outline-type shape; strata of any other
            // type are skipped.
            if (Stratums() != null) {
                foreach (EDMDStratum strat in Stratums()) {
                    if (strat.StratumType != "DesignLayerStratum") {
                        continue;
                    }
                    // Only the first shape element of the stratum is examined, and shapes whose
                    // type contains "VIA" are skipped as in the cutout method.
                    EDMDShapeElement designLayerShapeElement = GetShapeById(strat.ShapeElement[0]);
                    if (designLayerShapeElement.ShapeElementType != null && designLayerShapeElement.ShapeElementType.ToUpper().Contains("VIA")) {
                        continue;
                    }
                    EDMDCurveSet2d defShape = null;
                    EDMDCompositeCurve[] cc = null;
                    EDMDCircleCenter circleCenter = null;
                    EDMDCartesianPoint pt = null;
                    EDMDItem itm = null;
                    EDMDItemInstance[] instances = null;
                    EDMDItem parentItem=null;
                    // A stratum referenced as the first stratum of any inter-stratum feature is
                    // left to the cutout method, so the same geometry is not added twice.
                    if (InterStratumFeatures() != null) {
                        bool continueLoop=false;
                        foreach (EDMDInterStratumFeature isf in InterStratumFeatures()) {

                            // Check if fr4 is used as stratum in cutouts
                            if (isf.Stratum != null && isf.Stratum[0] == strat.id) {
                                continueLoop = true;
                                break;
                            }

                        }

                        if (continueLoop) {
                            continue;
                        }
                    }

                    bool isHoleWithMCADSystem=false;
                    if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                    {
                        // The assembly parent is found by the same two-level item search as for
                        // cutouts, but no user property is checked here.
                        foreach (EDMDItem itm2 in Items())
                        {
                            if (itm2.ItemType == "single" && itm2.Shape == strat.id)
                            {
                                foreach (EDMDItem assemblyParent in Items())
                                {
                                    if (assemblyParent.ItemType == "assembly" && assemblyParent.ItemInstance != null && assemblyParent.ItemInstance.Item == itm2.id)
                                    {
                                        parentItem = assemblyParent;
                                        break;
                                    }
                                }
                                break;
                            }

                        }
                    }

                    #region cutouts
                    
                    // A stratum with no item leaves instances null, so neither branch below runs
                    // for it.
                    itm = GetItemByShapeId(strat.id, Items());
                    if (itm != null) {
                        instances = GetItemInstancesByItemName(itm.id, Items());
                        instances = GetLatestInstances(instances);
                    }

                    // Response branch: the owner is resolved as in the cutout method, but here it
                    // does not affect matching.
                    if (!isHoleWithMCADSystem && msgType == "Response" && instances != null) {
                        //Add code for board cutout addition from response xml
                        string id = instances[0].InstanceName.ObjectName;
                        clsInstance.InstanceOwner instanceOwner = clsInstance.InstanceOwner.Unknown;
                        for (int i = 0; i < System.Length; i++) {
                            if (System[i].id == instances[0].InstanceName.SystemScope) {

                                if (System[i].GlobalName.ToLower().Contains("solidworks")) {
                                    instanceOwner = clsInstance.InstanceOwner.MCAD;
                                    break;
                                } else {
                                    instanceOwner = clsInstance.InstanceOwner.ECAD;
                                    break;
                                }

                            }
                        }
                        clsExtrusion[] newExtrusions = prevRevs.Revisions[prevRevs.nRevisions - 1].objECAD.Boards[0].Shape.Extrusions;
                        int number = prevRevs.Revisions[prevRevs.nRevisions - 1].objECAD.Boards[0].Shape.nExtrusions;
                        bool sameBoardOutline = false;
                        bool matchedExtrusion = false;
                        for (int i = 0; i < number; i++) {
                            // Here a previous extrusion matches on Name or Identifier regardless
                            // of owner, and only the first match is used.
                            if (id == newExtrusions[i].Name || id == newExtrusions[i].Identifier ) {
                                clsExtrusion tempExtrusion = newExtrusions[i].Copy();
                                    for (int m = 0; m < brd.Shape.nExtrusions; m++) {
                                        if (id == brd.Shape.Extrusions[m].Name || id == brd.Shape.Extrusions[m].Identifier ) {

                                            // When the board's parent design has more than one
                                            // layer, the existing extrusion is kept, nothing is
                                            // appended and the accept state is not applied.
                                            if (brd.parentobjECAD!=null && brd.parentobjECAD.nLayers > 1) {
                                                sameBoardOutline = true;
                                                break;
                                            }
                                            // Slot m is removed by shifting the later slots down
                                            // and resizing to one less; the count is reduced to match so
                                            // AddExistingExtrusion below appends after the
                                            // shortened array.
                                            Array.Copy(brd.Shape.Extrusions, m + 1, brd.Shape.Extrusions, m, brd.Shape.nExtrusions - m - 1);
                                            Array.Resize(ref brd.Shape.Extrusions, brd.Shape.nExtrusions - 1);
                                            brd.Shape.nExtrusions = brd.Shape.nExtrusions - 1;
                                        }
                                    }
                                if (sameBoardOutline) {
                                    break;
                                }
                                brd.Shape.AddExistingExtrusion(ref tempExtrusion);
                                matchedExtrusion = true;
                                break;
                            }
                        }
                        // Accept handling matches the cutout method and is skipped entirely when
                        // the outline was left in place.
                        if (!sameBoardOutline && parentItem != null) {
                            if (matchedExtrusion && parentItem.Accept?.Value.ToLower() == "true") {
                                // The accept state is written to the last extrusion, which is the
                                // one just appended for the match in the previous revision.
                                brd.Shape.Extrusions[brd.Shape.nExtrusions - 1].SingleInstance.Status = clsInstance.RevisionStatus.eAccepted;
                            } else if (matchedExtrusion && parentItem.Accept?.Value.ToLower() == "false") {
                                brd.Shape.Extrusions[brd.Shape.nExtrusions - 1].SingleInstance.Status = clsInstance.RevisionStatus.eRejected;
                                hasRejections = true;
                            }
                            this.revStatus = clsRevision.RevisionStatus.eSuccess;   // We have to set to successful,
                                                                                    // to match the default state for responses
                        }
                    } else if (!isHoleWithMCADSystem && msgType == "Change" && instances != null) {
                        clsExtrusion tempExt = null;
                        string id = instances[0].InstanceName.ObjectName;
                        
                        bool replacedExtrusion = false;
                        // Change branch: an extrusion already on the board with the same
                        // identifier is removed first, so the new one replaces it rather than
                        // duplicating it.
                        for (int i = 0; i < brd.Shape.nExtrusions; i++) {
                            if (brd.Shape.Extrusions[i].Identifier == id) {
                                replacedExtrusion = true;
                                break;
                            }
                        }
                        if (replacedExtrusion)
                        {
                            // A single matching extrusion empties the board's list; otherwise the
                            // rest are copied into an array one shorter, for example 3 extrusions
                            // with one match leave 2.
                            if (brd.Shape.nExtrusions == 1)
                            {
                                brd.Shape.Extrusions = null;
                                brd.Shape.nExtrusions = 0;
                            }
                            else {
                                clsExtrusion[] tempExtrusions = new clsExtrusion[brd.Shape.nExtrusions - 1];
                                int j = 0;
                                for(int i=0;i<brd.Shape.nExtrusions;i++)
                                {
                                    if (brd.Shape.Extrusions[i].Identifier != id) 
                                    {
                                        tempExtrusions[j] = brd.Shape.Extrusions[i].Copy();
                                        j++;
                                    }
                                }
                                brd.Shape.Extrusions = tempExtrusions;
                                brd.Shape.nExtrusions--;
                            }
                        }
                        //Add code for board cutout addition from change xml
                        tempExt = brd.Shape.AddExtrusion();
                        tempExt.SingleInstance = new clsInstance();
                        tempExt.Identifier = instances[0].InstanceName.ObjectName;
                        for (int i = 0; i < System.Length; i++) {
                            if (System[i].id == instances[0].InstanceName.SystemScope) {

                                if (System[i].GlobalName.ToLower().Contains("solidworks")) {
                                    tempExt.SingleInstance.Owner = clsInstance.InstanceOwner.MCAD;
                                    break;
                                } else {
                                    tempExt.SingleInstance.Owner = clsInstance.InstanceOwner.ECAD;
                                    break;
                                }

                            }
                        }
                        // Change state, assembly ID and name follow the same rules as in the
                        // cutout Change branch.
                        tempExt.SingleInstance.Changed = GetBoardCutoutStatus(ref parentItem);
                        tempExt.SingleInstance.EDMDAssemblyID = parentItem.Identifier.Number;

                        if (prevRevs != null && prevRevs.nRevisions > 0 && prevRevs.Revisions[prevRevs.nRevisions - 1].objECAD.Boards[0].Shape.nExtrusions > 0 && tempExt.SingleInstance.Changed != clsInstance.InstanceChanged.eAdded) {
                            tempExt.Name = GetBoardCutoutNameFromPreviousRevisions(ref prevRevs, tempExt.Identifier);
                        }
                        else
                        {
                            tempExt.Name = "";
                        }
                        // Geometry comes from the stratum's first shape element, resolved through
                        // the same defining-shape lookup as cutouts.
                        defShape = GetDefiningShape(GetShapeById(strat.ShapeElement[0]));

                        if (defShape != null) {
                            cc = GetCompositeCurves(defShape);
                            circleCenter = GetCircleCentre(defShape);
                        }

                        if (cc != null || circleCenter != null) {
                            if (circleCenter != null) {
                                    pt = GetPointById(circleCenter.Center, CartesianPoints());
                            } else {
                                pt = null;
                            }

                            // The outline type needs at least one extrusion already on the board;
                            // since AddExtrusion has run, this counts the new one. The identifier is
                            // the file's instance name, which the writers give the board as "BoardOutline".
                            if (tempExt.Name == "Board_Outline" || tempExt.Identifier == "BoardOutline")
                            {
                                if (brd.Shape.nExtrusions >=1)
                                {
                                    tempExt.ExtrudeType = clsExtrusion.enmExtrudeType.extBoardOutline;

                                }
                                else
                                {
                                    tempExt.ExtrudeType = clsExtrusion.enmExtrudeType.extLine;
                                }
                            }
                            else
                            {
                                tempExt.ExtrudeType = clsExtrusion.enmExtrudeType.extLine;
                            }
                            // The z bounds follow the same TryParse rule as for cutouts,
                            // defaulting to 0 when a value cannot be parsed.
                            if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                            {
                                double tempUpperBound = 0;
                                double.TryParse(defShape.UpperBound.Value, out tempUpperBound);
                                tempExt.zMax = tempUpperBound;
                                tempUpperBound = 0;
                                double.TryParse(defShape.LowerBound.Value, out tempUpperBound);
                                tempExt.zMin = tempUpperBound;
                            }
                            if (pt != null) {
                                //actually it's a circle and not a cutout - copy the values from the circle object to the cutout proper
                                pt.ToLineSegment(tempExt, circleCenter, 0, 0, mUnits);
                            } else {
                                ShapeFromCompositeCurves(cc, tempExt);

                                //include porosity shape tranformations
                                double hangle = 0;
                                // Unlike the cutout paths, the rotation here is used as read, with
                                // no mirror check on the determinant.
                                if (instances[0].Transformation != null) {
                                    hangle = instances[0].Transformation.GetRotation(AngularUnitsEnum.Degs);
                                }
                                if (0 != hangle) {
                                    //Rotate the holes object as well
                                    double xp = 0, yp = 0;
                                    tempExt.GetCentre(ref xp, ref yp);
                                    tempExt.Rotate(hangle, xp, yp);
                                }
                            }
                        }
                    }
                    #endregion
                }
            }
        }
        /// <summary>
        /// Purpose this function to consider the case where there are no interstratumFeatures but the UserProperty present with ICMIDX_TRANSACTION_SUBTYPE2=IDX_OBJECT_Hole and Newitem.Sequence>=1
        /// </summary>
        private bool isDeletedHolePresent()
        {
            // Returns true at the first change whose user property key contains
            // IDX_TRANSACTION_SUBTYPE2, whose value is exactly "IDX_OBJECT_HOLE" (case-sensitive),
            // and which has a deleted instance name and a new item with sequence 1 or more.
            if (mChanges != null && mChanges.AbstractChanges!=null) {
                foreach (EDMDTransaction trans in mChanges.AbstractChanges) {
                    if (trans.Change != null) {
                        foreach (EDMDChange cha in trans.Change) {
                            // Changes without a user property list are skipped.
                            if (cha.UserProperty == null) {
                                continue;
                            }
                            foreach (EDMDUserProperty userprop in cha.UserProperty) {
                                if (userprop.Key.ObjectName.ToUpper().Contains("IDX_TRANSACTION_SUBTYPE2") && userprop.GetValue() == "IDX_OBJECT_HOLE" && cha.DeletedInstanceName!=null && cha.NewItem != null && cha.NewItem.Sequence>=1) {
                                    return true;
                                }
                            }
                        }
                    }
                }
            }
            // With no change data or no transactions, or when no change meets every condition, the
            // result is false.
            return false;
        }
    }
}
