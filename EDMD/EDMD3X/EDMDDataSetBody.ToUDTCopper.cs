/*
 * Converts copper data from the EDMD data set into the cwUDTDEF model. Traces and filled areas
 * come from single items on design-layer or functional strata, vias from via and filled-via
 * inter-stratum features, and pads from assembly items whose user properties mention a pad. Each
 * converter follows ids through the data set's collections (Items, Stratums, ShapeElements,
 * CurveSet2ds, InterStratumFeatures), maps a curve set's lower and upper bounds onto indices in
 * udtObj.Layers, builds an extrusion from the composite curves, and attaches the result to the
 * first board and its layers. Via conversion ends in AddViaToTraces, which only sees traces
 * already listed on the layers, and DefineNewPAD skips a pad that coincides with a hole already on
 * the board. A private routine restacks the strata bottom to top by rewriting their bounds.
 */
namespace EDMD3X {
    using System.Xml.Serialization;

    public partial class EDMDDataSetBody : EDMDBase {

        /// <summary>
        /// Links the via to each trace on the via's top and bottom layers whose geometry touches
        /// the via position. The two layers are read from extrusion 0's zMaxLayer and zMinLayer,
        /// used as indices into layers. When both indices give the same layer it is collected once,
        /// so that layer's traces are scanned only once. Nothing happens when via or layers is null
        /// or the via has no extrusions.
        /// </summary>
        public void AddViaToTraces(cwUDTDEF.clsLayer[] layers, cwUDTDEF.clsVia via) {
            cwUDTDEF.clsLayer[] lyrs = null;
            cwUDTDEF.clsLayer topLyr = null;
            cwUDTDEF.clsLayer bottomLyr = null;
            cwUDTDEF.clsLineSegment ln1 = null;
            cwUDTDEF.clsLineSegment ln2 = null;
            if ((via != null) && (layers != null))
                if (via.Shape.Extrusions != null) {
                    // Only extrusion 0 decides the layers; any further extrusions that ToUDTVias
                    // adds for later curves are not consulted here.
                    topLyr = layers[via.Shape.Extrusions[0].zMaxLayer];
                    bottomLyr = layers[via.Shape.Extrusions[0].zMinLayer];
                    // lyrs is assigned only through AddItem, so it stays null unless the via had
                    // extrusions, which the check below relies on.
                    EDMD.Common.AddItem(ref lyrs, topLyr);
                    if (topLyr != bottomLyr)
                        EDMD.Common.AddItem(ref lyrs, bottomLyr);
                }
            // When no layer was collected the method ends without touching any trace.
            if (lyrs != null) {
                foreach (cwUDTDEF.clsLayer lyr in lyrs) {
                    if (lyr.Traces != null)
                        foreach (cwUDTDEF.clsTrace trc in lyr.Traces) {
                            // check if via is on trace
                            if (trc.Shape.Extrusions != null)
                                if (trc.Shape.Extrusions[0].nLineSegments > 0) {
                                    // The option picks the matching rule. When it is set, every
                                    // segment end point is tested against a tolerance. Otherwise
                                    // only the start of the first segment and the end of the last
                                    // segment are compared after rounding.
                                    if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project) {
                                        // delta is an absolute tolerance on each axis separately;
                                        // a via at (1.000, 2.000) matches a segment end at (1.005,
                                        // 1.996) because both differences are below 0.01.
                                        double delta = 0.01; //cm
                                        // Both the start and the end of every segment are tested,
                                        // so a via sitting at an interior bend of the trace also
                                        // matches.
                                        for (int i = 0; i < trc.Shape.Extrusions[0].nLineSegments; i++) {
                                            if ((global::System.Math.Abs(trc.Shape.Extrusions[0].LineSegments[i].x1 - via.Xpos) < delta) && (global::System.Math.Abs(trc.Shape.Extrusions[0].LineSegments[i].y1 - via.Ypos) < delta)) {
                                                trc.AddVia(via, false);
                                                // break ends the segment scan at the first match, so
                                                // the via is added to this trace once; the outer
                                                // loop then goes on to the next trace.
                                                break;
                                            }
                                            if ((global::System.Math.Abs(trc.Shape.Extrusions[0].LineSegments[i].x2 - via.Xpos) < delta) && (global::System.Math.Abs((trc.Shape.Extrusions[0].LineSegments[i].y2 - via.Ypos)) < delta)) {
                                                trc.AddVia(via, false);
                                                break;
                                            }
                                        }
                                    } else {
                                        // For a trace with a single segment, ln1 and ln2 are the
                                        // same segment.
                                        ln1 = trc.Shape.Extrusions[0].LineSegments[0];
                                        ln2 = trc.Shape.Extrusions[0].LineSegments[trc.Shape.Extrusions[0].nLineSegments - 1];
                                        // Both sides are rounded to four decimals and then
                                        // compared exactly, so 1.00004 matches 1.0 (it rounds to
                                        // 1.0) but 1.00006 does not (it rounds to 1.0001).
                                        if ((global::System.Math.Round(ln1.x1, 4) == global::System.Math.Round(via.Xpos, 4)) && (global::System.Math.Round(ln1.y1, 4) == global::System.Math.Round(via.Ypos, 4))) {
                                            trc.AddVia(via, false);
                                            // This moves on to the next trace, so the remaining
                                            // traces on this layer are still checked.
                                            continue;
                                        }
                                        // Only the end point (x2, y2) of the last segment is
                                        // compared; for a single-segment trace that is the end
                                        // of its only segment.
                                        if ((global::System.Math.Round(ln2.x2, 4) == global::System.Math.Round(via.Xpos, 4)) && (global::System.Math.Round(ln2.y2, 4) == global::System.Math.Round(via.Ypos, 4))) {
                                            trc.AddVia(via, false);
                                            continue;
                                        }
                                    }
                                }
                        }
                }
            }
        }

        /// <summary>
        /// Creates one via on the first board for each Via or FilledVia inter-stratum feature whose
        /// shape element has a defining curve set with composite curves. Each composite curve
        /// becomes its own extrusion, spanning the layer numbers of the feature's two strata, with
        /// Stratum[0] as the bottom and Stratum[1] as the top. The via is then positioned by
        /// SetXYPosAndZeroCentre and linked to matching traces.
        /// </summary>
        public void ToUDTVias(cwUDTDEF.clsUDTDEF udtObj) {
            EDMDCurveSet2d curveSet = null;
            EDMDCompositeCurve[] lsCompositeCurves = null;
            EDMDStratum f1 = null;
            EDMDStratum f2 = null;
            cwUDTDEF.clsVia via = null;
            cwUDTDEF.clsExtrusion ext = null;
            // Marks the first extrusion of the current via; it is reset for every feature at the
            // top of the loop.
            bool FirstVia = true;
            if ((InterStratumFeatures() != null))
                foreach (EDMDInterStratumFeature ItemObj in InterStratumFeatures()) {
                    FirstVia = true;
                    if ((ItemObj.InterStratumFeatureType == StringEnum.GetStringValue(EDMDInterStratumFeature.EDMDInterStratumFeatureTypeEnum.Via) || (ItemObj.InterStratumFeatureType == StringEnum.GetStringValue(EDMDInterStratumFeature.EDMDInterStratumFeatureTypeEnum.FilledVia)))) {
                        // GetShapeById maps the feature's shape element id to its element, which
                        // then selects its defining curve set from all CurveSet2ds.
                        curveSet = GetShapeById(ItemObj.ShapeElement).GetDefiningShapeCurveSet(CurveSet2ds());
                        if ((curveSet != null)) {
                            // Stratum needs at least two entries: the first sets zMinLayer and the
                            // second zMaxLayer below.
                            f1 = GetStratum(ItemObj.Stratum[0]);
                            f2 = GetStratum(ItemObj.Stratum[1]);
                            lsCompositeCurves = GetCompositeCurves(curveSet);
                            if ((lsCompositeCurves != null)) {
                                // Every via is placed on Boards[0], whatever board count the model
                                // has.
                                via = udtObj.Boards[0].AddVia();
                                foreach (EDMDCompositeCurve CompositeCurve in lsCompositeCurves) {
                                    ext = via.Shape.AddExtrusion();
                                    ShapeFromCompositeCurve(CompositeCurve, ext);
                                    ext.zMaxDef = cwUDTDEF.clsExtrusion.enmZdefinition.Z_DEFINITION_LAYER;
                                    ext.zMinDef = cwUDTDEF.clsExtrusion.enmZdefinition.Z_DEFINITION_NEXT_LAYER;
                                    ext.zMaxLayer = f2.GetLayerNo();
                                    ext.zMinLayer = f1.GetLayerNo();
                                    // The first extrusion need to remain the same. 
                                    // add new extrusion type for later vias
                                    if ((FirstVia == false)) {
                                        ext.ExtrudeType = cwUDTDEF.clsExtrusion.enmExtrudeType.EXTRUDE_DRC_ONLY;
                                    }
                                    // Cleared after the first pass, so only extrusion 0 keeps its
                                    // default ExtrudeType; with three composite curves, extrusions
                                    // 1 and 2 become DRC-only.
                                    FirstVia = false;
                                }
                                via.OnTop = true;
                                via.Shape.OnTop = true;
                                // AddViaToTraces compares via.Xpos and via.Ypos with trace points,
                                // so the position is settled here before that call.
                                SetXYPosAndZeroCentre(via);
                                AddViaToTraces(udtObj.Layers, via);
                            }
                        }
                    }
                }
        }

        /// <summary>
        /// Builds one trace on the first board for each single item whose description contains
        /// "copper" (any case) and whose Shape names a DesignLayerStratum. The lookup runs item,
        /// then stratum, then the stratum's first shape element, then that element's defining curve
        /// set, and the breaks stop each step at its first match. The curve set's bounds select the
        /// bottom and top layer indices, and the trace is added to the bottom layer and, if
        /// different, the top layer.
        /// </summary>
        public void ToUDTTraces(cwUDTDEF.clsUDTDEF udtObj) {
            // Declared outside the item loop, so when a bound finds no layer the index from the
            // previous trace is kept, or 0 for the first trace.
            int zMinLayer = 0;
            int zMaxLayer = 0;
            foreach (EDMDItem ItemObj in Items()) {
                // A null description becomes empty so the Contains test below does not need a null
                // check.
                string descr = "";
                if ((ItemObj.Description != null))
                    descr = ItemObj.Description;
                if ((ItemObj.ItemType == "single") && (descr.ToLower().Contains("copper")))
                    foreach (EDMDStratum StratumObj in Stratums()) {
                        if ((StratumObj.id == ItemObj.Shape) && (StratumObj.StratumType == "DesignLayerStratum")) {
                            foreach (EDMDShapeElement shapeElementObj in ShapeElements()) {
                                if ((StratumObj.ShapeElement[0] == shapeElementObj.id)) {
                                    foreach (EDMDCurveSet2d cs2dObj in CurveSet2ds()) {
                                        if ((cs2dObj.id == shapeElementObj.DefiningShape)) {
                                            // Layer bounds match when they differ by less than
                                            // 0.01; a curve-set lower bound of 0.1535 matches a
                                            // layer whose lowerBound is 0.16, since the difference
                                            // is 0.0065.
                                            double delta = 0.01;
                                            // find layers by matching lower / upper bound details
                                            double demlower = double.Parse(cs2dObj.LowerBound.Value);
                                            double demupper = double.Parse(cs2dObj.UpperBound.Value);
                                            // The lowest-index layer whose lowerBound matches
                                            // wins. The upper bound is matched separately, so one
                                            // trace can span several layers.
                                            for (int n = 0; n < udtObj.Layers.Length; n++) {
                                                if (global::System.Math.Abs(udtObj.Layers[n].lowerBound - demlower) < delta) {
                                                    zMinLayer = n;
                                                    break;
                                                }
                                            }
                                            for (int n = 0; n < udtObj.Layers.Length; n++) {
                                                if (global::System.Math.Abs(udtObj.Layers[n].upperBound - demupper) < delta) {
                                                    zMaxLayer = n;
                                                    break;
                                                }
                                            }
                                            EDMDCompositeCurve[] compositeCurves = GetCompositeCurves(cs2dObj);
                                            if ((compositeCurves != null)) {
                                                // A trace is only created when the curve set yields
                                                // composite curves; otherwise the item is passed
                                                // over.
                                                cwUDTDEF.clsTrace trc = udtObj.Boards[0].AddTrace();
                                                trc.Name = shapeElementObj.Description;
                                                trc.OnTop = true;
                                                trc.Shape.OnTop = true;
                                                cwUDTDEF.clsExtrusion ext = trc.Shape.AddExtrusion();
                                                // padXForm is always null here, whereas DefineNewPAD
                                                // passes a real transformation to the same shape
                                                // routine.
                                                EDMDTransformation padXForm = null;
                                                ShapeFromCompositeCurves_New(compositeCurves, ext, padXForm);
                                                ext.zMaxLayer = zMaxLayer;
                                                ext.zMinLayer = zMinLayer;
                                                ext.LineWidth = 0.01;
                                                // zMin and zMax take the matched layers' bounds
                                                // rather than the parsed curve-set bounds, so the
                                                // extrusion snaps to the layers.
                                                ext.zMin = udtObj.Layers[zMinLayer].lowerBound;
                                                ext.zMax = udtObj.Layers[zMaxLayer].upperBound;
                                                ext.zMaxDef = cwUDTDEF.clsExtrusion.enmZdefinition.Z_DEFINITION_LAYER;
                                                ext.zMinDef = cwUDTDEF.clsExtrusion.enmZdefinition.Z_DEFINITION_NEXT_LAYER;
                                                udtObj.Layers[zMinLayer].AddExistingTrace(trc);
                                                // A single-layer trace is added to one layer only,
                                                // so that layer does not list it twice.
                                                if (zMinLayer != zMaxLayer) {
                                                    udtObj.Layers[zMaxLayer].AddExistingTrace(trc);
                                                }
                                            }
                                            // These breaks stop at the first curve set, shape
                                            // element and stratum that match, so later entries
                                            // with the same id are ignored.
                                            break;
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

        /// <summary>
        /// Follows the same chain as ToUDTTraces, but for single items whose description contains
        /// "conductive shape", reached through FunctionalItemShape5 entries whose type contains
        /// "condshape". Each match yields a clsFilledArea with one instance and one extrusion,
        /// registered on the first board and on its bottom and top layers.
        /// </summary>
        public void ToUDTFilledAreas(cwUDTDEF.clsUDTDEF udtObj) {
            int zMinLayer = 0;
            int zMaxLayer = 0;
            foreach (EDMDItem ItemObj in Items()) {
                string descr = "";
                if ((ItemObj.Description != null))
                    descr = ItemObj.Description;
                if ((ItemObj.ItemType == "single") && (descr.ToLower().Contains("conductive shape")))
                    for (int i = 0; i < this.FunctionalItemShape5.Length; ++i) {
                        if ((this.FunctionalItemShape5[i].id == ItemObj.Shape)) {
                            // The type test is a case-insensitive substring match, so "CondShape"
                            // also passes.
                            if (this.FunctionalItemShape5[i].FunctionalItemShapeType.ToLower().Contains("condshape"))
                                foreach (EDMDShapeElement shapeElementObj in ShapeElements()) {
                                    // A functional item shape carries a single ShapeElement id,
                                    // compared directly, where a stratum's is taken from
                                    // ShapeElement[0].
                                    if ((FunctionalItemShape5[i].ShapeElement == shapeElementObj.id)) {
                                        foreach (EDMDCurveSet2d cs2dObj in CurveSet2ds()) {
                                            if ((cs2dObj.id == shapeElementObj.DefiningShape)) {
                                                double delta = 0.01;
                                                // find layers by matching lower / upper bound details
                                                double demlower = double.Parse(cs2dObj.LowerBound.Value);
                                                double demupper = double.Parse(cs2dObj.UpperBound.Value);
                                                for (int n = 0; n < udtObj.Layers.Length; n++) {
                                                    if (global::System.Math.Abs(udtObj.Layers[n].lowerBound - demlower) < delta) {
                                                        zMinLayer = n;
                                                        break;
                                                    }
                                                }
                                                for (int n = 0; n < udtObj.Layers.Length; n++) {
                                                    if (global::System.Math.Abs(udtObj.Layers[n].upperBound - demupper) < delta) {
                                                        zMaxLayer = n;
                                                        break;
                                                    }
                                                }
                                                EDMDCompositeCurve[] compositeCurves = GetCompositeCurves(cs2dObj);
                                                if ((compositeCurves != null)) {
                                                    // The filled area is constructed here and then
                                                    // handed to the board, whereas traces and vias are
                                                    // created by the board itself.
                                                    cwUDTDEF.clsFilledArea filledArea = new cwUDTDEF.clsFilledArea();
                                                    filledArea.AddInstance();
                                                    filledArea.Name = shapeElementObj.Description;
                                                    filledArea.OnTop = true;
                                                    filledArea.Shape.OnTop = true;
                                                    cwUDTDEF.clsExtrusion ext = filledArea.Shape.AddExtrusion();
                                                    EDMDTransformation padXForm = null;
                                                    ShapeFromCompositeCurves_New(compositeCurves, ext, padXForm);
                                                    ext.zMaxLayer = zMaxLayer;
                                                    ext.zMinLayer = zMinLayer;
                                                    ext.LineWidth = 0.01;
                                                    ext.zMin = udtObj.Layers[zMinLayer].lowerBound;
                                                    ext.zMax = udtObj.Layers[zMaxLayer].upperBound;
                                                    ext.zMaxDef = cwUDTDEF.clsExtrusion.enmZdefinition.Z_DEFINITION_LAYER;
                                                    ext.zMinDef = cwUDTDEF.clsExtrusion.enmZdefinition.Z_DEFINITION_NEXT_LAYER;
                                                    // Every filled area goes on the first board. It is
                                                    // added to its bottom layer, and also to its top
                                                    // layer when they differ.
                                                    udtObj.Boards[0].AddExistingFilledArea(ref filledArea);
                                                    udtObj.Layers[zMinLayer].AddExistingFilledArea(filledArea);
                                                    if (zMinLayer != zMaxLayer) {
                                                        udtObj.Layers[zMaxLayer].AddExistingFilledArea(filledArea);
                                                    }
                                                }
                                                break;
                                            }
                                        }
                                        break;
                                    }
                                }
                            // The search ends at the first FunctionalItemShape5 entry with the
                            // item's id, whether or not its type contained "condshape".
                            break;
                        }
                    }
            }
        }

        /// <summary>
        /// Finds assembly items with an instance and user properties where a property's key name or
        /// value contains "pad", then looks up the single item that the instance points to. If that
        /// item's description also contains "pad", a pad is built through DefineNewPAD. The curve
        /// set is sought first through a stratum whose id equals the item's Shape, using the shape
        /// element's own transformation and an empty name. If no such stratum exists, an
        /// inter-stratum feature with that id is used instead, with the assembly instance's
        /// transformation and the item's identifier number as the pad name.
        /// </summary>
        public void ToUDTPADS(cwUDTDEF.clsUDTDEF udtObj) {
            foreach (EDMDItem ItemObj in Items()) {
                if ((ItemObj.ItemType == "assembly") && (ItemObj.ItemInstance != null) && (ItemObj.ItemInstance.UserProperty != null)) {
                    foreach (EDMDUserProperty UserAttributeObj in ItemObj.ItemInstance.UserProperty) {
                        string szAttr = UserAttributeObj.Key.ObjectName;
                        string szValue = UserAttributeObj.GetValue();
                        // Only the first property that mentions "pad" is processed; the break at
                        // the end of this block leaves the property loop after it.
                        if ((szAttr.ToLower().Contains("pad")) || (szValue.ToLower().Contains("pad"))) {
                            foreach (EDMDItem ItemObj2 in Items())
                                if ((ItemObj2.ItemType == "single") && (ItemObj2.id == ItemObj.ItemInstance.Item)) {
                                    if ((ItemObj2.Description != null) && (ItemObj2.Description.ToLower().Contains("pad"))) {
                                        // Set on any stratum id match, even when no shape element
                                        // or curve set follows, and then the inter-stratum
                                        // fallback below is skipped.
                                        bool foundInStratum = false;
                                        foreach (EDMDStratum StratumObj in Stratums()) {
                                            if (StratumObj.id == ItemObj2.Shape) {
                                                foundInStratum = true;
                                                foreach (EDMDShapeElement shapeElementObj in ShapeElements()) {
                                                    if ((shapeElementObj.id == StratumObj.ShapeElement[0])) {
                                                        foreach (EDMDCurveSet2d cs2dObj in CurveSet2ds()) {
                                                            if ((shapeElementObj.DefiningShape == cs2dObj.id)) {
                                                                // An empty name makes DefineNewPAD take the name
                                                                // from the shape element's description.
                                                                DefineNewPAD(udtObj, cs2dObj, shapeElementObj, shapeElementObj.ShapeDescriptionTransformation, "");
                                                                break;
                                                            }
                                                        }
                                                        break;
                                                    }
                                                }
                                                break;
                                            }
                                        }
                                        if (foundInStratum) {
                                            break;
                                        }
                                        // new to fine backup for OUX files output from StackupCalculator
                                        foreach (EDMDInterStratumFeature isfObj in InterStratumFeatures()) {
                                            if (isfObj.id == ItemObj2.Shape) {
                                                foreach (EDMDShapeElement shapeElementObj in ShapeElements()) {
                                                    if (shapeElementObj.id == isfObj.ShapeElement) {
                                                        foreach (EDMDCurveSet2d cs2dObj in CurveSet2ds()) {
                                                            if (shapeElementObj.DefiningShape == cs2dObj.id) {
                                                                // When CurveSet2d5 is null, no pad is made from the
                                                                // inter-stratum feature.
                                                                if (this.CurveSet2d5 == null) {
                                                                    break;
                                                                }
                                                                // The curve set found through CurveSet2ds() must
                                                                // also appear in CurveSet2d5 by id before a pad is
                                                                // defined.
                                                                foreach (EDMDCurveSet2d cs2dObjOrig in this.CurveSet2d5) {
                                                                    if (cs2dObjOrig.id == cs2dObj.id) {
                                                                        DefineNewPAD(udtObj, cs2dObj, shapeElementObj, ItemObj.ItemInstance.Transformation, ItemObj2.Identifier.Number);
                                                                        break;
                                                                    }
                                                                }
                                                                break;
                                                            }
                                                        }
                                                        break;
                                                    }
                                                }
                                                break;
                                            }
                                        }
                                    }
                                    // Only the first single item whose id equals the instance's
                                    // Item is handled, whether or not a pad resulted.
                                    break;
                                }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Adds a pad to the first board from a curve set and a placement, unless a hole already
        /// sits at the same place with the same segment count. The name comes from padName or, when
        /// that is empty, the shape element's description, trimmed after the last "=" or after
        /// "PIN_NUMBER". Layers are matched on the curve-set bounds with a 0.0001 tolerance. The
        /// pad is added to the bottom layer and, when one was found and it differs, the top layer,
        /// and its extrusion takes zMin from the bottom layer.
        /// </summary>
        public void DefineNewPAD(cwUDTDEF.clsUDTDEF udtObj, EDMDCurveSet2d objCurveSet, EDMDShapeElement objShapeElement, EDMDTransformation padXForm, string padName) {
            cwUDTDEF.clsPad pad = null;
            // define (set) the x-sectional shape of the pad...
            cwUDTDEF.clsExtrusion padShapeExt = new cwUDTDEF.clsExtrusion();
            EDMDCompositeCurve[] compositeCurves = GetCompositeCurves(objCurveSet);
            if ((compositeCurves != null)) {
                ShapeFromCompositeCurves_New(compositeCurves, padShapeExt, padXForm);
            }
            // A tighter tolerance than the 0.01 used for traces and vias; it serves both the hole
            // position test and the layer-bound matching below.
            double delta = 0.0001;
            // u and v are the transformation's translation, the point at which the pad is compared
            // with existing holes.
            double u = double.Parse(padXForm.dx.Value);
            double v = double.Parse(padXForm.dy.Value);
            if ((udtObj.Boards[0].nNonPlatedHoles > 0)) {
                foreach (cwUDTDEF.clsHole hol in udtObj.Boards[0].NonPlatedHoles) {
                    // A hole matches only if its first extrusion has the same segment count and
                    // its position is within 0.0001 of (u, v) on both axes; a four-segment pad at
                    // (2.5, 3.0) is dropped when a four-segment hole sits at (2.50005, 3.0).
                    if ((padShapeExt.nLineSegments == hol.Shape.Extrusions[0].nLineSegments) && (global::System.Math.Abs(u - hol.Xpos) < delta) && (global::System.Math.Abs(v - hol.Ypos) < delta)) {
                        // Returning here creates no pad, so neither the board nor any layer is
                        // changed.
                        return;
                    }
                }
            }
            if ((udtObj.Boards[0].nPlatedHoles > 0)) {
                foreach (cwUDTDEF.clsHole hol in udtObj.Boards[0].PlatedHoles) {
                    if ((padShapeExt.nLineSegments == hol.Shape.Extrusions[0].nLineSegments) && (global::System.Math.Abs(u - hol.Xpos) < delta) && (global::System.Math.Abs(v - hol.Ypos) < delta)) {
                        return;
                    }
                }
            }
            pad = udtObj.Boards[0].AddPad();
            // need to get data out of description part of ShapeElement not parnet Item
            if ((padName.Length == 0)) {
                padName = objShapeElement.Description;
            }
            // "PIN=A1" gives "A1", taken after the last "="; "XPIN_NUMBER12" gives "12", because
            // the ten characters of "PIN_NUMBER" are skipped; any other text is used whole.
            int eqIndex = padName.LastIndexOf("=");
            if (-1 != eqIndex) {
                pad.Name = padName.Substring(eqIndex + 1);
            } else {
                eqIndex = padName.IndexOf("PIN_NUMBER");
                if (-1 != eqIndex) {
                    pad.Name = padName.Substring(eqIndex + 10);
                } else {
                    pad.Name = padName;
                }
            }
            // AssPinID repeats the parsed name.
            pad.AssPinID = pad.Name;
            cwUDTDEF.clsExtrusion ext = pad.Shape.AddExtrusion();
            // The curves are fetched again for the pad's own extrusion, which is shaped with the
            // same transformation as the test extrusion.
            compositeCurves = GetCompositeCurves(objCurveSet);
            if ((compositeCurves != null)) {
                ShapeFromCompositeCurves_New(compositeCurves, ext, padXForm);
            }
            // -1 marks "no matching layer"; unlike the trace and via converters, no index is
            // carried over from an earlier call.
            int zMinLayer = -1;
            int zMaxLayer = -1;
            double demlower = double.Parse(objCurveSet.LowerBound.Value);
            double demupper = double.Parse(objCurveSet.UpperBound.Value);
            for (int n = 0; n < udtObj.Layers.Length; n++) {
                if (global::System.Math.Abs(udtObj.Layers[n].lowerBound - demlower) < delta) {
                    zMinLayer = n;
                    break;
                }
            }
            for (int n = 0; n < udtObj.Layers.Length; n++) {
                if (global::System.Math.Abs(udtObj.Layers[n].upperBound - demupper) < delta) {
                    zMaxLayer = n;
                    break;
                }
            }
            udtObj.Layers[zMinLayer].AddExistingPad(pad);
            // The top layer is added only when one was found and it differs from the bottom, so a
            // pad confined to one layer is listed once.
            if ((zMinLayer != zMaxLayer) && (-1 != zMaxLayer)) {
                udtObj.Layers[zMaxLayer].AddExistingPad(pad);
            }
            ext.zMin = udtObj.Layers[zMinLayer].lowerBound;
            // With no top-layer match, zMax falls back to the parsed upper bound itself.
            if (-1 != zMaxLayer) {
                ext.zMax = udtObj.Layers[zMaxLayer].upperBound;
            } else {
                ext.zMax = demupper;
            }
            ext.zMaxDef = cwUDTDEF.clsExtrusion.enmZdefinition.Z_DEFINITION_LAYER;
            // zMinDef is ASSIGNED here, whereas traces and filled areas use NEXT_LAYER; pads are
            // also the only objects in this code marked as not on top.
            ext.zMinDef = cwUDTDEF.clsExtrusion.enmZdefinition.Z_DEFINITION_ASSIGNED;
            ext.zMaxLayer = zMaxLayer;
            ext.zMinLayer = zMinLayer;
            pad.OnTop = false;
            pad.Shape.OnTop = false;
        }

        /// <summary>
        /// Builds vias much as ToUDTVias does, but with one extrusion made from all composite
        /// curves together, and with layers found by matching the curve-set bounds to layer bounds
        /// within 0.01 instead of reading the feature's strata. The via is named after the single
        /// item whose Shape equals the feature id. Its ID and its position come from the assembly
        /// item that instances that single item.
        /// </summary>
        public void ToUDTVias_New(cwUDTDEF.clsUDTDEF udtObj) {
            EDMDCurveSet2d curveSet = null;
            EDMDCompositeCurve[] lsCompositeCurves = null;
            // Carried across features as in ToUDTTraces: when a bound finds no layer, the previous
            // via's index stays.
            int zMinLayer = 0;
            int zMaxLayer = 0;
            cwUDTDEF.clsVia via = null;
            cwUDTDEF.clsExtrusion ext = null;
            if ((InterStratumFeatures() != null))
                foreach (EDMDInterStratumFeature ItemObj in InterStratumFeatures()) {
                    if ((ItemObj.InterStratumFeatureType == StringEnum.GetStringValue(EDMDInterStratumFeature.EDMDInterStratumFeatureTypeEnum.Via) || (ItemObj.InterStratumFeatureType == StringEnum.GetStringValue(EDMDInterStratumFeature.EDMDInterStratumFeatureTypeEnum.FilledVia)))) {
                        curveSet = GetShapeById(ItemObj.ShapeElement).GetDefiningShapeCurveSet(CurveSet2ds());
                        if ((curveSet != null)) {
                            double delta = 0.01;
                            // find layers by matching lower / upper bound details
                            double demlower = double.Parse(curveSet.LowerBound.Value);
                            double demupper = double.Parse(curveSet.UpperBound.Value);
                            for (int n = 0; n < udtObj.Layers.Length; n++) {
                                if (global::System.Math.Abs(udtObj.Layers[n].lowerBound - demlower) < delta) {
                                    zMinLayer = n;
                                    break;
                                }
                            }
                            for (int n = 0; n < udtObj.Layers.Length; n++) {
                                if (global::System.Math.Abs(udtObj.Layers[n].upperBound - demupper) < delta) {
                                    zMaxLayer = n;
                                    break;
                                }
                            }
                            lsCompositeCurves = GetCompositeCurves(curveSet);
                            if ((lsCompositeCurves != null)) {
                                via = udtObj.Boards[0].AddVia();
                                ext = via.Shape.AddExtrusion();
                                EDMDTransformation padXForm = null;
                                // The item lookup runs only while the new via's name is still
                                // empty.
                                if (via.Name == "") {
                                    foreach (EDMDItem ItemObj2 in Items()) {
                                        if (ItemObj2.ItemType == "single" && ItemObj2.Shape == ItemObj.id) {
                                            via.Name = ItemObj2.Identifier.Number;
                                            foreach (EDMDItem ItemObj3 in Items()) {
                                                if (ItemObj3.ItemType == "assembly" && ItemObj3.ItemInstance != null && ItemObj3.ItemInstance.Item == ItemObj2.id) {
                                                    via.ID = ItemObj3.Identifier.Number;
                                                    // padXForm stays null when no assembly instance
                                                    // refers to the item, and then Xpos and Ypos are not
                                                    // set from a transformation.
                                                    padXForm = ItemObj3.ItemInstance.Transformation;
                                                    break;
                                                }
                                            }
                                            break;
                                        }
                                    }
                                }
                                // null is passed, so padXForm affects only the position set below,
                                // not the outline.
                                ShapeFromCompositeCurves_New(lsCompositeCurves, ext, null);
                                ext.zMin = udtObj.Layers[zMinLayer].lowerBound;
                                ext.zMax = udtObj.Layers[zMaxLayer].upperBound;
                                if (padXForm != null) {
                                    via.Xpos = double.Parse(padXForm.dx.Value);
                                    via.Ypos = double.Parse(padXForm.dy.Value);
                                }
                                ext.zMaxDef = cwUDTDEF.clsExtrusion.enmZdefinition.Z_DEFINITION_LAYER;
                                // Uses ASSIGNED for zMinDef where ToUDTVias uses NEXT_LAYER, with
                                // zMin and zMax taken from the matched layers.
                                ext.zMinDef = cwUDTDEF.clsExtrusion.enmZdefinition.Z_DEFINITION_ASSIGNED;
                                ext.zMaxLayer = zMaxLayer;
                                ext.zMinLayer = zMinLayer;
                                via.OnTop = true;
                                via.Shape.OnTop = true;
                                // Runs after Xpos and Ypos may have been set from the
                                // transformation; AddViaToTraces then works with whatever position
                                // results.
                                SetXYPosAndZeroCentre(via);
                                AddViaToTraces(udtObj.Layers, via);
                            }
                        }
                    }
                }
        }


        /// <summary>
        /// Uses the same end-point test as AreCurvesConnected, except that when both curves carry a
        /// polyline the null and angle checks are skipped, so two polyline curves reach the point
        /// comparison even when neither has an angle.
        /// </summary>
        private bool AreCurvesConnected_New(EDMDCompositeCurve c1, EDMDCompositeCurve c2) {
            /*
                returns true if any end point on first curve matches either end 
                point of second curve  (e.g. connected curves)
            */
            bool booRes = false;
            // incoming polydyline chunks do not match mu7st match points of edges
            bool bNotAngle = true;
            // bNotAngle becomes false only when both curves exist and both have a polyLineObj.
            if (c1 != null && c2 != null) {
                if ((c1.polyLineObj != null) && (c2.polyLineObj != null))
                    bNotAngle = false;
            }
            if (bNotAngle) {
                if (c1 == null || c2 == null) {
                    return false;
                }
            }
            if (bNotAngle) {
                if ((c1.angleObj == null) && (c2.angleObj == null)) {
                    return false;
                }
            }
            /* c1 and c2 points must exist by definition of this udt class definition.
               may not actually be an internally defined 2-D curve geometry by virtue of the 
               fact that they stabd fo ruse in describing the upper and lower curvesof a stakup layer
           */
            if ((c1.circleCentreObj != null) || (c2.circleCentreObj != null)) {
                // A curve with a circle centre is never reported as connected.
                return false;
            }
            // GetPoints resolves each curve's points from the shared CartesianPoints list.
            EDMDCartesianPoint[] items1 = c1.GetPoints(CartesianPoints());
            EDMDCartesianPoint[] items2 = c2.GetPoints(CartesianPoints());
            // check all points are available
            if (items1 == null || items2 == null) {
                return (false);
            }
            // Only the first and last point of each curve take part, picked by reference equality
            // with items[0] and the last entry. Coordinates are compared with exact ==, with no
            // tolerance; curve A ending at (5, 0) and curve B starting at (5, 0) give true.
            foreach (EDMDCartesianPoint currentCP1 in items1) {
                if (currentCP1 == items1[0] || currentCP1 == items1[items1.Length - 1]) {
                    foreach (EDMDCartesianPoint currentCP2 in items2) {
                        if (currentCP2 == items2[0] || currentCP2 == items2[items2.Length - 1]) {
                            if ((currentCP1.X.Value == currentCP2.X.Value) && (currentCP1.Y.Value == currentCP2.Y.Value)) {
                                return (true);
                            }
                        }
                    }
                }
            }
            // Reaching here means no pair of end points matched, and false is returned.
            return booRes;
        }

        /// <summary>
        /// Returns true when an end point of c1 equals an end point of c2. Before any points are
        /// read, it returns false for a null curve, for a pair where neither curve has an angle,
        /// and for any curve with a circle centre.
        /// </summary>
        private bool AreCurvesConnected(EDMDCompositeCurve c1, EDMDCompositeCurve c2) {
            /*
                returns true if any end point on first curve matches either end 
                point of second curve  (e.g. connected curves)
            */
            bool booRes = false;
            if (c1 == null || c2 == null) {
                return false;
            }
            if ((c1.angleObj == null) && (c2.angleObj == null)) {
                return false;
            }
            /* c1 and c2 points must exist by definition of this udt class definition.
               may not actually be an internally defined 2-D curve geometry by virtue of the 
               fact that they stabd fo ruse in describing the upper and lower curvesof a stakup layer
           */
            if ((c1.circleCentreObj != null) || (c2.circleCentreObj != null)) {
                return false;
            }
            // Both point lists must resolve, or the curves count as not connected.
            EDMDCartesianPoint[] items1 = c1.GetPoints(CartesianPoints());
            EDMDCartesianPoint[] items2 = c2.GetPoints(CartesianPoints());
            // check all points are available
            if (items1 == null || items2 == null) {
                return (false);
            }
            foreach (EDMDCartesianPoint currentCP1 in items1) {
                if (currentCP1 == items1[0] || currentCP1 == items1[items1.Length - 1]) {
                    foreach (EDMDCartesianPoint currentCP2 in items2) {
                        if (currentCP2 == items2[0] || currentCP2 == items2[items2.Length - 1]) {
                            if ((currentCP1.X.Value == currentCP2.X.Value) && (currentCP1.Y.Value == currentCP2.Y.Value)) {
                                return (true);
                            }
                        }
                    }
                }
            }
            return booRes;
        }

        /// <summary>
        /// Reorders the strata from bottom to top and rewrites their bounds so they stack one above
        /// another. Bottom-surface strata come first, then the dielectrics, then the rest.
        /// Stratum5 and mStratums are both replaced.
        /// </summary>
        private void OrderAndMergeStratums() {
            // divide into diels and non diels
            EDMDStratum[] dieStratums = null;
            EDMDStratum[] otherStratums = null;
            EDMDStratum[] finalStratums = null;
            // ordered serves for both sorts and is cleared between them.
            System.Collections.ArrayList ordered = new System.Collections.ArrayList();
            EDMDStratum currentStratum = null;
            EDMDStratum currentStratum2 = null;
            double CurrentLowerBound = 0.0;
            double CurrentUpperBound = 0.0;
            double lastUpperBound = 0.0;
            double nextBoardHeight = 0.0;
            // Strata are split by IsDielectric; the order inside each group is settled below.
            foreach (EDMDStratum sObj in Stratums()) {
                if (sObj.IsDielectric() == true) {
                    EDMD.Common.AddItem(ref dieStratums, sObj);
                } else {
                    EDMD.Common.AddItem(ref otherStratums, sObj);
                }
            }
            // step1 order into bottom->top layers
            if (dieStratums != null) {
                // Each pass picks the not-yet-placed stratum with the lowest lower bound. The
                // running value is reset at the start of every pass.
                while (ordered.Count < dieStratums.Length) {
                    currentStratum = null;
                    CurrentLowerBound = double.MaxValue;
                    foreach (EDMDStratum sObj in dieStratums) {
                        if (!ordered.Contains(sObj)) {
                            // Because of <=, the last of several equal lower bounds wins each
                            // pass; bounds 0.2, 0.1, 0.1 are placed as third, second, first.
                            if (sObj.GetLowerBound() <= CurrentLowerBound) {
                                currentStratum = sObj;
                                CurrentLowerBound = sObj.GetLowerBound();
                            }
                        }
                    }
                    ordered.Add(currentStratum);
                }
            }
            // dieStratums is replaced by the sorted copy; with no dielectrics, ToArray gives an
            // empty array.
            dieStratums = (EDMDStratum[])ordered.ToArray(typeof(EDMDStratum));
            ordered.Clear();
            CurrentLowerBound = 0.0;
            if (otherStratums != null) {
                while (ordered.Count < otherStratums.Length) {
                    currentStratum = null;
                    currentStratum2 = null;
                    CurrentLowerBound = double.MaxValue;
                    foreach (EDMDStratum sObj in otherStratums) {
                        if (!ordered.Contains(sObj)) {
                            // Both kinds share one running minimum, so the pick depends on array
                            // order. A bottom-surface B at 0.5 listed before a stratum O at 0.0 is
                            // taken first, because it set currentStratum before O lowered the
                            // minimum. Listed after O, B fails the <= test and O is taken.
                            if (sObj.GetLowerBound() <= CurrentLowerBound) {
                                if (sObj.OnBottomSurface()) {
                                    currentStratum = sObj;
                                    CurrentLowerBound = sObj.GetLowerBound();
                                } else {
                                    currentStratum2 = sObj;
                                    CurrentLowerBound = sObj.GetLowerBound();
                                }
                            }
                        }
                    }
                    // currentStratum2 is used only when no bottom-surface stratum was picked in
                    // this pass.
                    if (currentStratum == null) {
                        currentStratum = currentStratum2;
                    }
                    ordered.Add(currentStratum);
                }
            }
            otherStratums = (EDMDStratum[])ordered.ToArray(typeof(EDMDStratum));
            // 1. lets start at the bottom of the sheet
            if (otherStratums != null) {
                // Bottom-surface strata go into finalStratums first. nextBoardHeight ends as the
                // upper bound of the last of them with a non-zero upper bound, and stays 0 if
                // there is none.
                foreach (EDMDStratum sObj in otherStratums) {
                    if (sObj.OnBottomSurface()) {
                        if (sObj.GetUpperBound() != 0) {
                            nextBoardHeight = sObj.GetUpperBound();
                        }
                        EDMD.Common.AddItem(ref finalStratums, sObj, "LAYER_", true);
                    }
                }
                // air layors need to be even above surface
                foreach (EDMDStratum sObj in otherStratums) {
                    if (sObj.OnBottomSurface()) {
                        // Every bottom-surface stratum then takes that same upper bound; with
                        // 0..0.1 listed before 0..0.2, both end at 0.2.
                        sObj.SetUpperBound(nextBoardHeight);
                    }
                }
            }
            // Each dielectric is restacked in turn, starting on the running height.
            if (dieStratums != null) {
                foreach (EDMDStratum dObj in dieStratums) {
                    EDMD.Common.AddItem(ref finalStratums, dObj, "LAYER_", true);
                    // Each dielectric is shifted so that its lower bound sits on nextBoardHeight
                    // while keeping its thickness. With nextBoardHeight 0.2 and a stratum of
                    // 0.0..1.6, the shift is 0.2 and the new bounds are 0.2..1.8. An upper bound
                    // of 0 is first replaced by GetBoardHeight().
                    lastUpperBound = nextBoardHeight - dObj.GetLowerBound();
                    dObj.SetLowerBound(nextBoardHeight);
                    if (dObj.GetUpperBound() == 0) {
                        dObj.SetUpperBound(GetBoardHeight());
                    }
                    dObj.SetUpperBound(dObj.GetUpperBound() + lastUpperBound);
                    // The next dielectric starts on this one's new top.
                    nextBoardHeight = dObj.GetUpperBound();
                }
            }
            if (otherStratums != null) {
                foreach (EDMDStratum sObj in otherStratums) {
                    if (sObj.OnBottomSurface() == false) {
                        // Other strata are shifted by the same rule, but nextBoardHeight is not
                        // advanced between them, so all of them start at the same height.
                        lastUpperBound = nextBoardHeight - sObj.GetLowerBound();
                        sObj.SetLowerBound(nextBoardHeight);
                        sObj.SetUpperBound(sObj.GetUpperBound() + lastUpperBound);
                        // CurrentUpperBound keeps the new upper bound of the last stratum with
                        // non-zero thickness.
                        if (sObj.GetLowerBound() != sObj.GetUpperBound()) {
                            CurrentUpperBound = sObj.GetUpperBound();
                        }
                        EDMD.Common.AddItem(ref finalStratums, sObj, "LAYER_", true);
                    }
                }
                foreach (EDMDStratum sObj in otherStratums) {
                    if (sObj.OnBottomSurface() == false) {
                        // All non-bottom strata then share that upper bound; two strata starting
                        // at 1.8 with tops 1.835 and 1.9 both end at 1.9 when the 1.9 one comes
                        // later.
                        sObj.SetUpperBound(CurrentUpperBound);
                    }
                }
            }
            // finalStratums holds the same objects whose bounds were changed above, ordered bottom
            // surface, then dielectrics, then the rest.
            Stratum5 = finalStratums;
            mStratums = finalStratums;
        }
    }
}
