/*
 * Holds the body of an EDMD data set as XML-serialized arrays of geometry, layer, item and feature
 * objects, and fills or combines those arrays. FromUDTBoard drives conversion of a board revision.
 * It adds board items, then cut-outs, keep-outs, placement areas, components and notes, then
 * per-layer traces and filled areas, and finally vias and pads. All of these hang under one
 * assembly item and report into a shared changes object. Merge copies another body's objects into
 * this one in dependency order, rewriting each cross-reference through a table that maps old ids
 * to new ones. Lookup helpers find strata by name or layer number, and IsResponse caches whether
 * any item carries an acceptance.
 */
using System;
using System.Collections;
using System.Xml.Serialization;

using EDMD3X;
using cwUDTDEF;
using cwOPTDEF;
using belbeLor;

namespace EDMD3X
{
    [XmlInclude(typeof(EDMDDataSetBody5))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public partial class EDMDDataSetBody : EDMDBase
    {

        [EDMDElement("System", "foundation")]
        public EDMDSystem[] System;

        [EDMDElement("Person", "foundation")]
        public EDMDPerson Person;

        [EDMDElement("ExternalGeometricModel", "foundation")]
        public EDMDExternalGeometricModel[] ExternalGeometricModels;

        [EDMDElement("UnitLength", "foundation")]
        public EDMDUnitLength UnitLength;

        [EDMDElement("SimpleText", "foundation")]
        public EDMDSimpleText[] SimpleTexts;

        /// <summary>
        /// Each public array is one serialized element kind, and the EDMDElement attribute pairs an
        /// element name with a namespace tag. Where a name appears under two tags, the field suffix
        /// follows the tag: 5 for foundation, 6 for d2 and 9 for pdm.
        /// </summary>
        [EDMDElement("ExternalSource", "foundation")]
        public EDMDExternalSource[] ExternalSource5;
        [EDMDElement("CurveSet2d", "foundation")]
        public EDMDCurveSet2d[] CurveSet2d5;
        [EDMDElement("CartesianPoint", "foundation")]
        public EDMDCartesianPoint[] CartesianPoint5;
        [EDMDElement("PolyLine", "foundation")]
        public EDMDPolyLine[] PolyLine5;
        [EDMDElement("PolyLine", "d2")]
        public EDMDPolyLine[] PolyLine6;
        [EDMDElement("CompositeCurve", "foundation")]
        public EDMDCompositeCurve[] CompositeCurve5;
        [EDMDElement("CompositeCurve", "d2")]
        public EDMDCompositeCurve[] CompositeCurve6;
        [EDMDElement("ShapeElement", "foundation")]
        public EDMDShapeElement[] ShapeElement;
        [EDMDElement("KeepOut", "foundation")]
        public EDMDKeepOut[] KeepOut5;
        [EDMDElement("KeepOut", "pdm")]
        public EDMDKeepOut[] KeepOut9;
        [EDMDElement("Item", "foundation")]
        public EDMDItem[] Item5;
        [EDMDElement("Item", "pdm")]
        public EDMDItem[] Item9;
        [EDMDElement("CircleCenter", "d2")]
        public EDMDCircleCenter[] CircleCentre6;
        [EDMDElement("CircleCenter", "foundation")]
        public EDMDCircleCenter[] CircleCentre5;
        [EDMDElement("InterStratumFeature", "foundation")]
        public EDMDInterStratumFeature[] InterStratumFeature5;
        [EDMDElement("InterStratumFeature", "pdm")]
        public EDMDInterStratumFeature[] InterStratumFeature9;
        [EDMDElement("FunctionalItemShape", "foundation")]
        public EDMDFunctionalItemShape[] FunctionalItemShape5;
        [EDMDElement("FunctionalItemShape", "pdm")]
        public EDMDFunctionalItemShape[] FunctionalItemShape9;
        [EDMDElement("AssemblyComponent", "foundation")]
        public EDMDAssemblyComponent[] AssemblyComponent5;
        [EDMDElement("AssemblyComponent", "pdm")]
        public EDMDAssemblyComponent[] AssemblyComponent9;
        [EDMDElement("Stratum", "foundation")]
        public EDMDStratum[] Stratum5;
        [EDMDElement("StratumTechnology", "foundation")]
        public EDMDStratumTechnology[] StratumTechnology;
        [EDMDElement("KeepIn", "foundation")]
        public EDMDKeepIn[] KeepIn5;
        [EDMDElement("KeepIn", "pdm")]
        public EDMDKeepIn[] KeepIn9;
        [EDMDElement("RoleOnItemInstance", "foundation")]
        public EDMDRole[] Roles;
        [EDMDElement("Arc", "foundation")]
        public EDMDAngleProperty[] Arc;

        private EDMDChanges mPreviousChanges;
        private EDMDChanges mChanges;

        /// <summary>
        /// These private arrays are separate from the serialized public arrays above, and
        /// GetObjectCount sums them.
        /// </summary>
        private EDMDItem[] mItems;
        private EDMDExternalSource[] mExtSources;
        private EDMDStratum[] mStratums;
        private EDMDShapeElement[] mShapes;
        private EDMDCurveSet2d[] mCurveSets;
        private EDMDCartesianPoint[] mPoints;
        private EDMDPolyLine[] mPolyLines;
        private EDMDCompositeCurve[] mCurves;
        private EDMDKeepIn[] mKeepIns;
        private EDMDKeepOut[] mKeepOuts;
        private EDMDFunctionalItemShape[] mRoomKeepOuts;

        private EDMDInterStratumFeature[] mIntStratumFeats;
        private EDMDAssemblyComponent[] mAssyComponents;
        private EDMDCircleCenter[] mCircleCentres;
        private bool hasRejections;
        /// <summary>
        /// GetInstanceCount returns this value, and FromUDTBoard copies it into the board info's
        /// noItems.
        /// </summary>
        private int noInstances;
        private bool useCompositeCurves = false;
        [XmlIgnore]
        public EDMDDataSet parent;
        [XmlIgnore]
        public Namespaces.EDMDSchemaVersion version;
        private cwUDTDEF.clsRevision.RevisionStatus mRevStatus;

        /// <summary>
        /// Adds up the lengths of the private arrays plus the public Arc array, treating null
        /// arrays as empty. Merge uses the result only as the starting capacity of its id table, so
        /// a low count only makes the table grow.
        /// </summary>
        public int GetObjectCount()
        {
            int total = 0;
            if (this.mItems != null)
                total += this.mItems.Length;
            if (this.mExtSources != null)
                total += this.mExtSources.Length;
            if (this.mStratums != null)
                total += this.mStratums.Length;
            if (this.mShapes != null)
                total += this.mShapes.Length;
            if (this.mCurveSets != null)
                total += this.mCurveSets.Length;
            if (this.mPoints != null)
                total += this.mPoints.Length;
            if (this.mPolyLines != null)
                total += this.mPolyLines.Length;
            if (this.mCurves != null)
                total += this.mCurves.Length;
            if (this.mKeepIns != null)
                total += this.mKeepIns.Length;
            if (this.mKeepOuts != null)
                total += this.mKeepOuts.Length;
            if (this.mIntStratumFeats != null)
                total += this.mIntStratumFeats.Length;
            if (this.mAssyComponents != null)
                total += this.mAssyComponents.Length;
            if (this.mCircleCentres != null)
                total += this.mCircleCentres.Length;
            if (this.Arc != null)
                total += this.Arc.Length;
            return total;
        }
        /// <summary>
        /// Appends bodyToMerge's points, arcs, circle centres, polylines, curve sets, shape
        /// elements, stratum technologies, strata and inter-stratum features to this body's arrays.
        /// Each incoming object's references are rewritten in place to the ids their targets
        /// received here.
        /// </summary>
        public void Merge(EDMDDataSetBody bodyToMerge)
        {
            // Maps each merged object's id as it was in bodyToMerge to the id read back after
            // AddItem. Hashtable.Add throws if two merged objects share an id.
            Hashtable originalIds = new Hashtable(bodyToMerge.GetObjectCount());
            string id = "";
            // Points go first because arcs, circle centres and polylines look up their point
            // references in the table. Moving a section ahead of what it refers to would turn
            // those references into null, since the Hashtable indexer returns null for a missing
            // key.
            if (bodyToMerge.CartesianPoints() != null)
            {
                foreach (EDMDCartesianPoint thisPoint in bodyToMerge.CartesianPoints())
                {
                    // The id is captured before AddItem so the old id survives whatever AddItem
                    // writes into thisPoint.id.
                    id = thisPoint.id;
                    EDMD.Common.AddItem<EDMDCartesianPoint>(ref CartesianPoint5, thisPoint, "MERGE_POINT", true);
                    originalIds.Add(id, thisPoint.id);
                }
                
            }
            // Arcs follow points. A point id absent from the table leaves StartPoint or EndPoint
            // null, and a null reference here throws, because Hashtable rejects a null key.
            if (bodyToMerge.Arc != null)
            {
                foreach (EDMDAngleProperty thisArc in bodyToMerge.Arc)
                {
                    id = thisArc.id;
                    // Rewrites the arc object taken from bodyToMerge, so that arc now refers to
                    // this body's point ids.
                    thisArc.StartPoint = (string)originalIds[thisArc.StartPoint];
                    thisArc.EndPoint = (string)originalIds[thisArc.EndPoint];
                    EDMD.Common.AddItem<EDMDAngleProperty>(ref Arc, thisArc, "MERGE_ARC", true);
                    originalIds.Add(id, thisArc.id);
                }

            }
            // A circle centre refers to a single point, remapped through the table like the arc
            // end points.
            if (bodyToMerge.CircleCentres() != null)
            {
                foreach (EDMDCircleCenter thisCirCen in bodyToMerge.CircleCentres())
                {
                    id = thisCirCen.id;
                    thisCirCen.Center = (string)originalIds[thisCirCen.Center];
                    EDMD.Common.AddItem<EDMDCircleCenter>(ref CircleCentre5, thisCirCen, "MERGE_CIR", true);
                    originalIds.Add(id, thisCirCen.id);
                }
            }
            if (bodyToMerge.PolyLines() != null)
            {
                foreach (EDMDPolyLine thisPolyLine in bodyToMerge.PolyLines())
                {
                    id = thisPolyLine.id;
                    // A polyline without points is added unchanged. Otherwise every point id is
                    // replaced: for example, old ids P1 and P2 become the ids those two points
                    // were given in the first section.
                    if (thisPolyLine.Point != null)
                    {
                        for (int i = 0; i < thisPolyLine.Point.Length; i++)
                        {
                            thisPolyLine.Point[i] = (string)originalIds[thisPolyLine.Point[i]];
                        }
                    }
                    EDMD.Common.AddItem<EDMDPolyLine>(ref PolyLine5, thisPolyLine, "MERGE_PL", true);
                    originalIds.Add(id, thisPolyLine.id);
                }
            }
            // Curve sets come after polylines and arcs because their element list refers to those
            // curve ids.
            if (bodyToMerge.CurveSet2ds() != null)
            {
                foreach (EDMDCurveSet2d thisCurveSet2d in bodyToMerge.CurveSet2ds())
                {
                    id = thisCurveSet2d.id;
                    if (thisCurveSet2d.DetailedGeometricModelElement != null)
                    {
                        for (int i = 0; i < thisCurveSet2d.DetailedGeometricModelElement.Length; i++)
                        {
                            thisCurveSet2d.DetailedGeometricModelElement[i] = (string)originalIds[thisCurveSet2d.DetailedGeometricModelElement[i]];
                        }
                    }
                    EDMD.Common.AddItem<EDMDCurveSet2d>(ref CurveSet2d5, thisCurveSet2d, "MERGE_CS", true);
                    originalIds.Add(id, thisCurveSet2d.id);
                }
            }
            if (bodyToMerge.ShapeElements() != null)
            {
                foreach (EDMDShapeElement thisShapeElement in bodyToMerge.ShapeElements())
                {
                    id = thisShapeElement.id;
                    // The defining shape is a curve set id, which the previous section has already
                    // put in the table.
                    thisShapeElement.DefiningShape = (string)originalIds[thisShapeElement.DefiningShape];
                    EDMD.Common.AddItem<EDMDShapeElement>(ref ShapeElement, thisShapeElement, "MERGE_SE", true);
                    originalIds.Add(id, thisShapeElement.id);
                }
            }
            // Technologies are merged before strata, because strata refer to them.
            if (bodyToMerge.StratumTechnology != null)
            {
                foreach (EDMDStratumTechnology thisStratTech in bodyToMerge.StratumTechnology)
                {
                    id = thisStratTech.id;
                    EDMD.Common.AddItem<EDMDStratumTechnology>(ref StratumTechnology, thisStratTech, "MERGE_STECH", true);
                    originalIds.Add(id, thisStratTech.id);
                }
            }
            if (bodyToMerge.Stratums() != null)
            {
                foreach (EDMDStratum thisStratum in bodyToMerge.Stratums())
                {
                    // Called with bodyToMerge's items before any id on this stratum is rewritten.
                    thisStratum.GetItemInstanceObj(bodyToMerge.Items());
                    id = thisStratum.id;
                    // Only a present technology reference is remapped; a stratum without one keeps
                    // null.
                    if (thisStratum.StratumTechnology != null)
                        thisStratum.StratumTechnology = (string)originalIds[thisStratum.StratumTechnology];
                    if (thisStratum.ShapeElement != null)
                    {
                        for (int i = 0; i < thisStratum.ShapeElement.Length; i++)
                        {
                            thisStratum.ShapeElement[i] = (string)originalIds[thisStratum.ShapeElement[i]];
                        }
                    }
                    // The object links are resolved against bodyToMerge, using the technology id
                    // already rewritten above and the stratum itself for the shape. A shape that
                    // is found then binds its curve set from bodyToMerge's curve sets.
                    thisStratum.StratumTechnologyObj = bodyToMerge.GetStratumTech(thisStratum.StratumTechnology);
                    thisStratum.ShapeElementObj = bodyToMerge.GetShape(thisStratum, 0);
                    if (thisStratum.ShapeElementObj != null) 
                    {
                        thisStratum.ShapeElementObj.GetDefiningShapeCurveSet(bodyToMerge.CurveSet2ds());
                    }
                    EDMD.Common.AddItem<EDMDStratum>(ref Stratum5, thisStratum, "MERGE_ST", true);
                    originalIds.Add(id, thisStratum.id);
                    
                }
                // Runs once after all incoming strata are appended, and only when bodyToMerge had
                // strata.
                OrderAndMergeStratums();
            }
            if (bodyToMerge.InterStratumFeatures() != null)
            {
                foreach (EDMDInterStratumFeature thisISF in bodyToMerge.InterStratumFeatures())
                {
                    id = thisISF.id;
                    // Inter-stratum features come last because they point at both a shape element
                    // and strata. ShapeElement must be non-null here, as a Hashtable lookup with a
                    // null key throws.
                    thisISF.ShapeElement = (string)originalIds[thisISF.ShapeElement];
                    if (thisISF.Stratum != null)
                    {
                        for (int i = 0; i < thisISF.Stratum.Length; i++)
                        {
                            thisISF.Stratum[i] = (string)originalIds[thisISF.Stratum[i]];
                        }
                    }
                    EDMD.Common.AddItem<EDMDInterStratumFeature>(ref InterStratumFeature5, thisISF, "MERGE_ISF", true);
                    originalIds.Add(id, thisISF.id);
                }
            }
            
        }

        /// <summary>
        /// Returns the first stratum whose Name equals name under ordinal, case-sensitive string
        /// equality. Returns null when nothing matches or there are no strata.
        /// </summary>
        public EDMDStratum GetStratumFromName(string name)
        {
            EDMDStratum[] stratums = this.Stratums();
            if (stratums != null)
            {
                foreach (EDMDStratum str in stratums)
                {
                    if (str.Name == name)
                    {
                        return str;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Matches on id, not name: layer 3 is found only if a stratum's id is exactly LAYER_3. The
        /// first match wins, and null is returned otherwise.
        /// </summary>
        public EDMDStratum GetStratumFromLayerNo(int layerNo)
        {
            EDMDStratum[] stratums = this.Stratums();
            if (stratums != null)
            {
                foreach (EDMDStratum str in stratums)
                {
                    if (str.id == ("LAYER_" + layerNo.ToString()))
                    {
                        return str;
                    }
                }
            }
            return null;
        }
        private clsRevision.RevisionStatus revStatus
        {
            set { mRevStatus = value; }
            get { return mRevStatus; }
        }

        /// <summary>
        /// hasResponses is a three-state cache: -1 not yet computed, 0 no item has Accept, 1 at
        /// least one does. The scan runs once and stops at the first Accept, so later changes to
        /// the items are not seen unless hasResponses is set back to -1.
        /// </summary>
        public bool IsResponse()
        {
            if (hasResponses == -1)
            {
                EDMDItem[] items = Items();
                hasResponses = 0;
                if (items != null)
                {
                    foreach (EDMDItem item in items)
                    {
                        if (item.Accept != null)
                        {
                            hasResponses = 1;
                            break;
                        }
                    }
                }
            }
            return hasResponses == 1;
        }

        public int GetInstanceCount()
        {
            return noInstances;
        }

        /// <summary>
        /// Turns every board extrusion after the first into a PCB-owned hole. Returns null when the
        /// board has no shape, no extrusions or only one extrusion, because funcReturn starts null
        /// and is only set through AddItem.
        /// </summary>
        private clsHole[] GetUDTCutoutsAsHoles(clsBoard objBoard)
        {
            clsHole[] funcReturn = null;
            clsHole newCutout = null;

            if (objBoard.Shape == null)
                return null;

            if (objBoard.Shape.Extrusions == null)
                return null;

            // skip first extrusion - it is the bounding extrusion
            for (int i1 = 1; i1 < objBoard.Shape.Extrusions.Length; i1++)
            {
                newCutout = new clsHole();
                newCutout.Shape.AddExistingExtrusion(ref objBoard.Shape.Extrusions[i1]);

                newCutout.Type = clsBaseComponent.ComponentType.HOLE;
                newCutout.HoleOwner = clsHole.enmHoleOwner.PCB;
                newCutout.HoleType = clsHole.enmHoleType.HOLE;

                EDMD.Common.AddItem(ref funcReturn, newCutout, "", false);
            }
            return funcReturn;
        }

        /// <summary>
        /// Converts the board's plated and non-plated holes into items under brdAssyItem, tagged
        /// PTH and NPTH, and skips holes that are filtered out.
        /// </summary>
        public void FromUDTCutOuts(cwUDTDEF.clsBoard objBoard, EDMD3X.EDMDItem brdAssyItem, UnitsEnum units, AngularUnitsEnum angUnits, bool baseline, string scope, ref EDMDChanges changes, string msgType="")
        {
            int changeImpact = (int)EDMDDataSet.ChangeImpactEnum.NONE;
            cwUDTDEF.clsHole[] aUDTCutoutsAsHoles = null;
            int x = 0;

            // A change message may arrive without a changes object, so one is created. In a
            // baseline, changes stays as given and may be null.
            if (changes == null && !baseline)
                changes = new EDMDChanges();

            // A baseline normally carries no change impact. In the new project mode, a baseline
            // sent with msgType Change is still marked CHANGECOMPRESPONSE.
            if (!baseline || (clsOptions.Instance.UseNewIDX3Project && msgType == "Change"))
                changeImpact = (int)EDMDDataSet.ChangeImpactEnum.CHANGECOMPRESPONSE;

            if (objBoard.PlatedHoles != null)
            {
                for (x = 0; x < objBoard.PlatedHoles.LongLength; x++)
                {
                    if (!objBoard.PlatedHoles[x].IsFilteredOut())
                    {
                        // Ownership is read from the first instance only, so each hole needs at
                        // least one instance. MCAD maps to MCADSYSTEM, ECAD to ECADSYSTEM and
                        // anything else to COMMON.
                        string owner = "";
                        if (clsInstance.InstanceOwner.MCAD == objBoard.PlatedHoles[x].Instances[0].Owner)
                            owner = "MCADSYSTEM";
                        else if (objBoard.PlatedHoles[x].Instances[0].Owner == clsInstance.InstanceOwner.ECAD)
                            owner = "ECADSYSTEM";
                        else
                            owner = "COMMON";

                        // A baseline ignores instance ownership and uses the caller's scope
                        // instead.
                        if (baseline)
                            owner = scope;
                        // In the new project mode the resolved owner is written back to every
                        // instance. A baseline scope other than the two system names therefore
                        // sets all instances to COMMON.
                        if (clsOptions.Instance.UseNewIDX3Project)
                        {
                            for (int i = 0; i < objBoard.PlatedHoles[x].Instances.Length; i++)
                            {
                                if (owner == "MCADSYSTEM")
                                {
                                    objBoard.PlatedHoles[x].Instances[i].Owner = clsInstance.InstanceOwner.MCAD;
                                }
                                else if (owner == "ECADSYSTEM")
                                {
                                    objBoard.PlatedHoles[x].Instances[i].Owner = clsInstance.InstanceOwner.ECAD;
                                }
                                else
                                {
                                    objBoard.PlatedHoles[x].Instances[i].Owner = clsInstance.InstanceOwner.COMMON;
                                }
                            }
                            // A change message adds the hole twice: first with an impact chosen by
                            // the Changed flag, then again below with changeImpact. For example,
                            // an unchanged hole in a change message gets one call with NONE and
                            // one with CHANGECOMPRESPONSE, while a baseline gets only the second
                            // call.
                            if (!baseline)
                            {
                                if (objBoard.PlatedHoles[x].Changed == clsInstance.InstanceChanged.TRUE)
                                {
                                    AddItem_New(objBoard.PlatedHoles[x], null, ref brdAssyItem, units, angUnits, baseline, owner, "PTH", null, changeImpact, ref changes, ref objBoard.parentobjECAD.Layers, -1, null);
                                }
                                else
                                {
                                    AddItem_New(objBoard.PlatedHoles[x], null, ref brdAssyItem, units, angUnits, baseline, owner, "PTH", null, (int)EDMDDataSet.ChangeImpactEnum.NONE, ref changes, ref objBoard.parentobjECAD.Layers, -1, null);
                                }

                            }
                            AddItem_New(objBoard.PlatedHoles[x], null, ref brdAssyItem, units, angUnits, baseline, owner, "PTH", null, changeImpact, ref changes, ref objBoard.parentobjECAD.Layers, -1, null);
                        }
                        else
                        {
                            // In the legacy path, a change message always adds the hole once with
                            // NONE before the call with changeImpact, whatever the Changed flag
                            // says.
                            if (!baseline)
                            {
                                this.AddItem(objBoard.PlatedHoles[x], null, ref brdAssyItem, units, angUnits, baseline, owner, "PTH", null, (int)EDMDDataSet.ChangeImpactEnum.NONE, ref changes);
                            }
                            this.AddItem(objBoard.PlatedHoles[x], null, ref brdAssyItem, units, angUnits, baseline, owner, "PTH", null, changeImpact, ref changes);

                        }
                    }
                }
            }

            // Non-plated holes follow the same owner and double-add rules as plated holes, tagged
            // NPTH.
            if (objBoard.NonPlatedHoles != null)
            {
                for (x = 0; x < objBoard.NonPlatedHoles.LongLength; x++)
                {
                    if (!objBoard.NonPlatedHoles[x].IsFilteredOut())
                    {
                        string owner = "";
                        if (clsInstance.InstanceOwner.MCAD == objBoard.NonPlatedHoles[x].Instances[0].Owner)
                            owner = "MCADSYSTEM";
                        else if (objBoard.NonPlatedHoles[x].Instances[0].Owner == clsInstance.InstanceOwner.ECAD)
                            owner = "ECADSYSTEM";
                        else
                            owner = "COMMON";

                        if (baseline)
                            owner = scope;
                        if (clsOptions.Instance.UseNewIDX3Project)
                        {
                            for (int i = 0; i < objBoard.NonPlatedHoles[x].Instances.Length; i++)
                            {
                                if (owner == "MCADSYSTEM")
                                {
                                    objBoard.NonPlatedHoles[x].Instances[i].Owner = clsInstance.InstanceOwner.MCAD;
                                }
                                else if (owner == "ECADSYSTEM")
                                {
                                    objBoard.NonPlatedHoles[x].Instances[i].Owner = clsInstance.InstanceOwner.ECAD;
                                }
                                else
                                {
                                    objBoard.NonPlatedHoles[x].Instances[i].Owner = clsInstance.InstanceOwner.COMMON;
                                }
                            }
                            if (!baseline)
                            {
                                if (objBoard.NonPlatedHoles[x].Changed == clsInstance.InstanceChanged.TRUE)
                                {
                                    AddItem_New(objBoard.NonPlatedHoles[x], null, ref brdAssyItem, units, angUnits, baseline, owner, "NPTH", null, changeImpact, ref changes, ref objBoard.parentobjECAD.Layers, -1, null);
                                }
                                else
                                {
                                    AddItem_New(objBoard.NonPlatedHoles[x], null, ref brdAssyItem, units, angUnits, baseline, owner, "NPTH", null, (int)EDMDDataSet.ChangeImpactEnum.NONE, ref changes, ref objBoard.parentobjECAD.Layers, -1, null);
                                }

                            }
                            AddItem_New(objBoard.NonPlatedHoles[x], null, ref brdAssyItem, units, angUnits, baseline, owner, "NPTH", null, changeImpact, ref changes, ref objBoard.parentobjECAD.Layers, -1, null);
                        }
                        else
                        {
                            if (!baseline)
                            {
                                this.AddItem(objBoard.NonPlatedHoles[x], null, ref brdAssyItem, units, angUnits, baseline, owner, "NPTH", null, (int)EDMDDataSet.ChangeImpactEnum.NONE, ref changes);
                            }
                            this.AddItem(objBoard.NonPlatedHoles[x], null, ref brdAssyItem, units, angUnits, baseline, owner, "NPTH", null, changeImpact, ref changes);

                        }
                    }

                }
            }

            if (aUDTCutoutsAsHoles != null && this.version != Namespaces.EDMDSchemaVersion.Version_3_0_0 && Stratum5 != null && Stratum5.Length <= 1)
            {
                for (x = 0; x < aUDTCutoutsAsHoles.Length; x++)
                {
                    if (!baseline)
                    {
                        this.AddItem(aUDTCutoutsAsHoles[x], null, ref brdAssyItem, units, angUnits, baseline, scope, "BRDCUTOUT", null, (int)EDMDDataSet.ChangeImpactEnum.NONE, ref changes);
                    }
                    this.AddItem(aUDTCutoutsAsHoles[x], null, ref brdAssyItem, units, angUnits, baseline, scope, "BRDCUTOUT", null, changeImpact, ref changes);
                }
            }

        }

        private void CreateOldItemFromInstanceItem(EDMDItem it)
        {
            EDMDItem oldItem = it.Copy(it.Identifier.Number); // limit to key number
            oldItem.id = "OLD" + oldItem.id;
        }

        /// <summary>
        /// Adds a SimpleText for each unfiltered note on every board. Each corner point is appended
        /// to CartesianPoint5 first and its id read back afterwards, so the text's LowerRight and
        /// UpperLeft name the id the point holds after AddItem.
        /// </summary>
        private void FromUDTNotes(cwUDTDEF.clsRevision objRev, UnitsEnum units)
        {
            EDMDSimpleText txt = null;

            if (objRev.objECAD.Boards != null)
            {
                foreach (cwUDTDEF.clsBoard objBoard in objRev.objECAD.Boards)
                {
                    if (objBoard.Notes != null)
                    {
                        foreach (cwUDTDEF.clsNote note in objBoard.Notes)
                        {
                            if (!note.IsFilteredOut())
                            {
                                txt = EDMDSimpleText.SimpleTextFromUDTNote(note, units);
                                // The text is added before its points. A note with no corner
                                // points keeps whatever LowerRight and UpperLeft
                                // SimpleTextFromUDTNote produced.
                                EDMD.Common.AddItem<EDMDSimpleText>(ref this.SimpleTexts, txt, "TXT", true);
                                if (txt.LowerRightPoint != null)
                                {
                                    EDMD.Common.AddItem<EDMDCartesianPoint>(ref CartesianPoint5, txt.LowerRightPoint, "TXTPT", true);
                                    txt.LowerRight = txt.LowerRightPoint.id;
                                }
                                if (txt.UpperLeftPoint != null)
                                {
                                    EDMD.Common.AddItem<EDMDCartesianPoint>(ref CartesianPoint5, txt.UpperLeftPoint, "TXTPT", true);
                                    txt.UpperLeft = txt.UpperLeftPoint.id;
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Converts a revision's boards, first board features and layers into this body, and
        /// returns the board info built from the chosen board id. That id is also handed back
        /// through boardId and written onto the first board.
        /// </summary>
        public EDMDMain.EDMDBoardInfo FromUDTBoard(string boardName, cwUDTDEF.clsRevision objRev, UnitsEnum units, AngularUnitsEnum angUnits, bool baseLine, Namespaces.EDMDSchemaVersion version, string scope, ref string boardId, ref EDMDChanges changes, string msgType = "")
        {

            // Shared by reference with the via conversion; nothing else here reads it.
            ArrayList defaultViaStyleSurface = new ArrayList();
            int changeImpact = 0;
            if (changes == null && !baseLine)
                changes = new EDMDChanges();

            if (!baseLine)
                changeImpact = (int)EDMDDataSet.ChangeImpactEnum.CHANGECOMPRESPONSE;
            // Layers are converted up front only in the legacy mode, and only when the revision
            // has more than one layer.
            if (!clsOptions.Instance.UseNewIDX3Project && objRev.objECAD.Layers != null && objRev.objECAD.nLayers > 1)
            {
                this.FromUDTLayers(objRev.objECAD.Layers, units, baseLine, version);
            }

           
            // The default id joins SW, the board name as passed in and the current local time,
            // with :: between the parts. It is computed before the name fallback below, and it is
            // kept only if the first board's ID is empty.
            boardId = "SW::" + boardName + "::" + DateTime.Now.ToString("MM/dd/yy HH:mm:ss");
            if (objRev.objECAD.Boards[0].Name != "" && boardName == "")
                boardName = objRev.objECAD.Boards[0].Name;
            if (objRev.objECAD.Boards[0] != null && objRev.objECAD.Boards[0].ID != "")
                boardId = objRev.objECAD.Boards[0].ID;
            EDMDMain.EDMDBoardInfo boardInfo = new EDMDMain.EDMDBoardInfo(boardId);
            // The revision id comes from the board info's version, so it follows whichever boardId
            // was chosen.
            objRev.RevisionID = boardInfo.GetVersionAsLong();
            objRev.objECAD.Boards[0].ID = boardId;
            EDMDItem tempItem = null;
            // Board extrusions as Packages
            foreach (cwUDTDEF.clsBoard objBoard in objRev.objECAD.Boards)
            {
                // Every board with extrusions becomes a BRD item, and tempItem is passed by
                // reference so these calls can supply the assembly item that later conversions
                // hang under. As with holes, a change message adds each board once with NONE and
                // once with changeImpact.
                if (objBoard.Shape.Extrusions != null)
                {
                    if (clsOptions.Instance.UseNewIDX3Project)
                    {
                        if (!baseLine)
                        {
                            this.AddItem_New(objBoard, objBoard, ref tempItem, units, angUnits, baseLine, scope, "BRD", boardInfo, (int)EDMDDataSet.ChangeImpactEnum.NONE, ref changes, ref objRev.objECAD.Layers, -1, null);
                        }
                        this.AddItem_New(objBoard, objBoard, ref tempItem, units, angUnits, baseLine, scope, "BRD", boardInfo, changeImpact, ref changes, ref objRev.objECAD.Layers, -1, null);
                    }
                    else
                    {
                        if (!baseLine)
                        {
                            this.AddItem(objBoard, objBoard, ref tempItem, units, angUnits, baseLine, scope, "BRD", boardInfo, (int)EDMDDataSet.ChangeImpactEnum.NONE, ref changes);
                        }
                        this.AddItem(objBoard, objBoard, ref tempItem, units, angUnits, baseLine, scope, "BRD", boardInfo, changeImpact, ref changes);
                    }
                }
            }
            // This fallback assembly item is used when no board produced one, for example when no
            // board has extrusions. Its identifier uses scope and the board info's string form.
            if (tempItem == null)
                tempItem = new EDMDItem("ITEM", "PCB", "BOARD ASSEMBLY", "assembly", new EDMDIdentifier(scope, boardInfo.ToString(), 1, 0, 0), "",baseLine);
            // Cut-outs, keep-outs, placement areas and components all come from the first board
            // only, while notes are gathered from every board.
            this.FromUDTCutOuts(objRev.objECAD.Boards[0], tempItem, units, angUnits, baseLine, scope, ref changes, msgType);
            this.FromUDTKeepouts(objRev.objECAD.Boards[0], tempItem, units, angUnits, baseLine, scope, ref changes, msgType);

            if (clsOptions.Instance.UseNewIDX3Project)
            {
                ConvertUDTToPlacementGroupArea(objRev.objECAD.Boards[0], tempItem, units, angUnits, baseLine, scope, ref changes);
            }

            if (clsOptions.Instance.UseNewIDX3Project)
            {
                this.FromUDTComponents_New(objRev.objECAD.Boards[0], tempItem, units, angUnits, baseLine, scope, ref changes, msgType);
            }
            else
            {
                this.FromUDTComponents(objRev.objECAD.Boards[0], tempItem, units, angUnits, baseLine, scope, ref changes);
            }

            this.FromUDTNotes(objRev, units);
            // The count is taken here, before traces, filled areas, vias and pads are converted.
            boardInfo.noItems = this.noInstances;
            // A baseline drops the changes object here, so the trace, area, via and pad
            // conversions below always receive null in a baseline, even if the caller passed a
            // changes object.
            if (baseLine)
                changes = null;
            // Traces, filled areas, vias and pads are converted only when the revision has a layer
            // list. Vias and pads come from the first board, once, after every layer has been
            // processed.
            if (objRev.objECAD.Layers != null)
            {
                foreach (cwUDTDEF.clsLayer layer in objRev.objECAD.Layers)
                {
                    if (layer.Traces != null)
                    {
                        if (clsOptions.Instance.UseNewIDX3Project)
                            FromUDTTraces_New(ref objRev, layer.Traces, tempItem, units, angUnits, baseLine, scope, version, ref changes);
                        else
                            this.FromUDTTraces(layer.Traces, tempItem, units, angUnits, baseLine, scope, version, ref changes);
                    }


                    if (layer.FilledAreas != null)
                    {
                        if (clsOptions.Instance.UseNewIDX3Project)
                            FromUDTPadsFilledAreas_New(ref objRev, layer.FilledAreas, tempItem, units, angUnits, baseLine, scope, version, ref changes);
                        else
                        {
                            cwUDTDEF.clsBaseComponent[] arrTemp = layer.FilledAreas;
                            // Filled areas and pads share one legacy converter, told apart by the
                            // FILLEDAREA_ and PAD_ prefixes.
                            this.FromUDTPadsFilledAreas(arrTemp, tempItem, units, angUnits, baseLine, scope, version, ref changes, "FILLEDAREA_");
                        }
                    }
                }
                if (clsOptions.Instance.UseNewIDX3Project)
                    FromUDTVias_New(objRev.objECAD.Boards[0].Vias, tempItem, units, angUnits, baseLine, scope, version, ref changes, ref defaultViaStyleSurface);
                else
                    this.FromUDTVias(objRev.objECAD.Boards[0].Vias, tempItem, units, angUnits, baseLine, scope, version, ref changes, ref defaultViaStyleSurface);
                if (clsOptions.Instance.UseNewIDX3Project)
                    FromUDTPads_New(objRev.objECAD.Boards[0].Pads, tempItem, units, angUnits, baseLine, scope, version, ref changes);
                else
                {
                    cwUDTDEF.clsBaseComponent[] arrTemp = objRev.objECAD.Boards[0].Pads;
                    this.FromUDTPadsFilledAreas(arrTemp, tempItem, units, angUnits, baseLine, scope, version, ref changes, "PAD_");
                }
            }

            return boardInfo;
        }



    }
}
