/*
 * Holds one part of the body of an EDMD data set: the arrays of geometry, item, stratum and
 * property elements that are written as XML, together with methods that fill, merge and search
 * them. Merge pulls another body into this one kind by kind, in dependency order, using a
 * Hashtable from each source id to the id the object carries after being added, so that later
 * objects can rewrite their references. The conversion methods read a cwUDTDEF revision (board
 * outline, plated and non-plated holes, notes) and turn it into items, shapes, stratums, texts and
 * points through helpers declared in other parts of the class. IsResponse and GetInstanceCount
 * report state that is cached in fields. The hole conversion chooses between two item-building
 * paths depending on the global UseNewIDX3Project option.
 */
using System;
using System.Collections;
using System.Linq;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using static LORRELIO.EDMDMain;
using cwUDTDEF;
using cwOPTDEF;

namespace LORRELIO
{
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDDataSetBody5))]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, IncludeInSchema = false)]
    public partial class EDMDDataSetBody : EDMDBase
    {
        /// <summary>
        /// Each serialized array names its XML element and namespace prefix in the attribute;
        /// across these fields the suffix 5 goes with "foundation", 6 with "d2" and 9 with "pdm",
        /// so the same element name can appear under several prefixes in separate arrays.
        /// </summary>
        [EDMDElementAttribute("System", "foundation")]
        public EDMDSystem[] System;

        [EDMDElementAttribute("Person", "foundation")]
        public EDMDPerson Person;

        [EDMDElementAttribute("ExternalGeometricModel", "foundation")]
        public EDMDExternalGeometricModel[] ExternalGeometricModels;

        /// <summary>
        /// Single element rather than an array, so at most one length unit is carried by a body.
        /// </summary>
        [EDMDElementAttribute("UnitLength", "foundation")]
        public EDMDUnitLength UnitLength;

        [EDMDElementAttribute("SimpleText", "foundation")]
        public EDMDSimpleText[] SimpleTexts;

        [EDMDElementAttribute("ExternalSource", "foundation")]
        public EDMDExternalSource[] ExternalSource5;

        [EDMDElementAttribute("CurveSet2d", "foundation")]
        public EDMDCurveSet2d[] CurveSet2d5;

        [EDMDElementAttribute("CartesianPoint", "foundation")]
        public EDMDCartesianPoint[] CartesianPoint5;

        [EDMDElementAttribute("PolyLine", "foundation")]
        public EDMDPolyLine[] PolyLine5;

        [EDMDElementAttribute("PolyLine", "d2")]
        public EDMDPolyLine[] PolyLine6;

        [EDMDElementAttribute("CompositeCurve", "foundation")]
        public EDMDCompositeCurve[] CompositeCurve5;

        [EDMDElementAttribute("CompositeCurve", "d2")]
        public EDMDCompositeCurve[] CompositeCurve6;

        [EDMDElementAttribute("ShapeElement", "foundation")]
        public EDMDShapeElement[] ShapeElement;

        [EDMDElementAttribute("KeepOut", "foundation")]
        public EDMDKeepOut[] KeepOut5;

        [EDMDElementAttribute("KeepOut", "pdm")]
        public EDMDKeepOut[] KeepOut9;

        [EDMDElementAttribute("Item", "foundation")]
        public EDMDItem[] Item5;

        [EDMDElementAttribute("Item", "pdm")]
        public EDMDItem[] Item9;

        [EDMDElementAttribute("CircleCenter", "d2")]
        public EDMDCircleCenter[] CircleCentre6;

        [EDMDElementAttribute("CircleCenter", "foundation")]
        public EDMDCircleCenter[] CircleCentre5;

        [EDMDElementAttribute("InterStratumFeature", "foundation")]
        public EDMDInterStratumFeature[] InterStratumFeature5;

        [EDMDElementAttribute("InterStratumFeature", "pdm")]
        public EDMDInterStratumFeature[] InterStratumFeature9;

        [EDMDElementAttribute("FunctionalItemShape", "foundation")]
        public EDMDFunctionalItemShape[] FunctionalItemShape5;

        [EDMDElementAttribute("FunctionalItemShape", "pdm")]
        public EDMDFunctionalItemShape[] FunctionalItemShape9;

        [EDMDElementAttribute("AssemblyComponent", "foundation")]
        public EDMDAssemblyComponent[] AssemblyComponent5;

        [EDMDElementAttribute("AssemblyComponent", "pdm")]
        public EDMDAssemblyComponent[] AssemblyComponent9;

        [EDMDElementAttribute("Stratum", "foundation")]
        public EDMDStratum[] Stratum5;

        [EDMDElementAttribute("StratumTechnology", "foundation")]
        public EDMDStratumTechnology[] StratumTechnology;

        [EDMDElementAttribute("KeepIn", "foundation")]
        public EDMDKeepIn[] KeepIn5;

        [EDMDElementAttribute("KeepIn", "pdm")]
        public EDMDKeepIn[] KeepIn9;

        /// <summary>
        /// Serialized under the element name RoleOnItemInstance even though the field is called
        /// Roles.
        /// </summary>
        [EDMDElementAttribute("RoleOnItemInstance", "foundation")]
        public EDMDRole[] Roles;

        /// <summary>
        /// Serialized as "Arc" but typed as angle properties; Merge rewrites their StartPoint and
        /// EndPoint ids, and GetObjectCount includes them.
        /// </summary>
        [EDMDElementAttribute("Arc", "foundation")]
        public EDMDAngleProperty[] Arc;

        /// <summary>
        /// The m-prefixed arrays below are kept apart from the serialized fields; GetObjectCount
        /// reads from them rather than from the public arrays, apart from Arc.
        /// </summary>
        private EDMDChanges mPreviousChanges;
        private EDMDChanges mChanges;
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
        /// <summary>
        /// Flags and counters shared with other parts of the class; noInstances is only read here,
        /// through GetInstanceCount.
        /// </summary>
        private bool hasRejections;
        private int noInstances;
        private bool useCompositeCurves;

        /// <summary>
        /// Sums the lengths of the cached arrays, skipping any that are null, so a body with
        /// nothing loaded returns 0. For example 4 items, 10 points and 2 arcs give 16. Merge uses
        /// the result only as the starting capacity of its id map, so an under-count makes the
        /// Hashtable grow but does not change the outcome.
        /// </summary>
        public int GetObjectCount()
        {
            int n = 0;
            if (mItems != null)
                n += mItems.Length;
            if (mExtSources != null)
                n += mExtSources.Length;
            if (mStratums != null)
                n += mStratums.Length;
            if (mShapes != null)
                n += mShapes.Length;
            if (mCurveSets != null)
                n += mCurveSets.Length;
            if (mPoints != null)
                n += mPoints.Length;
            if (mPolyLines != null)
                n += mPolyLines.Length;
            if (mCurves != null)
                n += mCurves.Length;
            if (mKeepIns != null)
                n += mKeepIns.Length;
            if (mKeepOuts != null)
                n += mKeepOuts.Length;
            if (mIntStratumFeats != null)
                n += mIntStratumFeats.Length;
            if (mAssyComponents != null)
                n += mAssyComponents.Length;
            if (mCircleCentres != null)
                n += mCircleCentres.Length;
            if (Arc != null)
                n += Arc.Length;
            return n;
        }

        /// <summary>
        /// Adds every supported object kind from bodyToMerge to this body, point by point, then
        /// arcs, circle centres, polylines, curve sets, shapes, stratum technologies, stratums and
        /// inter-stratum features. The order matters because each later kind holds ids of earlier
        /// ones, and those ids are translated through hsNewIDs, which only knows objects already
        /// added. A reference whose target was never added becomes null, since the Hashtable
        /// indexer returns null for a missing key. The objects of bodyToMerge are modified in
        /// place: their reference ids are rewritten before they are added here.
        /// </summary>
        public void Merge(EDMDDataSetBody bodyToMerge)
        {
            // create a mapping between old ID's and new ones
            Hashtable hsNewIDs = new Hashtable(bodyToMerge.GetObjectCount());

            // add points to current data set
            string oldID;
            if (bodyToMerge.CartesianPoints() != null)
            {
                foreach (EDMDCartesianPoint pt in bodyToMerge.CartesianPoints())
                {
                    oldID = pt.id;
                    // The id is read again after AddItem and stored as the new id, so whatever id
                    // the object carries once it is in this data set is what later references are
                    // mapped to. Hashtable.Add throws if two merged objects had the same old id.
                    EDMD.Common.AddItem(ref CartesianPoint5, pt, "MERGE_POINT", true);
                    
                    hsNewIDs.Add(oldID, pt.id);
                }
            }

            // add arcs to current data set
            if (bodyToMerge.Arc != null)
            {
                foreach (EDMDAngleProperty ang in bodyToMerge.Arc)
                {
                    oldID = ang.id;
                    // Both end point ids must be present: looking up a null key in a Hashtable
                    // throws, and an id not seen among the merged points maps to null.
                    ang.StartPoint = (string)hsNewIDs[ang.StartPoint];
                    ang.EndPoint = (string)hsNewIDs[ang.EndPoint];
                    EDMD.Common.AddItem(ref Arc, ang, "MERGE_ARC", true);
                    hsNewIDs.Add(oldID, ang.id);
                }
            }

            // add circle centres
            if (bodyToMerge.CircleCentres() != null)
            {
                foreach (EDMDCircleCenter cc in bodyToMerge.CircleCentres())
                {
                    oldID = cc.id;
                    // Circle centres only reference points, which are already mapped at this step.
                    cc.Center = (string)hsNewIDs[cc.Center];
                    EDMD.Common.AddItem(ref CircleCentre5, cc, "MERGE_CIR", true);
                    hsNewIDs.Add(oldID, cc.id);
                }
            }

            // add polylines
            if (bodyToMerge.PolyLines() != null)
            {
                foreach (EDMDPolyLine pl in bodyToMerge.PolyLines())
                {
                    oldID = pl.id;

                    // Every point id in the polyline is replaced in place; for example ids P1,P2
                    // that were added as MERGE_POINT entries become the ids those entries were
                    // given.
                    if (pl.Point != null)
                    {
                        for (int i = 0; i < pl.Point.Length; i++)
                        {
                            pl.Point[i] = (string)hsNewIDs[pl.Point[i]];
                        }
                    }
                    // Polylines and curve sets from the other body are always merged into the
                    // "foundation" arrays, whatever prefix they came from.
                    EDMD.Common.AddItem(ref PolyLine5, pl, "MERGE_PL", true);
                    hsNewIDs.Add(oldID, pl.id);
                }
            }

            // add curves
            if (bodyToMerge.CurveSet2ds() != null)
            {
                foreach (EDMDCurveSet2d cs in bodyToMerge.CurveSet2ds())
                {
                    oldID = cs.id;
                    if (cs.DetailedGeometricModelElement != null)
                    {
                        for (int i = 0; i < cs.DetailedGeometricModelElement.Length; i++)
                        {
                            // The referenced elements must already be in hsNewIDs; only points,
                            // arcs, circle centres and polylines have been mapped at this step, so
                            // composite curves referenced here map to null.
                            cs.DetailedGeometricModelElement[i] = (string)hsNewIDs[cs.DetailedGeometricModelElement[i]];
                        }
                    }
                    EDMD.Common.AddItem(ref CurveSet2d5, cs, "MERGE_CS", true);
                    hsNewIDs.Add(oldID, cs.id);
                }
            }

            // add shapes
            if (bodyToMerge.ShapeElements() != null)
            {
                foreach (EDMDShapeElement shp in bodyToMerge.ShapeElements())
                {
                    oldID = shp.id;
                    // A shape's defining shape is a curve set, which was mapped in the step above.
                    shp.DefiningShape = (string)hsNewIDs[shp.DefiningShape];
                    EDMD.Common.AddItem(ref ShapeElement, shp, "MERGE_SE", true);
                    hsNewIDs.Add(oldID, shp.id);
                }
            }

            // add stratum technology
            if (bodyToMerge.StratumTechnology != null)
            {
                foreach (EDMDStratumTechnology tech in bodyToMerge.StratumTechnology)
                {
                    oldID = tech.id;
                    // Technologies carry no references, so they are only recorded in the map for
                    // the stratums that follow.
                    EDMD.Common.AddItem(ref StratumTechnology, tech, "MERGE_STECH", true);
                    hsNewIDs.Add(oldID, tech.id);
                }
            }

            // add stratums
            EDMDStratum[] saStratums = bodyToMerge.Stratums();
            if(saStratums != null)
            {
                foreach (EDMDStratum st in saStratums)
                {                       
                    // Links item instance objects from the source body before the stratum's own
                    // ids are changed.
                    st.GetItemInstanceObj(bodyToMerge.Items());
                    oldID = st.id;

                    // A stratum without a technology keeps its null reference, since Hashtable
                    // does not accept a null key.
                    if (st.StratumTechnology != null)
                        st.StratumTechnology = (string)hsNewIDs[st.StratumTechnology];
                    // Each shape element id of the stratum is translated the same way as polyline
                    // points.
                    if (st.ShapeElement != null)
                    {
                        for (int i = 0; i < st.ShapeElement.Length; i++)
                        {
                            st.ShapeElement[i] = (string)hsNewIDs[st.ShapeElement[i]];
                        }
                    }

                    // The technology and shape objects are looked up in bodyToMerge, not in this
                    // body, and the shape's defining curve set is resolved from the source curve
                    // sets.
                    st.StratumTechnologyObj = bodyToMerge.GetStratumTech(st.StratumTechnology);
                    st.ShapeElementObj = bodyToMerge.GetShape(st, 0);
                    if (st.ShapeElementObj != null)
                    {
                        st.ShapeElementObj.GetDefiningShapeCurveSet(bodyToMerge.CurveSet2ds());
                    }

                    EDMD.Common.AddItem(ref Stratum5, st, "MERGE_ST", true);
                    hsNewIDs.Add(oldID, st.id);
                }

                // Once every merged stratum is added, the stratum list is rebuilt: from the copper
                // layer bounds map when one has been filled in, otherwise by ordering and merging
                // the stratums present. This only happens when the other body had stratums.
                if (IDXLayerVsLowerAndUpperBoundMap != null)
                {
                    ArrangeStratumFromCopperData();
                }
                else
                {
                    OrderAndMergeStratums();
                }
            }

            // add inter stratum features
            if (bodyToMerge.InterStratumFeatures() != null)
            {
                foreach (EDMDInterStratumFeature fi in bodyToMerge.InterStratumFeatures())
                {
                    oldID = fi.id;
                    // The shape element id must be non-null for the lookup; stratum ids can be
                    // looked up because stratums were mapped just above.
                    fi.ShapeElement = (string)hsNewIDs[fi.ShapeElement];
                    if (fi.Stratum != null)
                    {
                        for (int i = 0; i < fi.Stratum.Length; i++)
                        {
                            fi.Stratum[i] = (string)hsNewIDs[fi.Stratum[i]];
                        }
                    }
                    EDMD.Common.AddItem(ref InterStratumFeature5, fi, "MERGE_ISF", true);
                    hsNewIDs.Add(oldID, fi.id);
                }
            }
        }

        /// <summary>
        /// Linear scan that returns the first stratum whose Name matches exactly (case-sensitive),
        /// or null when none matches or there are no stratums.
        /// </summary>
        public EDMDStratum GetStratumFromName(string name)
        {
            EDMDStratum[] stratums = this.Stratums();
            if (stratums != null)
                foreach (EDMDStratum stratum in stratums)
                    if (stratum.Name == name)
                        return stratum;
            return null;
        }
        /// <summary>
        /// Matches by id, not by name: layer number 3 looks for the id "LAYER_3". Returns the first
        /// match, or null.
        /// </summary>
        public EDMDStratum GetStratumFromLayerNo(int layerNo)
        {
            EDMDStratum[] stratums = this.Stratums();
            if (stratums != null)
                foreach (EDMDStratum stratum in stratums)
                    if (stratum.id == "LAYER_" + layerNo.ToString())
                        return stratum;
            return null;
        }

        /// <summary>
        /// Neither the schema version nor the owning data set is written to or read from XML; both
        /// have to be set in code.
        /// </summary>
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        public Namespaces.EDMDSchemaVersion version;
        [global::System.Xml.Serialization.XmlIgnoreAttribute()]
        public EDMDDataSet parent;

        private cwUDTDEF.clsRevision.RevisionStatus mRevStatus;
        private cwUDTDEF.clsRevision.RevisionStatus revStatus
        {
            get { return this.mRevStatus; }
            set { this.mRevStatus = value; }
        }
        /// <summary>
        /// Caches its answer in hasResponses, which uses -1 for not yet computed, 0 for no and 1
        /// for yes. The first call scans the items and stops at the first one with an Accept
        /// element; later calls return the cached value without rescanning.
        /// </summary>
        public bool IsResponse()
        {
            if (hasResponses == -1)
            {
                EDMDItem[] items = this.Items();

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


            return (hasResponses == 1);
        }

        /// <summary>
        /// Returns the stored instance counter; no counting is done here.
        /// </summary>
        public int GetInstanceCount()
        {
            return noInstances;
        }

        /// <summary>
        /// Treats every extrusion after the first as a cutout, because index 0 is the board outline
        /// itself (AddBoardComponent_New builds the board shape from Extrusions[0]). Each cutout
        /// becomes a non-plated hole owned by MCAD. With 3 extrusions this gives 2 holes; with 0 or
        /// 1 extrusion, or no shape, it returns null.
        /// </summary>
        private cwUDTDEF.clsHole[] GetUDTCutoutsAsHoles(cwUDTDEF.clsBoard objBoard)
        {
            cwUDTDEF.clsHole[] objHoles = null;
            cwUDTDEF.clsHole objHole = null;

            if (objBoard.Shape == null)
                return null;

            if (objBoard.Shape.Extrusions == null)
                return null;

            for (int i = 1; i < objBoard.Shape.Extrusions.Length; i++)
            {
                objHole = new cwUDTDEF.clsHole();
                // The hole shape takes the board's extrusion by reference instead of building a
                // new one.
                objHole.Shape.AddExistingExtrusion(ref objBoard.Shape.Extrusions[i]);
                objHole.Type = cwUDTDEF.clsBaseComponent.ComponentType.PCBBOARDHOLE;
                objHole.HoleOwner = cwUDTDEF.clsHole.enmHoleOwner.MCAD;
                objHole.HoleType = cwUDTDEF.clsHole.enmHoleType.NONPLATED;

                EDMD.Common.AddItem(ref objHoles, objHole, "", false);
            }

            return objHoles;
        }

        /// <summary>
        /// Converts the plated and then the non-plated holes of the first board into items,
        /// skipping filtered-out holes. The owner string comes from each hole's first instance, so
        /// every hole must have at least one instance; in a baseline the scope passed in replaces
        /// it. changes is created here when it is null and this is not a baseline, so callers can
        /// pass null for a change message.
        /// </summary>
        public void FromUDTCutOuts(ref cwUDTDEF.clsRevision objRev, EDMDItem brdAssyItem, UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, bool baseline, string scope, ref EDMDChanges changes, string msgType = "")
        {
            cwUDTDEF.clsBoard objBoard = objRev.objECAD.Boards[0];
            int sequence = 0;
            cwUDTDEF.clsHole[] holes = null;

            if (changes == null && !baseline)
                changes = new EDMDChanges();

            // Sequence 0 is used for a baseline, and 1 for changes; a baseline sent as a "Change"
            // message under the new project option also gets 1.
            if (!baseline || (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project && msgType == "Change"))
            {
                sequence = 1;
            }

            if (objBoard.PlatedHoles != null)
            {
                for (int i = 0; i < objBoard.PlatedHoles.Length; i++)
                {
                    if (!objBoard.PlatedHoles[i].IsFilteredOut())
                    {
                        string objInstanceOwner = "";
                        if (cwUDTDEF.clsInstance.InstanceOwner.MCAD == objBoard.PlatedHoles[i].Instances[0].Owner)
                        {
                            objInstanceOwner = "MCADSYSTEM";
                        }
                        else if (objBoard.PlatedHoles[i].Instances[0].Owner == cwUDTDEF.clsInstance.InstanceOwner.ECAD)
                        {
                            objInstanceOwner = "ECADSYSTEM";
                        }
                        else
                        {
                            objInstanceOwner = "COMMON";
                        }

                        // Baseline scope wins over the owner read from the instance.
                        if (baseline)
                        {
                            //If this is the baseline then it is always recorded under the scope of the baseline
                            objInstanceOwner = scope;
                        }

                        // New path: the owner string is written back onto every instance of the
                        // hole, so a baseline scope that is neither MCADSYSTEM nor ECADSYSTEM sets
                        // all instances to COMMON.
                        if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                        {
                            for (int j = 0; j < objBoard.PlatedHoles[i].Instances.Length; j++)
                            {
                                if (objInstanceOwner == "MCADSYSTEM")
                                {
                                    objBoard.PlatedHoles[i].Instances[j].Owner = cwUDTDEF.clsInstance.InstanceOwner.MCAD;
                                }
                                else if (objInstanceOwner == "ECADSYSTEM")
                                {
                                    objBoard.PlatedHoles[i].Instances[j].Owner = cwUDTDEF.clsInstance.InstanceOwner.ECAD;
                                }
                                else
                                {
                                    objBoard.PlatedHoles[i].Instances[j].Owner = cwUDTDEF.clsInstance.InstanceOwner.COMMON;
                                }
                            }

                            string transactionID = "";
                            EDMDHistoryRecord[] histRecords = null;
                            //[NEW SCHEMA] - Fetch transactionId from the Changes node
                            if (msgType == "Response")
                            {
                                GetTransactionIDandHistoreRecordsFromChangesNodeForHole(ref objRev, ref objBoard.PlatedHoles[i], ref transactionID, ref histRecords);
                            }

                            cwUDTDEF.clsInstance PTHChildInstance = new cwUDTDEF.clsInstance();
                            bool isChild;
                            // PTHChildInstance is filled by isChildItem when the hole belongs to
                            // another item; its RefDes is then stored as the hole's associated
                            // part.
                            isChild = isChildItem(ref objBoard, objBoard.PlatedHoles[i], ref PTHChildInstance); // To set the flag as true if it's a child item; else it will be false;

                            // For a change, an "OLD_PTH" entry with sequence 0, no transaction id
                            // and no history is added first to stand for the previous state,
                            // before the current entry. It is added before AssociatedPart is set
                            // below.
                            if (!baseline)
                            {
                                AddItem_New(objBoard.PlatedHoles[i], null, ref brdAssyItem, units, angUnits, baseline, objInstanceOwner, "OLD_PTH", null, 0, ref changes, ref objBoard.parentobjECAD.Layers, -1, 1, null, "", null, PTHChildInstance, isChild); //Add the old one also in Instance Only
                            }//End of if (!baseline)
                            if (isChild)
                            {
                                objBoard.PlatedHoles[i].AssociatedPart = PTHChildInstance.RefDes;
                            }
                            // The current entry uses the computed sequence and the transaction id
                            // and history records found above.
                            AddItem_New(objBoard.PlatedHoles[i], null, ref brdAssyItem, units, angUnits, baseline, objInstanceOwner, "PTH", null, sequence, ref changes, ref objBoard.parentobjECAD.Layers, -1, 1, null, transactionID, histRecords, PTHChildInstance, isChild);
                        }//End of if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                        else
                        {
                            // Older path: both the previous-state entry and the current one use
                            // the "PTH" prefix and differ only in sequence (0 against sequence).
                            if (!baseline)
                            {
                                AddItem(objBoard.PlatedHoles[i], null, ref brdAssyItem, units, angUnits, baseline, objInstanceOwner, "PTH", null, 0, ref changes);//Add the old one also in Instance Only
                            }//End of if (!baseline)

                            AddItem(objBoard.PlatedHoles[i], null, ref brdAssyItem, units, angUnits, baseline, objInstanceOwner, "PTH", null, sequence, ref changes);
                        }//End of else part of if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                    }
                }
            }

            if (objBoard.NonPlatedHoles != null)
            {
                for (int i = 0; i < objBoard.NonPlatedHoles.Length; i++)
                {
                    // Same steps as for plated holes, with "NPTH" and "OLD_NPTH" prefixes.
                    if (!objBoard.NonPlatedHoles[i].IsFilteredOut())
                    {
                        string objInstanceOwner = "";
                        if (cwUDTDEF.clsInstance.InstanceOwner.MCAD == objBoard.NonPlatedHoles[i].Instances[0].Owner)
                        {
                            objInstanceOwner = "MCADSYSTEM";
                        }
                        else if (objBoard.NonPlatedHoles[i].Instances[0].Owner == cwUDTDEF.clsInstance.InstanceOwner.ECAD)
                        {
                            objInstanceOwner = "ECADSYSTEM";
                        }
                        else
                        {
                            objInstanceOwner = "COMMON";
                        }

                        if (baseline)
                        {
                            //If this is the baseline then it is always recorded under the scope of the baseline
                            objInstanceOwner = scope;
                        }

                        if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                        {
                            // Rewrites every instance owner to match the chosen owner string, as
                            // for plated holes.
                            for (int j = 0; j < objBoard.NonPlatedHoles[i].Instances.Length; j++)
                            {
                                if (objInstanceOwner == "MCADSYSTEM")
                                {
                                    objBoard.NonPlatedHoles[i].Instances[j].Owner = cwUDTDEF.clsInstance.InstanceOwner.MCAD;
                                }
                                else if (objInstanceOwner == "ECADSYSTEM")
                                {
                                    objBoard.NonPlatedHoles[i].Instances[j].Owner = cwUDTDEF.clsInstance.InstanceOwner.ECAD;
                                }
                                else
                                {
                                    objBoard.NonPlatedHoles[i].Instances[j].Owner = cwUDTDEF.clsInstance.InstanceOwner.COMMON;
                                }
                            }

                            string transactionID = "";
                            EDMDHistoryRecord[] histRecords = null;
                            //[NEW SCHEMA] - Fetch transactionId from the Changes node
                            if (msgType == "Response")
                            {
                                GetTransactionIDandHistoreRecordsFromChangesNodeForHole(ref objRev, ref objBoard.NonPlatedHoles[i], ref transactionID, ref histRecords);
                            }

                            cwUDTDEF.clsInstance NPTHChildInstance = new cwUDTDEF.clsInstance();
                            bool isChild;
                            isChild = isChildItem(ref objBoard, objBoard.NonPlatedHoles[i], ref NPTHChildInstance); // To set the flag as true if it's a child item; else it will be false;

                            // For a change, the previous state is added first with sequence 0 and
                            // no transaction data.
                            if (!baseline)
                            {
                                AddItem_New(objBoard.NonPlatedHoles[i], null, ref brdAssyItem, units, angUnits, baseline, objInstanceOwner, "OLD_NPTH", null, 0, ref changes, ref objBoard.parentobjECAD.Layers, -1, 1, null, "", null, NPTHChildInstance, isChild); //Add the old one also in Instance Only
                            }//End of if (!baseline)
                            if (isChild)
                            {
                                objBoard.NonPlatedHoles[i].AssociatedPart = NPTHChildInstance.RefDes;
                            }
                            AddItem_New(objBoard.NonPlatedHoles[i], null, ref brdAssyItem, units, angUnits, baseline, objInstanceOwner, "NPTH", null, sequence, ref changes, ref objBoard.parentobjECAD.Layers, -1, 1, null, transactionID, histRecords, NPTHChildInstance, isChild);
                        }//End of if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                        else
                        {
                            // Older path for non-plated holes, mirroring the plated one.
                            if (!baseline)
                            {
                                AddItem(objBoard.NonPlatedHoles[i], null, ref brdAssyItem, units, angUnits, baseline, objInstanceOwner, "NPTH", null, 0, ref changes);//Add the old one also in Instance Only
                            }//End of if (!baseline)

                            AddItem(objBoard.NonPlatedHoles[i], null, ref brdAssyItem, units, angUnits, baseline, objInstanceOwner, "NPTH", null, sequence, ref changes);
                        }//End of else part of if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                    }
                }
            }

            if (holes != null && version != Namespaces.EDMDSchemaVersion.SC_2 && Stratum5 != null && Stratum5.Length <= 1)
            {
                for (int i = 0; i < holes.Length; i++)
                {
                    if (!baseline)
                    {
                        AddItem(holes[i], null, ref brdAssyItem, units, angUnits, baseline, scope, "BRDCUTOUT", null, 0, ref changes);//Add the old one also in Instance Only
                    }//End of if (!baseline)

                    AddItem(holes[i], null, ref brdAssyItem, units, angUnits, baseline, scope, "BRDCUTOUT", null, sequence, ref changes);
                }
            }
        }

        /// <summary>
        /// Searches every transaction of the revision's change object for a change about this hole:
        /// either a deletion whose instance name equals the hole ID, or a new item whose number
        /// equals the first instance's assembly id. It stops at the first change that yields a
        /// non-empty transaction id and returns true only then. EDMDChangeObject must hold an
        /// EDMDChanges, or the cast throws.
        /// </summary>
        private bool GetTransactionIDandHistoreRecordsFromChangesNodeForHole(ref cwUDTDEF.clsRevision objRev, ref cwUDTDEF.clsHole objHole, ref string transactionID, ref EDMDHistoryRecord[] histRecords)
        {
            bool bReturn = false;

            EDMDChanges Changes = (EDMDChanges)objRev.EDMDChangeObject;
            if (Changes.AbstractChanges != null)
            {
                foreach (EDMDTransaction Transaction in Changes.AbstractChanges)
                {
                    if (Transaction.Change != null)
                    {
                        foreach (EDMDChange objChange in Transaction.Change)
                        {
                            // Deleted-instance changes are matched by name; only the other changes
                            // are matched by the new item's number, so NewItem has to be set on
                            // those.
                            if (objChange.DeletedInstanceName != null)
                            {
                                if (objChange.DeletedInstanceName.ObjectName == objHole.ID)
                                {
                                    transactionID = GetTransactionIDFromChangesNode(objChange, ref histRecords);
                                }
                            }//End of if (objChange.DeletedInstanceName != null)
                            else if (objChange.NewItem.Number == objHole.Instances[0].EDMDAssemblyID)
                            {
                                transactionID = GetTransactionIDFromChangesNode(objChange, ref histRecords);
                            }//End of else if (objChange.NewItem.Number == objHole.Instances[0].EDMDAssemblyID)


                            if (transactionID != "")
                            {
                                bReturn = true;
                                break;
                            }
                        }//End of foreach (EDMDChange objChange in Transaction.Change)
                        // Leaves the outer loop as well once an id is found, so histRecords
                        // belongs to that first matching change.
                        if (transactionID != "")
                        {
                            break;
                        }
                    }//End of if (Transaction.Change != null)
                }//End of foreach (EDMDTransaction Transaction in Changes.AbstractChanges)
            }//End of if (Changes.AbstractChanges != null)

            return bReturn;
        }

        /// <summary>
        /// Returns the value of the first user property whose key is IDX_TRANSACTION_ID, compared
        /// without case, and takes that change's history records at the same time. If no such
        /// property exists it returns "" and leaves histRecords as it was. The change must have a
        /// non-null UserProperty array.
        /// </summary>
        private string GetTransactionIDFromChangesNode(EDMDChange change, ref EDMDHistoryRecord[] histRecords)
        {
            string transactionID = "";
            foreach (EDMDUserProperty itemProperty in change.UserProperty)
            {
                if (itemProperty.Key.ObjectName.ToUpper() == "IDX_TRANSACTION_ID")
                {
                    transactionID = itemProperty.GetValue();
                    histRecords = change.GetHistoryRecords();
                    break;
                }
            }

            return transactionID;
        }

        private void CreateOldItemFromInstanceItem(EDMDItem it)
        {
            EDMDItem oldItem = it.Copy(it.Identifier.Number);
            // The copy's id gets an "OLD" prefix, so an id ITEM_4 becomes OLDITEM_4.
            oldItem.id = "OLD" + oldItem.id;
        }

        /// <summary>
        /// Turns each note on every board that is not filtered out into a simple text, adding its
        /// corner points to the foundation point array.
        /// </summary>
        private void FromUDTNotes(cwUDTDEF.clsRevision objRev, UnitsEnum units)
        {
            EDMDSimpleText note = null;

            if (objRev.objECAD.Boards != null)
            {
                foreach (cwUDTDEF.clsBoard objBrd in objRev.objECAD.Boards)
                {
                    if (objBrd.Notes != null)
                    {
                        foreach (cwUDTDEF.clsNote objNote in objBrd.Notes)
                        {
                            if (!objNote.IsFilteredOut())
                            {
                                note = EDMDSimpleText.SimpleTextFromUDTNote(objNote, units);
                                EDMD.Common.AddItem(ref SimpleTexts, note, "TXT", true);

                                if (note.LowerRightPoint != null)
                                {
                                    // Each corner point is added before its id is copied onto the
                                    // text, so the text refers to the id the point carries once it
                                    // is stored.
                                    EDMD.Common.AddItem(ref CartesianPoint5, note.LowerRightPoint, "TXTPT", true);
                                    note.LowerRight = note.LowerRightPoint.id;
                                }
                                if (note.UpperLeftPoint != null)
                                {
                                    EDMD.Common.AddItem(ref CartesianPoint5, note.UpperLeftPoint, "TXTPT", true);
                                    note.UpperLeft = note.UpperLeftPoint.id;
                                }

                            }
                        }//End of foreach (cwUDTDEF.clsNote objNote in objBrd.Notes)
                    }//End of if (objBrd.Notes != null)
                }//End of foreach (cwUDTDEF.clsBoard objBrd in objRev.objECAD.Boards)
            }//End of objRev.objECAD.Boars != null
        }

        /// <summary>
        /// Builds the master board outline from the board's first extrusion: a shape, a stratum
        /// that references it, a single geometry item referencing the stratum, and an assembly item
        /// whose instance points at the geometry item. component must be a clsBoard, or the cast
        /// throws, and objECAD must have at least one layer. The caller's brdAssyItem is replaced
        /// by the new assembly item. The method returns true in every case shown.
        /// </summary>
        public bool AddBoardComponent_New(ref cwUDTDEF.clsUDTDEF objECAD, cwUDTDEF.clsBaseComponent component, ref EDMDItem brdAssyItem, UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits,
            string prefix, int sequence, string assyItemID, EDMDBoardInfo bi, ref EDMDChanges changes, int itemNumber = -1, int assyItemNumber = -1, string transactionID = "")
        {
            double boardXPos = component.Shape.Xpos;
            double boardYPos = component.Shape.Ypos;
            cwUDTDEF.clsBoard Board = (cwUDTDEF.clsBoard)component;
            bool fixVertexList = false;
            // The stack extends from the lower bound of the first layer to the upper bound of the
            // last one; for layers spanning 0 to 1.6, the bounds are 0 and 1.6.
            double layerLowerBound = objECAD.Layers[0].lowerBound;
            double layerUpperBound = objECAD.Layers[objECAD.nLayers - 1].upperBound;

            // Board position comes from the component shape so the outline is placed relative to
            // it; the bounds give the extrusion its height.
            EDMDShapeElement shape = UDTExtrusionToShape(Board.Shape.Extrusions[0], units, angUnits, boardXPos, boardYPos, prefix, useCompositeCurves, true, GetInstanceType(component), out fixVertexList, layerLowerBound, layerUpperBound, false);
            EDMDStratum stratum = AddBoard_New(Board.Shape.Extrusions[0], shape.id);
            EDMDItem brdGeom = new EDMDItem(prefix + "ITEM", "",
                "", "single",
                new EDMDIdentifier("Common", "RBGEOM", 1, 0, sequence),
                stratum.id, false);

            brdAssyItem = new EDMDItem("ITEM", "", "MasterBoardOutline", "assembly",
                new EDMDIdentifier("Common", assyItemID, 1, 0, sequence),
               null, false);
            brdAssyItem.ItemInstance = new EDMDItemInstance("ITEMINST_1", new EDMDName("Common", "BoardOutline"));
            brdAssyItem.ItemInstance.Item = brdGeom.id;

            // THICKNESS is the upper bound of the top layer as text, formatted by double.ToString
            // with the current culture; it equals the full thickness only when the bottom layer
            // starts at 0.
            brdAssyItem.ItemInstance.UserProperty = new EDMDUserProperty[2];

            brdAssyItem.ItemInstance.UserProperty[0] = new EDMDUserSimpleProperty10(false, false, new EDMDName("Common", "THICKNESS"), layerUpperBound.ToString());
            brdAssyItem.ItemInstance.UserProperty[1] = new EDMDUserSimpleProperty10(false, false, new EDMDName("Common", "StratumType"), "MasterBoard");

            // The assembly item is marked as accepted when it is built.
            brdAssyItem.Accept = new EDMDAccept(true);
            // The geometry item is added before the assembly item that refers to it, and both use
            // the same prefix.
            EDMD.Common.AddItem(ref Item5, brdGeom, prefix + "ITEM", true);

            EDMD.Common.AddItem(ref Item5, brdAssyItem, prefix + "ITEM", true);

            return true;
        }
    }
}
