/*
 * Holds the element arrays of one EDMD data set body and fills them in two ways: by merging
 * another body, or by converting a UDT revision (board outline, holes, keepouts, components,
 * notes, traces, filled areas, vias and pads). Merge appends the other body's objects type by type
 * and rewrites their id references through a lookup built as it goes. FromUDTBoard drives the
 * conversion: layers become "LAYER_n" stratums first. The later trace, via and pad steps find
 * their stratum through GetStratumFromLayerNo, so that order matters. The public fields are the
 * serialized element arrays. The m-prefixed arrays, noInstances and hasResponses are separate
 * state kept alongside them.
 */
using System;
using System.Collections;
using System.Xml.Serialization;
using System.Windows.Forms;
using uddt = cwUDTDEF;
using static EDMD.Namespaces;

namespace EDMD
{
    [XmlInclude(typeof(EDMDDataSetBody5)), XmlType(AnonymousType=true, IncludeInSchema=false)]
    public partial class EDMDDataSetBody : EDMDBase
    {
        /// <summary>
        /// Sums the lengths of the m-prefixed private arrays plus Arc, with a null array adding
        /// nothing; e.g. 3 items, 2 stratums and 4 points with all else null gives 9. It does not
        /// read the serialized public arrays, so the figure reflects only what those private arrays
        /// hold; Merge uses it only as the starting capacity of its lookup.
        /// </summary>
        public int GetObjectCount()
        {
            int count = 0;
            if (mItems != null)
            { count += mItems.Length; }
            if (mExtSources != null)
            { count += mExtSources.Length; }
            if (mStratums != null)
            { count += mStratums.Length; }
            if (mShapes != null)
            { count += mShapes.Length; }
            if (mCurveSets != null)
            { count += mCurveSets.Length; }
            if (mPoints != null)
            { count += mPoints.Length; }
            if (mPolyLines != null)
            { count += mPolyLines.Length; }
            if (mCurves != null)
            { count += mCurves.Length; }
            if (mKeepIns != null)
            { count += mKeepIns.Length; }
            if (mKeepOuts != null)
            { count += mKeepOuts.Length; }
            if (mIntStratumFeats != null)
            { count += mIntStratumFeats.Length; }
            if (mAssyComponents != null)
            { count += mAssyComponents.Length; }
            if (mCircleCentres != null)
            { count += mCircleCentres.Length; }
            if (this.Arc != null)
            { count += this.Arc.Length; }
            return count;
        }

        /// <summary>
        /// Appends each incoming object to this body and records, for each one, the id it had
        /// before AddItem against the id it carries afterwards. Later types rewrite their
        /// references through that table, so the order of the blocks matters: points before arcs,
        /// circle centres and polylines, curve sets before shape elements, technologies and shapes
        /// before stratums, and stratums before inter-stratum features. The incoming objects
        /// themselves are modified in place.
        /// </summary>
        public void Merge(EDMDDataSetBody bodyToMerge)
        {
            // The Hashtable indexer returns null for an absent key, so a reference to an id not
            // merged earlier in this method becomes null. Add throws ArgumentException if the same
            // old id is recorded twice, for instance when two incoming objects of any type share
            // an id.
            Hashtable sourceDestLookup = new Hashtable(bodyToMerge.GetObjectCount());
            string newID = "";
            if (bodyToMerge.CartesianPoints() != null)
            {
                foreach (EDMDCartesianPoint point in bodyToMerge.CartesianPoints())
                {
                    // The id is captured before AddItem, which receives the object and a "MERGE_"
                    // prefix; the table then pairs this captured id with whatever id the object
                    // holds after the call.
                    newID = (point.id);
                    Common.AddItem<EDMDCartesianPoint>(ref this.CartesianPoint5, point, "MERGE_POINT", true);
                    sourceDestLookup.Add(newID, point.id);                    
                }
            }

            if (bodyToMerge.Arc != null)
            {
                foreach (EDMDAngleProperty angle in bodyToMerge.Arc)
                {
                    newID = (angle.id);
                    // Arc endpoints are resolved among the points merged above; e.g. if point "P1"
                    // was recorded as "MERGE_POINT_1", a StartPoint of "P1" becomes
                    // "MERGE_POINT_1".
                    angle.StartPoint = (string)sourceDestLookup[angle.StartPoint];
                    angle.EndPoint = (string)sourceDestLookup[angle.EndPoint];
                    Common.AddItem<EDMDAngleProperty>(ref this.Arc, angle, "MERGE_ARC", true);
                    sourceDestLookup.Add(newID, angle.id);
                }
            }

            if (bodyToMerge.CircleCentres() != null)
            {
                foreach (EDMDCircleCenter cc in bodyToMerge.CircleCentres())
                {
                    newID = (cc.id);
                    // The centre reference is resolved against the points and arcs recorded so
                    // far.
                    cc.Center = (string)sourceDestLookup[cc.Center];
                    Common.AddItem<EDMDCircleCenter>(ref this.CircleCentre5, cc, "MERGE_CIR", true);
                    sourceDestLookup.Add(newID, cc.id);
                }
            }

            if (bodyToMerge.PolyLines() != null)
            {
                foreach (EDMDPolyLine pl in bodyToMerge.PolyLines())
                {
                    newID = (pl.id);
                    if (pl.Point != null)
                    {
                        // Each vertex id of the polyline is swapped in place for its recorded id.
                        for (int i = 0; i < pl.Point.Length; i++)
                        { pl.Point[i] = (string)sourceDestLookup[pl.Point[i]]; }
                    }
                    Common.AddItem<EDMDPolyLine>(ref this.PolyLine5, pl, "MERGE_PL", true);
                    sourceDestLookup.Add(newID, pl.id);
                }
            }

            if (bodyToMerge.CurveSet2ds() != null)
            {
                foreach (EDMDCurveSet2d cs in bodyToMerge.CurveSet2ds())
                {
                    
                    newID = (cs.id);
                    if (cs.DetailedGeometricModelElement != null)
                    {
                        // The elements are looked up among points, arcs, circle centres and
                        // polylines, the only ids recorded by this point.
                        for (int i = 0; i < cs.DetailedGeometricModelElement.Length; i++)
                        { cs.DetailedGeometricModelElement[i] = (string)sourceDestLookup[cs.DetailedGeometricModelElement[i]]; }
                    }
                    Common.AddItem<EDMDCurveSet2d>(ref this.CurveSet2d5, cs, "MERGE_CS", true);
                    sourceDestLookup.Add(newID, cs.id);
                }
            }

            if (bodyToMerge.ShapeElements() != null)
            {
                foreach (EDMDShapeElement shape in bodyToMerge.ShapeElements())
                {
                    newID = (shape.id);
                    // DefiningShape is resolved among the curve sets recorded just above.
                    shape.DefiningShape = (string)sourceDestLookup[shape.DefiningShape];
                    Common.AddItem<EDMDShapeElement>(ref this.ShapeElement, shape, "MERGE_SE", true);
                    sourceDestLookup.Add(newID, shape.id);
                }
            }

            if (bodyToMerge.StratumTechnology != null)
            {
                foreach (EDMDStratumTechnology tech in bodyToMerge.StratumTechnology)
                {
                    newID = (tech.id);
                    Common.AddItem<EDMDStratumTechnology>(ref this.StratumTechnology, tech, "MERGE_STECH", true);
                    sourceDestLookup.Add(newID, tech.id);
                }
            }

            if (bodyToMerge.Stratums() != null)
            {
                foreach (EDMDStratum strat in bodyToMerge.Stratums())
                {
                    // Resolves the stratum's item instance against the incoming body's items
                    // before the stratum's own references are rewritten.
                    strat.GetItemInstanceObj(bodyToMerge.Items());
                    newID = (strat.id);
                    // The technology reference is rewritten only when set, while each shape
                    // element id is rewritten one by one.
                    if (strat.StratumTechnology != null)
                        strat.StratumTechnology = (string)sourceDestLookup[strat.StratumTechnology];
                    if (strat.ShapeElement != null)
                    {
                        for (int i = 0; i < strat.ShapeElement.Length; i++)
                        { strat.ShapeElement[i] = (string)sourceDestLookup[strat.ShapeElement[i]]; }
                    }
                    // With ids rewritten, the technology object and the first shape element are
                    // looked up in the incoming body. The shape's curve set is resolved from the
                    // incoming body's curve sets, so the appended stratum carries objects as well
                    // as ids.
                    strat.StratumTechnologyObj = bodyToMerge.GetStratumTech(strat.StratumTechnology);
                    strat.ShapeElementObj = bodyToMerge.GetShape(strat, 0);
                    if (strat.ShapeElementObj != null)
                    { strat.ShapeElementObj.GetDefiningShapeCurveSet(bodyToMerge.CurveSet2ds()); }
                    Common.AddItem<EDMDStratum>(ref this.Stratum5, strat, "MERGE_ST", true);
                    sourceDestLookup.Add(newID, strat.id);
                }
                // Runs once, after all incoming stratums are appended, and only when the incoming
                // body has stratums.
                this.OrderAndMergeStratums();
            }

            if (bodyToMerge.InterStratumFeatures() != null)
            {
                foreach (EDMDInterStratumFeature iStrat in bodyToMerge.InterStratumFeatures())
                {            
                    newID = (iStrat.id);
                    // Both the shape element id and each stratum id are rewritten, so they are
                    // expected among the shapes and stratums merged above.
                    iStrat.ShapeElement = (string)sourceDestLookup[iStrat.ShapeElement];
                    if(iStrat.Stratum!= null)
                    {
                        for (int i = 0; i < iStrat.Stratum.Length; i++)
                        { iStrat.Stratum[i] = (string)sourceDestLookup[iStrat.Stratum[i]]; }
                    }

                    Common.AddItem<EDMDInterStratumFeature>(ref this.InterStratumFeature5, iStrat, "MERGE_ISF", true);
                    sourceDestLookup.Add(newID, iStrat.id);
                }
            }
        }

        /// <summary>
        /// Linear search returning the first stratum whose Name equals name, or null when there are
        /// no stratums or no match.
        /// </summary>
        public EDMDStratum GetStratumFromName(string name)
        {
            EDMDStratum[] strats = this.Stratums();
            if (strats != null)
            {
                foreach( EDMDStratum strat in strats )
                {
                    if (strat.Name == name)
                    { return strat; }
                }
            }
            return null;
        }

        /// <summary>
        /// Stratums are matched by id "LAYER_" plus the layer number, e.g. 3 matches "LAYER_3";
        /// returns the first match or null. The UDT conversions below place geometry only where
        /// this finds a stratum.
        /// </summary>
        public EDMDStratum GetStratumFromLayerNo(int layerNo)
        {
            EDMDStratum[] strats = this.Stratums();
            if (strats != null)
            {
                foreach (EDMDStratum strat in strats)
                {
                    if (strat.id == ("LAYER_" + layerNo.ToString()))
                       { return strat; }
                }
            }
            return null;
        }

        /// <summary>
        /// Reference to the owning data set, excluded from XML serialization.
        /// </summary>
        [XmlIgnore()]
        public EDMDDataSet parent;

        /// <summary>
        /// Each field carries an element name and a namespace key; where an element name appears
        /// twice, the field ending in 5 uses "foundation", 6 uses "d2" and 9 uses "pdm".
        /// </summary>
        [EDMDElement("System", "foundation")]
        public EDMDSystem System;
        [EDMDElement("Person", "foundation")]
        public EDMDPerson Person;
        [EDMDElement("ExternalGeometricModel", "foundation")]
        public EDMDExternalGeometricModel[] ExternalGeometricModels;
        [EDMDElement("UnitLength", "foundation")]
        public EDMDUnitLength UnitLength;
        [EDMDElement("SimpleText", "foundation")]
        public EDMDSimpleText[] SimpleTexts;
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

        /// <summary>
        /// Schema version of this body, not serialized; FromUDTCutOuts compares it with v5.
        /// </summary>
        [XmlIgnore()]
        public Namespaces.EDMDSchemaVersion version;
        private uddt.clsRevision.RevisionStatus mRevStatus;

#region private members
        /// <summary>
        /// Typed arrays read by GetObjectCount; they are separate from the public serialized arrays
        /// above.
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
        private EDMDInterStratumFeature[] mIntStratumFeats;
        private EDMDAssemblyComponent[] mAssyComponents;
        private EDMDCircleCenter[] mCircleCentres;


        /// <summary>
        /// noInstances is returned by GetInstanceCount and copied into the board info by
        /// FromUDTBoard.
        /// </summary>
        private bool hasRejections = false;
        private int noInstances = 0;
        private bool useCompositeCurves = false;

        private uddt.clsRevision.RevisionStatus revStatus
        {
            get { return mRevStatus; }
            set { mRevStatus = value; }
        }
        #endregion // private members

        /// <summary>
        /// hasResponses caches the answer: -1 means not yet worked out, 0 means no item has an
        /// Accept value, 1 means at least one does. Once it is 0 or 1 the items are not scanned
        /// again, so later changes to the items are not reflected unless it is set back to -1.
        /// </summary>
        public bool IsResponse()
        {
            if (this.hasResponses == -1)
            {
                EDMDItem[] items = this.Items();
                this.hasResponses = 0;
                if (items != null)
                {
                    foreach (EDMDItem item in items)
                    {
                        if (item.Accept != null)
                        {
                            this.hasResponses = 1;
                            break;
                        }
                    }
                }
            }

            return (this.hasResponses == 1);
        }

        public int GetInstanceCount()
        {
            return this.noInstances;
        }

        /// <summary>
        /// Treats extrusion 0 of the board shape as the outline and turns each later extrusion into
        /// a board-owned, non-plated placed hole. For example, 4 extrusions give 3 holes. Returns
        /// null when the shape or its extrusions are absent, and the result stays null when there
        /// is only one extrusion.
        /// </summary>
        private uddt.clsHole[] GetUDTCutoutsAsHoles(uddt.clsBoard objBoard)
        {
            uddt.clsHole[] myHoles = null;
            uddt.clsHole hole = null;

            if (objBoard.Shape == null)
            { return null; }

            if(objBoard.Shape.Extrusions == null)
            { return null; }

            for (int i = 1; i < objBoard.Shape.Extrusions.Length; i++)
            {
                hole = new uddt.clsHole();
                hole.Shape.AddExistingExtrusion(ref objBoard.Shape.Extrusions[i]);
                hole.Type = uddt.clsBaseComponent.ComponentType.Placed_Hole;
                hole.HoleOwner = uddt.clsHole.enmHoleOwner.Board;
                hole.HoleType = uddt.clsHole.enmHoleType.Non_Plated;
                Common.AddItem<uddt.clsHole>(ref myHoles, hole, "", false);
            }
            return myHoles;
        }

        /// <summary>
        /// Adds each unfiltered plated ("PTH") and non-plated ("NPTH") hole as an item under
        /// brdAssyItem. For a baseline each hole is added once with layer number 0. Otherwise a
        /// change set is created if none was passed, and each hole is added twice, first with layer
        /// number 0 and then with 1.
        /// </summary>
        public void FromUDTCutOuts(uddt.clsBoard objBoard, EDMDItem brdAssyItem, UnitsEnum units, AngularUnitsEnum angUnits, bool baseline, string scope, ref EDMDChanges changes)
        {
            int nullLayerNum = 0;
            uddt.clsHole[] boardCutouts = null;
            if(changes == null && !baseline)
                changes = new EDMDChanges();
            
            if (!baseline)
            { nullLayerNum = 1; }

            if (objBoard.PlatedHoles != null)
            {
                for (int i = 0; i < objBoard.PlatedHoles.Length; i++)
                {
                    if (!objBoard.PlatedHoles[i].IsFilteredOut())
                    {
                        if (!baseline)
                        { AddItem(objBoard.PlatedHoles[i], null, ref brdAssyItem, units, angUnits, baseline, scope, "PTH", null, 0, ref changes); }
                        AddItem(objBoard.PlatedHoles[i], null, ref brdAssyItem, units, angUnits, baseline, scope, "PTH", null, nullLayerNum, ref changes); 
                    }
                }
            }

            if (objBoard.NonPlatedHoles != null)
            {
                for (int i = 0; i < objBoard.NonPlatedHoles.Length; i++)
                {
                    if (!objBoard.NonPlatedHoles[i].IsFilteredOut())
                    {
                        if (!baseline)
                        { AddItem(objBoard.NonPlatedHoles[i], null, ref brdAssyItem, units, angUnits, baseline, scope, "NPTH", null, 0, ref changes); }
                        AddItem(objBoard.NonPlatedHoles[i], null, ref brdAssyItem, units, angUnits, baseline, scope, "NPTH", null, nullLayerNum, ref changes); 
                    }
                }
            }
            
            if (boardCutouts != null && this.version != EDMDSchemaVersion.v5 
                && this.Stratum5 != null && this.Stratum5.Length <= 1 )
            {
                for (int i = 0; i < boardCutouts.Length; i++)
                {
                    if (!baseline)
                    { AddItem(boardCutouts[i], null, ref brdAssyItem, units, angUnits, baseline, scope, "BRDCUTOUT", null, 0, ref changes); }
                    AddItem(boardCutouts[i], null, ref brdAssyItem, units, angUnits, baseline, scope, "BRDCUTOUT", null, nullLayerNum, ref changes);                    
                }
            }
        }

        private void CreateOldItemFromInstanceItem(EDMDItem it)
        {
            EDMDItem oldItem = (it.Copy(it.Identifier.Number));
            oldItem.id = "OLD" + oldItem.id;
        }

        /// <summary>
        /// Converts the unfiltered notes of every board into simple texts with "TXT" ids. Each
        /// corner point is stored as a Cartesian point first. The text's LowerRight and UpperLeft
        /// references are read from the point only after AddItem, so they hold the id the point
        /// carries once it is in this body.
        /// </summary>
        private void FromUDTNotes(uddt.clsRevision objRev, EDMDBase.UnitsEnum units)
        {
            EDMDSimpleText newText = null;
            if (objRev.objECAD.Boards != null)
            {
                foreach (uddt.clsBoard brd in objRev.objECAD.Boards)
                {
                    if (brd.Notes != null)
                    {
                        foreach (uddt.clsNote note in brd.Notes)
                        {
                            if (!note.IsFilteredOut())
                            { 
                                newText = EDMDSimpleText.SimpleTextFromUDTNote(note, units);
                                Common.AddItem<EDMDSimpleText>(ref this.SimpleTexts, newText, "TXT", true);
                                if (newText.LowerRightPoint != null)
                                {
                                    Common.AddItem<EDMDCartesianPoint>(ref this.CartesianPoint5, newText.LowerRightPoint, "TXTPT", true);
                                    newText.LowerRight = newText.LowerRightPoint.id;
                                }
                                if (newText.UpperLeftPoint != null)
                                {
                                    Common.AddItem<EDMDCartesianPoint>(ref this.CartesianPoint5, newText.UpperLeftPoint, "TXTPT", true);
                                    newText.UpperLeft = newText.UpperLeftPoint.id;
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Converts one revision into this body and returns the board info. The steps run in order:
        /// layers to stratums, board items, then holes, keepouts, components and notes of the first
        /// board, then traces and filled areas per layer, and finally vias and pads.
        /// </summary>
        public EDMDMain.EDMDBoardInfo FromUDTBoard(string boardName, uddt.clsRevision objRev, 
            UnitsEnum units, AngularUnitsEnum angUnits, bool baseLine, 
            Namespaces.EDMDSchemaVersion version, string scope, 
            ref string boardId, ref EDMDChanges changes)
        {
            ArrayList doneVias = new ArrayList();
            // Only a non-baseline export gets a change set, and only it adds each item a second
            // time with layer number 1.
            if (changes == null && !baseLine)
                changes = new EDMDChanges();

            int nullLayerNum = 0;
            if (!baseLine)
            { nullLayerNum = 1; }
            
            // Layers become stratums only when there is more than one. With a single layer no
            // "LAYER_n" stratum exists, so the traces, filled areas, vias and pads below find no
            // stratum and add nothing.
            if(objRev.objECAD.Layers != null)
            {
                if (objRev.objECAD.nLayers > 1)
                    this.FromUDTLayers(objRev.objECAD.Layers, units, baseLine, version);
            }

            // The default id is "SW::" + boardName + "::" + the current local time, e.g.
            // "SW::CTRL::" followed by the timestamp. The first board's ID replaces it when that
            // ID is not empty.
            boardId = "SW::" + boardName + "::" + global::System.DateTime.Now.ToString("MM/dd/yy HH:mm:ss");
            if (objRev.objECAD.Boards[0].Name != "" && boardName == "")
                boardName = objRev.objECAD.Boards[0].Name;

            if (objRev.objECAD.Boards[0] != null && objRev.objECAD.Boards[0].ID != "")
                boardId = objRev.objECAD.Boards[0].ID;

            EDMDMain.EDMDBoardInfo boardInfo = new EDMDMain.EDMDBoardInfo(boardId);           
            // The board's derived version becomes the revision id, and the id is written back onto
            // the first board, so the source revision and the returned board info agree.
            objRev.RevisionID = boardInfo.GetVersionAsLong();
            objRev.objECAD.Boards[0].ID = boardId;

            EDMDItem brdAssyItem = null;
            // Each board with extrusions is added as a "BRD" item; brdAssyItem is passed by ref
            // and is the parent item for the holes, keepouts and components added next.
            foreach (uddt.clsBoard objBoard in objRev.objECAD.Boards)
            {
                //Main Thing
                if (objBoard.Shape.Extrusions != null)
                {
                    if (!baseLine)
                    { this.AddItem(objBoard, objBoard, ref brdAssyItem, units, angUnits, baseLine, scope, "BRD", boardInfo, 0, ref changes); }
                    this.AddItem(objBoard, objBoard, ref brdAssyItem, units, angUnits, baseLine, scope, "BRD", boardInfo, nullLayerNum, ref changes); 
                }
            }

            // Fallback assembly item, used when brdAssyItem is still null after the board loop; it
            // is identified by scope and the board info string.
            if (brdAssyItem == null)
                brdAssyItem = new EDMDItem("ITEM", "PCB", "BOARD ASSEMBLY", "assembly", new EDMDIdentifier(scope, boardInfo.ToString(), 1, 0, 0), "", baseLine);

            //Cutouts and Holes
            this.FromUDTCutOuts(objRev.objECAD.Boards[0], brdAssyItem, units, angUnits, baseLine, scope, ref changes);

            //Keepouts and Breakouts
            this.FromUDTKeepouts(objRev.objECAD.Boards[0], brdAssyItem, units, angUnits, baseLine, scope, ref changes);

            //Components
            this.FromUDTComponents(objRev.objECAD.Boards[0], brdAssyItem, units, angUnits, baseLine, scope, ref changes);
            
            //Notes
            this.FromUDTNotes(objRev, units);
            // Copied at this point, before traces, filled areas, vias and pads are converted.
            boardInfo.noItems = this.noInstances;

            // For a baseline the change set is dropped here, so every conversion below receives
            // null.
            if (baseLine)
            { changes = null; }

            // Traces and filled areas are handled layer by layer. The first board's vias and pads
            // are converted once after the loop, and only when layer data exists. The doneVias
            // list starts empty on each call.
            if (objRev.objECAD.Layers != null)
            {
                foreach (uddt.clsLayer layer in objRev.objECAD.Layers)
                {
                    //Traces
                    if (layer.Traces != null)
                    {
                        this.FromUDTTraces(layer.Traces, brdAssyItem, units, angUnits, baseLine, scope, version, ref changes);
                    }

                    //Filled Areas
                    if (layer.FilledAreas != null)
                    {
                        this.FromUDTPadsFilledAreas(layer.FilledAreas, brdAssyItem, units, angUnits, baseLine, scope, version, ref changes, "FILLEDAREA_");
                    }
                }
                this.FromUDTVias(objRev.objECAD.Boards[0].Vias, brdAssyItem, units, angUnits, baseLine, scope, version, ref changes, ref doneVias);
                this.FromUDTPadsFilledAreas(objRev.objECAD.Boards[0].Pads, brdAssyItem, units, angUnits, baseLine, scope, version, ref changes, "PAD_");
            }
            return boardInfo;
            
        }

        /// <summary>
        /// For each unfiltered via, creates an inter-stratum feature for every material extrusion
        /// that spans two different existing stratums, and writes the via outline and its drill
        /// hole into the feature's curve set.
        /// </summary>
        public void FromUDTVias(uddt.clsVia[] vias, EDMDItem brdAssemblyItem, UnitsEnum units, AngularUnitsEnum angUnits, bool baseline, string scope, EDMDSchemaVersion version, ref EDMDChanges changes, ref ArrayList doneVias)
        {
            EDMDStratum strat1 = null;
            EDMDStratum strat2 = null;
            EDMDInterStratumFeature isf = null;
            EDMDCurveSet2d cs = null;
            uddt.clsVia hole = null;
            
            if (vias != null)
            {
                foreach (uddt.clsVia via in vias)
                {
                    if(!via.IsFilteredOut())
                    {
                        // Vias are de-duplicated by position rounded to RoundAccuracy decimals;
                        // e.g. with 3 decimals, X 10.00004 and Y 5 give the key "10:5", and a
                        // second via at that spot is skipped. Passing null for doneVias turns this
                        // off.
                        if(doneVias != null)
                        {
                            if(doneVias.Contains((Math.Round(via.Xpos, EDMDMain.RoundAccuracy)).ToString() + ":" +  (Math.Round(via.Ypos, EDMDMain.RoundAccuracy)).ToString()) || via.IsFilteredOut())
                                continue;

                            doneVias.Add((Math.Round(via.Xpos, EDMDMain.RoundAccuracy)).ToString() + ":" +  (Math.Round(via.Ypos, EDMDMain.RoundAccuracy)).ToString());  
                        }

                        if (via.Shape.Extrusions != null)
                        {
                            cs = null;
                            // The via's hole may be null; CreateViaFeature is told whether it is.
                            hole = via.GetViaHole(true);
                            foreach (uddt.clsExtrusion extrusion in via.Shape.Extrusions)
                            {
                                if (extrusion.ExtrudeType == uddt.clsExtrusion.enmExtrudeType.Add_Material)
                                {
                                    strat1 = this.GetStratumFromLayerNo(extrusion.zMinLayer);
                                    strat2 = this.GetStratumFromLayerNo(extrusion.zMaxLayer);
                                    // An extrusion within one stratum, or on a layer with no
                                    // "LAYER_n" stratum, creates no feature.
                                    if (strat1 != strat2 && strat1 != null && strat2 != null)
                                    {
                                        isf = EDMDInterStratumFeature.CreateViaFeature((hole == null), strat1, strat2, units);
                                        this.AddInterStratumFeature(isf);
                                        // cs holds the curve set of the last feature created for
                                        // this via and was reset to null for each via.
                                        cs = isf.ShapeElementObj.DefiningShapeCurveSetObj;
                                        this.UDTExtrusionToCurveSet(extrusion, ref cs, units, angUnits, via.Xpos, via.Ypos, "VIACURVE_", false, true, via.Name);
                                    }
                                }
                            }
                            // The first extrusion of the hole shape is written into that same
                            // curve set; if the via created no feature, cs is still null here.
                            if (hole != null)
                            { 
                                this.UDTExtrusionToCurveSet(hole.Shape.Extrusions[0], ref cs, units, angUnits, 
                                    via.Xpos, via.Ypos, "VIACURVE_", false, true, via.Name); 
                            }
                        }
                    }
                }
            }
        }

        //only pads and filled areas as that is whats in 3DXML
        public void FromUDTPadsFilledAreas(uddt.clsBaseComponent[] udtComps, EDMDItem brdAssemblyItem, UnitsEnum units, 
           AngularUnitsEnum angUnits, bool baseline, string scope, EDMDSchemaVersion version, ref EDMDChanges changes, string prefix)
        {
            // For each unfiltered pad or filled area, adds a shape element to every non-dielectric
            // stratum its extrusions sit on, and writes the outlines into that shape's curve set.
            // Pads whose envelopes have the same size share one defining shape through padLookUp.
            EDMDStratum strat = null;
            bool added = false;
            int procCount = 0;
            int totalCount = 0;
            string isCutOut = "";
            Hashtable padLookUp = null;

            double minx = 0;
            double miny = 0;
            double maxx = 0;
            double maxy = 0;
            int shapeType = 0;
            string key = "";
            string shapeId = "";

            if (udtComps != null)
            {
                // padLookUp is local to this call, so shapes are shared only among the components
                // passed together.
                padLookUp = new Hashtable(udtComps.Length);
                foreach (uddt.clsBaseComponent udtComp in udtComps)
                {
                    totalCount++;
                    key = "";
                    added = false;
                    ArrayList compStrata = new ArrayList();
                    if (!udtComp.IsFilteredOut())
                    {
                        if (udtComp.Shape.Extrusions != null)
                        {
                            // The key is the envelope moved to the origin; e.g. an envelope
                            // (2,3)-(3.5,4) gives "0.000,0.000,1.500,1.000". A component whose
                            // envelope cannot be measured gets an empty key and shares nothing.
                            if (udtComp.Shape.GetEnvelopeSize(ref minx, ref miny, ref maxx, ref maxy, ref shapeType))
                            {
                                maxx = maxx - minx;
                                maxy = maxy - miny;
                                minx = 0;
                                miny = 0;
                                key =
                                    minx.ToString("F3") + "," +
                                    miny.ToString("F3") + "," +
                                    maxx.ToString("F3") + "," +
                                    maxy.ToString("F3");
                                if (padLookUp.ContainsKey(key))
                                { shapeId = (string)padLookUp[key]; }
                                else
                                { shapeId = ""; }
                            }
                            else
                            { key = ""; shapeId = ""; }

                            foreach (uddt.clsExtrusion extrusion in udtComp.Shape.Extrusions)
                            {
                                strat = this.GetStratumFromLayerNo(extrusion.zMinLayer);

                                // A layer number with no matching "LAYER_n" stratum is skipped.
                                if (strat != null && !strat.IsDielectric())
                                {
                                    if (extrusion.ExtrudeType == uddt.clsExtrusion.enmExtrudeType.Add_Material || extrusion.ExtrudeType == uddt.clsExtrusion.enmExtrudeType.Remove_Material)
                                    {
                                        if (extrusion.ExtrudeType == uddt.clsExtrusion.enmExtrudeType.Remove_Material)
                                        {
                                            isCutOut = "_CUTOUT";
                                        }
                                        else
                                        {
                                            // Once a mount pad has added material, the loop ends
                                            // at the next Add_Material extrusion, skipping the
                                            // rest of that component's extrusions.
                                            if (added)
                                            { break; }
                                            isCutOut = "";
                                        }

                                        // Only component mount pads set added; for other types
                                        // every extrusion on a non-dielectric stratum is
                                        // processed.
                                        if (udtComp.Type == uddt.clsBaseComponent.ComponentType.Component_Mount_Pad)
                                        {
                                            added = true;
                                        }

                                        // One shape element per stratum of the component
                                        if (strat != null && !compStrata.Contains(strat))
                                        {
                                            strat.AddShapeElement(this, units, udtComp, (string.IsNullOrEmpty(shapeId)));
                                            compStrata.Add(strat);
                                        }

                                        // If this stratum's defining shape is empty then exctract its points from the UDT.
                                        //( as the pad or filledArea will not have previously been added as it's DefiningShape is empty
                                        if (strat.ShapeElementObj != null)
                                        {
                                            if (strat.ShapeElementObj.DefiningShapeCurveSetObj != null)
                                            {
                                                try
                                                {
                                                    // Outlines are placed at component position plus
                                                    // shape offset, under the given prefix plus
                                                    // "_CUTOUT" for Remove_Material extrusions.
                                                    this.UDTExtrusionToCurveSet(extrusion, ref strat.ShapeElementObj.DefiningShapeCurveSetObj,
                                                        units, angUnits, udtComp.Xpos + udtComp.Shape.Xpos, udtComp.Ypos + udtComp.Shape.Ypos, prefix + isCutOut, false, true, udtComp.Name, true);
                                                    // The first pad with a given size key records the
                                                    // stratum's defining shape id; later pads of the
                                                    // same size pick it up as shapeId.
                                                    if ((udtComp.GetType() == typeof(uddt.clsPad)) && !padLookUp.ContainsKey(key))
                                                    { padLookUp.Add(key, strat.ShapeElementObj.DefiningShape); }
                                                }
                                                catch (System.Exception e)
                                                {
                                                    // The exception is shown in a message box and
                                                    // processing continues with the next extrusion.
                                                    MessageBox.Show(e.ToString());
                                                }
                                            }
                                            else
                                            {
                                                // A shape element without a curve set adopts the
                                                // shared shape id and resolves it against this
                                                // body's curve sets.
                                                strat.ShapeElementObj.DefiningShape = shapeId;
                                                strat.ShapeElementObj.GetDefiningShapeCurveSet(this.CurveSet2ds());
                                            }
                                        }

                                        // The transformation passes whether the extrusion's lower
                                        // layer is non-zero. Its offset is the component and shape
                                        // position plus the start point of segment 0 of extrusion
                                        // 0, converted from metric to the target units, with
                                        // rotation 0 degrees.
                                        if (strat.ShapeElementObj != null)
                                        strat.ShapeElementObj.ShapeDescriptionTransformation = new EDMDTransformation(
                                                        (extrusion.zMinLayer != 0),
                                                        ConvertUnits(udtComp.Xpos + udtComp.Shape.Xpos + udtComp.Shape.Extrusions[0].LineSegments[0].x1, UnitsEnum.Metric, units),
                                                        ConvertUnits(udtComp.Ypos + udtComp.Shape.Ypos + udtComp.Shape.Extrusions[0].LineSegments[0].y1, UnitsEnum.Metric, units),
                                                        0.0, AngularUnitsEnum.Degs);
                                    }

                                    if (!added)
                                    {
                                        procCount++;
                                    }
                                }
                            }
                        }
                        else
                        { procCount++; }
                    }
                }
            }
        }

        /// <summary>
        /// Writes each extrusion of every unfiltered trace into the shape element of the stratum on
        /// its lower layer, under "TRACE_" ids at the trace position. Unlike pads there is no
        /// dielectric check, no shape sharing and no per-stratum guard, so AddShapeElement runs for
        /// every extrusion that finds a stratum.
        /// </summary>
        public void FromUDTTraces(uddt.clsTrace[] udtTraces, EDMDItem brdAssemblyItem, UnitsEnum units, 
            AngularUnitsEnum angUnits, bool baseline, string scope, EDMDSchemaVersion version, ref EDMDChanges changes)
        {
            EDMDStratum strat = null;

            if (udtTraces != null)
            {
                foreach (uddt.clsTrace trace in udtTraces)
                {
                    if (!trace.IsFilteredOut())
                    {
                        if (trace.Shape.Extrusions != null)
                        {
                            foreach (uddt.clsExtrusion extrusion in trace.Shape.Extrusions)
                            {
                                strat = this.GetStratumFromLayerNo(extrusion.zMinLayer);

                                // add shape element to the strat if needed
                                if (strat != null)
                                {
                                    strat.AddShapeElement(this, units, trace);
                                }

                                // If this stratum's defining shape is empty then exctract its points from the UDT.
                                if (strat != null && strat.ShapeElementObj != null)
                                {
                                    if (strat.ShapeElementObj.DefiningShapeCurveSetObj != null)
                                    {
                                        this.UDTExtrusionToCurveSet(extrusion, ref strat.ShapeElementObj.DefiningShapeCurveSetObj,
                                            units, angUnits, trace.Xpos, trace.Ypos, "TRACE_", false, false, trace.Name);
                                    }
                                }

                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Linear search of StratumTechnology by id, returning null when there is none; Merge calls
        /// it on the incoming body.
        /// </summary>
        private EDMDStratumTechnology GetStratumTech(string id)
        {
            if (this.StratumTechnology != null)
            {
                foreach (EDMDStratumTechnology tech in this.StratumTechnology)
                {
                    if(tech.id == id)
                    { return tech;}
                }
            }
            return null;
        }

        /// <summary>
        /// Acts only on a component at position (0,0). It takes the point of the first extrusion
        /// made of a single Dot segment as the centre, sets Xpos and Ypos to it and moves every
        /// segment by minus that point. For example, a dot at (12,8) and a line (10,8)-(14,8)
        /// become (0,0) and (-2,0)-(2,0), with Xpos 12 and Ypos 8. Components elsewhere, or with no
        /// such dot, are left unchanged.
        /// </summary>
        private void SetXYPosAndZeroCentre(uddt.clsBaseComponent comp)
        {
            double posx = 0;
            double posy = 0;
            bool foundCentre = false;

            if (comp == null)
                return;

            if (comp.Xpos == 0 && comp.Ypos == 0)
            {
                if (comp.Shape == null || comp.Shape.Extrusions == null)
                { return; }

                foreach (uddt.clsExtrusion ex in comp.Shape.Extrusions)
                {
                    if (ex.nLineSegments == 1 && ex.LineSegments[0].segType == uddt.clsLineSegment.enumsegType.Dot)
                    {
                        posx = ex.LineSegments[0].x1;
                        posy = ex.LineSegments[0].y1;
                        foundCentre = true;
                        break;
                    }
                }
                if (foundCentre)
                {
                    comp.Xpos = posx;
                    comp.Ypos = posy;
                    // need to move to the new centre

                    foreach (uddt.clsExtrusion ex in comp.Shape.Extrusions)
                    {
                        if (ex.LineSegments != null)
                        {
                            foreach (uddt.clsLineSegment seg in ex.LineSegments)
                            {
                                seg.x1 = seg.x1 - posx;
                                seg.y1 = seg.y1 - posy;
                                // A Dot segment uses only its first point, so only x1 and y1 are
                                // moved for it.
                                if (seg.segType != uddt.clsLineSegment.enumsegType.Dot)
                                {
                                    seg.x2 = seg.x2 - posx;
                                    seg.y2 = seg.y2 - posy;
                                }
                            }
                        }
                    }
                }
            }
        }
    }
}
