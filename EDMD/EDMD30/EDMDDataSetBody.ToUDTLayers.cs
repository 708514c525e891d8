/*
 * Converts board data between a UDT model and this EDMD data set, in both directions. FromUDT
 * builds a new data set and hands off to FromUDTBoard. FromUDTLayers stacks the layer heights into
 * strata, and FromUDTPadsFilledAreas and FromUDTTraces turn extrusions into shape elements and
 * curve sets on those strata. ToUDTLayers walks the strata and their numbered shape elements to
 * rebuild layers, the board outline, pads, traces and filled areas. ToUDTVias then adds vias and
 * links them to traces already stored on udtObj.Layers. Unit handling relies on mUnits, and
 * results are cached in mStratums, mItems and mExtSources.
 */
using System;
using System.Collections;
using System.Linq;

namespace EDMD30
{
    using System.Xml.Serialization;
    public partial class EDMDDataSetBody : EDMDBase
    {

         #region FromUDT

        /// <summary>
        /// For each component that is not filtered out, gives every non-dielectric stratum its
        /// extrusions touch one shape element, then converts each normal or cutout extrusion into
        /// curves on that element. Pads with the same envelope size share one defining shape
        /// through htVia. Curve names get the prefix, and cutouts get "_CUTOUT" appended to it.
        /// </summary>
        public void FromUDTPadsFilledAreas(global::cwUDTDEF.clsBaseComponent[] udtComps, EDMDItem brdAssemblyItem, UnitsEnum units, AngularUnitsEnum angUnits, bool baseline,
                                           string scope, Namespaces.EDMDSchemaVersion version, ref EDMDChanges changes, string prefix)
        {
            EDMDStratum stratumObj = null;
            bool multiPartOutline = false;
            int nInitialLoopLength = 0;
            int iPlcmntIndex = 0;
            string layerName = "";

            // Maps an envelope-size key to the DefiningShape of the first pad converted with that
            // size. Later components with the same size then reuse that shape instead of building
            // their own curve set.
            Hashtable htVia = null;
            ArrayList compStrata = null;

            
            double x = 0,y = 0,dx = 0,dy = 0;
            int units1 = 0;
            string htKey = "";
            string outputcord = "";
            if ( udtComps != null)
            {
                htVia = new Hashtable(udtComps.Length);

                foreach (cwUDTDEF.clsBaseComponent udtComp in udtComps)
                {
                    iPlcmntIndex++;
                    // Reset per component so that each component adds at most one shape element
                    // per stratum. Strata are matched by reference.
                    compStrata = new ArrayList();
                    htKey = "";

                    multiPartOutline = false;


                    if (!udtComp.IsFilteredOut())
                    {
                        if (udtComp.Shape.Extrusions != null)
                        {
                            // The envelope comes back as corner coordinates. Subtracting the first
                            // corner gives width and height, and zeroing x and y makes the key
                            // depend on size only.
                            if (udtComp.Shape.GetEnvelopeSize(ref x, ref y, ref dx, ref dy, ref units1))
                            {
                                dx -= x;
                                dy -= y;
                                x = 0;
                                y = 0;
                                // Example: an envelope from (1.0, 2.0) to (2.2, 2.8) gives dx 1.2
                                // and dy 0.8, so the key is "0.000,0.000,1.200,0.800". Any pad of
                                // the same size at any position produces that same key.
                                htKey = x.ToString("F3") + "," + y.ToString("F3") + "," +
                                dx.ToString("F3") + "," + dy.ToString("F3");

                                // A hit means an earlier pad of this size stored its shape id.
                                // That id is used below in place of a new curve set.
                                if (htVia.ContainsKey(htKey))
                                {
                                    outputcord = (string)htVia[htKey];
                                }
                                else
                                {
                                    outputcord = "";
                                }
                            }
                            else
                            {
                                htKey = "";
                                outputcord = "";
                            }

                                // Each extrusion is looked up by its zMinLayer. Which stratum
                                // receives the curves therefore depends only on the extrusion's
                                // bottom layer.
                                foreach (global::cwUDTDEF.clsExtrusion udtExt in udtComp.Shape.Extrusions)
                            {

                                stratumObj = GetStratumFromLayerNo(udtExt.zMinLayer);

                                // Extrusions on a layer with no stratum, or on a dielectric layer,
                                // are skipped.
                                if (stratumObj == null || stratumObj.IsDielectric())
                                    continue;

                                // Other extrude types add no curves and set no transformation.
                                // They only reach the counter at the end of the loop.
                                if (udtExt.ExtrudeType == cwUDTDEF.clsExtrusion.enmExtrudeType.etNormal ||
                                    udtExt.ExtrudeType == cwUDTDEF.clsExtrusion.enmExtrudeType.etCutout)
                                {
                                    if (udtExt.ExtrudeType == cwUDTDEF.clsExtrusion.enmExtrudeType.etCutout)
                                        layerName = "_CUTOUT";
                                    else
                                    {
                                        // multiPartOutline is set once any normal or cutout
                                        // extrusion of a filled area has been handled. After that,
                                        // the next normal extrusion ends the loop for this
                                        // component, so a filled area contributes one outline plus
                                        // the cutouts that come before the next outline.
                                        if(multiPartOutline)
                                            break;

                                        layerName = "";
                                    }

                                    if (udtComp.Type == global::cwUDTDEF.clsBaseComponent.ComponentType.ctFilledArea)
                                        multiPartOutline = true;

                                    if (stratumObj != null)
                                    {
                                        // AddShapeElement is called once per component on each
                                        // stratum. Later extrusions on that stratum add curves to
                                        // the same element.
                                        if (!compStrata.Contains(stratumObj))   // only need one ShapeElement per component per stratum
                                        {
                                            // The last argument is true only when no cached shape
                                            // exists for this envelope key. It tells
                                            // AddShapeElement whether a shape has to be built for
                                            // this component.
                                            stratumObj.AddShapeElement(this, units, udtComp, String.IsNullOrEmpty(outputcord));
                                            compStrata.Add(stratumObj);
                                        }
                                    }

                                    if (stratumObj.ShapeElementObj != null)
                                    {
                                        if (stratumObj.ShapeElementObj.DefiningShapeCurveSetObj != null)
                                        {
                                            try
                                            {
                                                // Offsets are component position plus shape
                                                // position, so segment coordinates end up in board
                                                // space. The prefix plus layerName ("" or "_CUTOUT")
                                                // becomes the curve name prefix.
                                                UDTExtrusionToCurveSet(udtExt, ref stratumObj.ShapeElementObj.DefiningShapeCurveSetObj,
                                                    units, angUnits, udtComp.Xpos + udtComp.Shape.Xpos, udtComp.Ypos + udtComp.Shape.Ypos,
                                                    prefix + layerName, false, true, udtComp.Name, true);
                                                // Only real pads are cached, and only the first pad
                                                // for a given key. The shape id is taken after the
                                                // curves were added, so it names a shape that
                                                // already holds this pad's geometry.
                                                if (udtComp.GetType() == typeof(cwUDTDEF.clsPad) && !htVia.ContainsKey(htKey))
                                                    htVia.Add(htKey, stratumObj.ShapeElementObj.DefiningShape);
                                            }
                                            catch (Exception ex)
                                            {
                                                // A failed conversion is reported in a message box.
                                                // The loop then goes on with the next extrusion, so
                                                // one bad extrusion does not stop the export.
                                                global::System.Windows.Forms.MessageBox.Show(ex.ToString());
                                            }
                                        }
                                        else
                                        {
                                            // No curve set was built for this element. The element
                                            // points at the cached shape id instead, and
                                            // GetDefiningShapeCurveSet resolves it against the
                                            // data set's curve sets.
                                            stratumObj.ShapeElementObj.DefiningShape = outputcord;
                                            stratumObj.ShapeElementObj.GetDefiningShapeCurveSet(CurveSet2ds());
                                        }

                                    }

                                    // override ShapeElement's ShapeDescriptionTransformation to handle traces (regardless of whether DefiningShapeCurveSet was created or not)
                                    stratumObj.ShapeElementObj.ShapeDescriptionTransformation =
                                        new EDMDTransformation(udtExt.zMinLayer != 0,
                                        ConvertUnits(udtComp.Xpos + udtComp.Shape.Xpos + udtComp.Shape.Extrusions[0].LineSegments[0].x1, UnitsEnum.Metric, units),
                                        ConvertUnits(udtComp.Ypos + udtComp.Shape.Ypos + udtComp.Shape.Extrusions[0].LineSegments[0].y1, UnitsEnum.Metric, units),
                                        0, AngularUnitsEnum.Degs);
                                }

                                if(!multiPartOutline)
                                    nInitialLoopLength++;
                            }
                        }
                        else
                        {
                            nInitialLoopLength++;
                        }
                    }
                }
            }
         }

        /// <summary>
        /// Converts every trace that is not filtered out. Each extrusion whose bottom layer maps to
        /// a stratum adds a shape element and curves named with the "TRACE_" prefix. Unlike pads,
        /// there is no per-stratum check here, so AddShapeElement runs once for every such
        /// extrusion.
        /// </summary>
        public void FromUDTTraces(global::cwUDTDEF.clsTrace[] udtTraces, EDMDItem brdAssemblyItem, UnitsEnum units, AngularUnitsEnum angUnits,
                                         bool baseline, string scope, Namespaces.EDMDSchemaVersion version, ref EDMDChanges changes)
        {
            EDMDStratum stratumObj = null;


            if (udtTraces != null)
            {
                foreach (cwUDTDEF.clsTrace comp in udtTraces)
                {
                    if (comp.IsFilteredOut())
                        continue;

                    if (comp.Shape.Extrusions != null)
                    {
                        foreach (global::cwUDTDEF.clsExtrusion udtExt in comp.Shape.Extrusions)
                        {
                           
                            stratumObj = GetStratumFromLayerNo(udtExt.zMinLayer);
                            if (stratumObj != null)
                            {
                                // Unlike FromUDTPadsFilledAreas, dielectric strata are not skipped
                                // here. The last argument is always true.
                                stratumObj.AddShapeElement(this, units, comp, true);
                            }

                            // A layer with no stratum gets no curves.
                            if (stratumObj != null && stratumObj.ShapeElementObj != null)
                            {
                                if (stratumObj.ShapeElementObj.DefiningShapeCurveSetObj != null)
                                {
                                    // Offsets use only the trace position and not Shape.Xpos/Ypos.
                                    // The boolean flags differ from the pad call in their second
                                    // and fourth positions.
                                    UDTExtrusionToCurveSet(udtExt, ref stratumObj.ShapeElementObj.DefiningShapeCurveSetObj, units, angUnits,
                                                            comp.Xpos, comp.Ypos, "TRACE_", false, false, comp.Name, false);
                                }
                            }
                        }
                    }
                }
            }
        }


        /// <summary>
        /// Linear search by id. Returns the first match, or null when the list is missing or no id
        /// matches.
        /// </summary>
        private EDMDStratumTechnology GetStratumTech(string id)
        {
            if (StratumTechnology != null)
            {
                foreach (EDMDStratumTechnology tech in StratumTechnology)
                {
                    if (tech.id == id)
                        return tech;
                }
            }
            return null;
        }

        /// <summary>
        /// Moves a component's origin onto its marker point. This only happens when the component
        /// still sits at (0,0) and one extrusion is a lone start segment. That point becomes
        /// Xpos/Ypos, and every segment is shifted so the geometry stays in the same place on the
        /// board.
        /// </summary>
        private void SetXYPosAndZeroCentre(global::cwUDTDEF.clsBaseComponent comp)
        {
            double minX = 0, minY = 0;
            bool firstPointFound = false;

            if (comp == null)
                return;


            // A component that already has a position is left untouched, so calling this twice
            // does not shift the geometry twice.
            if (comp.Xpos == 0 && comp.Ypos == 0)
            {
                if (comp.Shape == null || comp.Shape.Extrusions == null)
                    return;

                foreach (global::cwUDTDEF.clsExtrusion extrusion in comp.Shape.Extrusions)
                {
                    // Only the first extrusion made of exactly one stStart segment counts as the
                    // marker. If there is none, nothing changes.
                    if (extrusion.nLineSegments == 1 && extrusion.LineSegments[0].segType == global::cwUDTDEF.clsLineSegment.enumsegType.stStart)
                    {
                        minX = extrusion.LineSegments[0].x1;
                        minY = extrusion.LineSegments[0].y1;
                        firstPointFound = true;
                        break;
                    }

                }
                if (firstPointFound)
                {
                    comp.Xpos = minX;
                    comp.Ypos = minY;

                    foreach (global::cwUDTDEF.clsExtrusion extrusion in comp.Shape.Extrusions)
                    {
                        if (extrusion.LineSegments != null)
                        {
                            foreach (global::cwUDTDEF.clsLineSegment segment in extrusion.LineSegments)
                            {
                                // Example: a marker at (2,3) sets Xpos=2 and Ypos=3. A segment
                                // from (5,3) to (5,7) becomes (3,0) to (3,4).
                                segment.x1 -= minX;
                                segment.y1 -= minY;

                                // Start segments carry only a point in x1/y1, so their x2/y2 are
                                // not shifted.
                                if (segment.segType != global::cwUDTDEF.clsLineSegment.enumsegType.stStart)
                                {
                                    segment.x2 -= minX;
                                    segment.y2 -= minY;
                                }
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Attaches the via to the first trace on its top layer and the first on its bottom layer
        /// whose first segment starts or last segment ends at the via position. Coordinates are compared rounded
        /// to four decimals.
        /// </summary>
        public void AddViaToTraces(global::cwUDTDEF.clsLayer[] layers, global::cwUDTDEF.clsVia via)
        {
            global::cwUDTDEF.clsLayer[] uniqueLayers = null;
            global::cwUDTDEF.clsLayer maxLayer = null, minLayer = null;

            global::cwUDTDEF.clsLineSegment segment1 = null, segment2 = null;

            if (via != null && layers != null && via.Shape.Extrusions != null)
            {
                // Layer numbers from the via's first extrusion are used directly as indices into
                // layers. They must be valid positions in that array.
                maxLayer = layers[via.Shape.Extrusions[0].zMaxLayer];
                minLayer = layers[via.Shape.Extrusions[0].zMinLayer];

                // When the via starts and ends on the same layer, that layer is added once, so
                // traces on it are not searched twice.
                EDMD.Common.AddItem<global::cwUDTDEF.clsLayer>(ref uniqueLayers, maxLayer);
                if (maxLayer != minLayer)
                    EDMD.Common.AddItem<global::cwUDTDEF.clsLayer>(ref uniqueLayers, minLayer);
            }

            if (uniqueLayers != null)
            {
                foreach (global::cwUDTDEF.clsLayer layer in uniqueLayers)
                {
                    if (layer.Traces != null)
                    {
                        foreach (global::cwUDTDEF.clsTrace trace in layer.Traces)
                        {
                            // Only the first extrusion of each trace is checked: its first segment
                            // start and its last segment end.
                            if (trace.Shape.Extrusions != null && trace.Shape.Extrusions[0].nLineSegments > 0)
                            {
                                segment1 = trace.Shape.Extrusions[0].LineSegments[0];
                                segment2 = trace.Shape.Extrusions[0].LineSegments[trace.Shape.Extrusions[0].nLineSegments - 1];

                                // Rounding to four decimals lets values such as 1.00004 and 1.0
                                // count as the same position. Both round to 1.0.
                                if (Math.Round(segment1.x1, 4) == Math.Round(via.Xpos, 4) && Math.Round(segment1.y1, 4) == Math.Round(via.Ypos, 4))
                                {
                                    trace.AddVia(via, false, 4);
                                    // The break stops at the first matching trace on this layer.
                                    // Each layer in uniqueLayers gets at most one link.
                                    break;
                                }
                                else if(Math.Round(segment2.x2, 4) == Math.Round(via.Xpos, 4) && Math.Round(segment2.y2, 4) == Math.Round(via.Ypos, 4))
                                {
                                    trace.AddVia(via, false, 4);
                                    break;
                                }
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Builds one UDT via on the first board for each Via or FilledVia inter-stratum feature
        /// whose shape resolves to a curve set with composite curves. The first curve becomes the
        /// via outline and every later curve a cutout. All span from the layer of Stratum[0] to the
        /// layer of Stratum[1].
        /// </summary>
        public void ToUDTVias(global::cwUDTDEF.clsUDTDEF udtObj, string fileName, int PostProcessorVersion)
        {
            EDMDCurveSet2d defCurveSet = null;
            EDMDCompositeCurve[] compCurves = null;
            EDMDStratum fromStratum = null, toStratum = null;

            global::cwUDTDEF.clsVia udtVia = null;
            global::cwUDTDEF.clsExtrusion udtExtrusion = null;

            bool firstCurve = true;

            if (InterStratumFeatures() != null)
            {
                foreach (EDMDInterStratumFeature via in InterStratumFeatures())
                {
                    // Reset for each feature so the first curve of every via is its outline.
                    firstCurve = true;

                    if (via.InterStratumFeatureType == StringEnum.GetStringValue(EDMDInterStratumFeature.EDMDInterStratumFeatureTypeEnum.Via) ||
                        via.InterStratumFeatureType == StringEnum.GetStringValue(EDMDInterStratumFeature.EDMDInterStratumFeatureTypeEnum.FilledVia))
                    {
                        // The feature's ShapeElement id is resolved through GetShapeById, and its
                        // defining curve set through the data set's CurveSet2ds.
                        defCurveSet = GetShapeById(via.ShapeElement).GetDefiningShapeCurveSet(CurveSet2ds());

                        if (defCurveSet != null)
                        {
                            // The two strata entries give the bottom layer (index 0) and the top
                            // layer (index 1) of the via.
                            fromStratum = GetStratum(via.Stratum[0]);
                            toStratum = GetStratum(via.Stratum[1]);
                            compCurves = GetCompositeCurves(defCurveSet);

                            if (compCurves != null)
                            {
                                udtVia = udtObj.Boards[0].AddVia();
                                foreach (EDMDCompositeCurve curve in compCurves)
                                {
                                    udtExtrusion = udtVia.Shape.AddExtrusion();
                                    ShapeFromCompositeCurve(curve, udtExtrusion, null);

                                    // Each extrusion runs from the bottom face of the from layer
                                    // up to the top face of the to layer.
                                    udtExtrusion.zMaxDef = global::cwUDTDEF.clsExtrusion.enmZdefinition.zLayerTop;
                                    udtExtrusion.zMinDef = global::cwUDTDEF.clsExtrusion.enmZdefinition.zLayerBottom;

                                    udtExtrusion.zMaxLayer = toStratum.GetLayerNo();
                                    udtExtrusion.zMinLayer = fromStratum.GetLayerNo();

                                    if(!firstCurve)
                                        udtExtrusion.ExtrudeType = global::cwUDTDEF.clsExtrusion.enmExtrudeType.etCutout;

                                    firstCurve = false;
                                }
                                udtVia.OnTop = true;
                                udtVia.Shape.OnTop = true;

                                // Must run before AddViaToTraces. That method compares
                                // via.Xpos/Ypos with trace endpoints, and those values are only
                                // set here, from the via's marker point.
                                SetXYPosAndZeroCentre(udtVia);
                                AddViaToTraces(udtObj.Layers, udtVia);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns true only when at least one of the two curves carries an angle object, neither
        /// is a circle, and a first or last point of one curve has the same X and Y values as a
        /// first or last point of the other. A null curve, including the missing previous curve at
        /// the start of a run, gives false.
        /// </summary>
        bool AreCurvesConnected(EDMDCompositeCurve c1, EDMDCompositeCurve c2)
        {
            bool areConnected = false;

            if (c1 == null || c2 == null)
                return false;

            // Two curves without angle objects are never treated as connected, even if their
            // endpoints meet.
            if (c1.angleObj == null && c2.angleObj == null)
                return false;

            // A curve with a circle centre object makes the result false straight away.
            if (c1.circleCentreObj != null || c2.circleCentreObj != null)
                return false;


            EDMDCartesianPoint[] points1 = c1.GetPoints(CartesianPoints());
            EDMDCartesianPoint[] points2 = c2.GetPoints(CartesianPoints());


            if (points1 == null || points2 == null)
                return false;

            foreach (EDMDCartesianPoint point1 in points1)
            {
                // Comparing against the array ends picks out the first and last points only.
                // Interior points are never matched.
                if (point1 == points1[0] || point1 == points1[points1.Length - 1])
                {
                    foreach (EDMDCartesianPoint point2 in points2)
                    {
                        if (point2 == points2[0] || point2 == points2[points2.Length - 1])
                        {
                            // Coordinates are compared by their stored values with no tolerance,
                            // so values that differ even slightly do not connect.
                            if(point1.X.Value == point2.X.Value && point1.Y.Value == point2.Y.Value)
                                return true;
                        }
                    }
                }
            }

            return areConnected;
        }

        /// <summary>
        /// Rebuilds the stratum list in stacking order. Bottom-surface conductive layers come
        /// first, then the dielectrics, then the remaining conductive layers. Bounds are made
        /// contiguous along the way.
        /// </summary>
        private void OrderAndMergeStratums()
        {
            EDMDStratum[] dielectricStratums = null;
            EDMDStratum[] conductiveStratums = null;
            EDMDStratum[] stratumObjs = null;
            // Reused as the output of each selection pass: first for dielectrics, then cleared and
            // reused for conductors.
            ArrayList selectedStratums = new ArrayList();
            EDMDStratum lowestLBStratum = null;
            EDMDStratum bottomSurfaceLowestLBStratum = null;
            double lastLB = 0, lastUB = 0 ,lastUB2 = 0;
           double  newInitialThickness = 0;

            foreach (EDMDStratum stratum in this.Stratums())
            {
                if (stratum.IsDielectric())
                    EDMD.Common.AddItem<EDMDStratum>(ref dielectricStratums, stratum);
                else
                    EDMD.Common.AddItem<EDMDStratum>(ref conductiveStratums, stratum);
            }

            if (dielectricStratums != null)
            {
                // Each pass picks one unselected stratum. Example with lower bounds A=1.0, B=0.0,
                // C=0.5 in that order: pass one picks A, then B (0.0<=1.0), and C fails (0.5<=0),
                // so B is chosen. Pass two picks A, then C (0.5<=1.0). Pass three picks A. The
                // order is B, C, A.
                while (selectedStratums.Count < dielectricStratums.Length)
                {

                    lowestLBStratum = null;
                    foreach (EDMDStratum stratum in dielectricStratums)
                    {
                        // The selection takes the first unselected stratum, then any later one
                        // whose lower bound is at or below the running value.
                        if (!selectedStratums.Contains(stratum) && (lowestLBStratum == null || stratum.GetLowerBound() <= lastLB))
                        {
                            lowestLBStratum = stratum;
                            // lastLB carries over between passes and is only reset after the
                            // dielectric loop. Later passes therefore compare against the bound
                            // left by the previous pick.
                            lastLB = stratum.GetLowerBound();
                        }
                    }
                     selectedStratums.Add(lowestLBStratum);
                }
            }

            dielectricStratums = (EDMDStratum[])selectedStratums.ToArray(typeof(EDMDStratum));
            selectedStratums.Clear();
            // Cleared so conductor selection starts fresh from zero.
            lastLB = 0;


            // add conductive strata
            if (conductiveStratums != null)
            {
                while (selectedStratums.Count < conductiveStratums.Length)
                {
                    lowestLBStratum = null;
                    bottomSurfaceLowestLBStratum = null;

                    foreach (EDMDStratum stratum in conductiveStratums)
                    {
                        // Candidates are taken in the same way as for dielectrics, with both lower
                        // bound updates feeding the same lastLB.
                        if (!selectedStratums.Contains(stratum) && ((lowestLBStratum == null && bottomSurfaceLowestLBStratum == null) || stratum.GetLowerBound() <= lastLB))
                        {
                            if (stratum.OnBottomSurface())
                            {
                                lowestLBStratum = stratum;
                                lastLB = stratum.GetLowerBound();
                            }
                            else
                            {
                                bottomSurfaceLowestLBStratum = stratum;
                                lastLB = stratum.GetLowerBound();
                            }
                        }
                    }
                    // A bottom-surface candidate (kept in lowestLBStratum) wins. A candidate from
                    // any other surface is used only if no bottom-surface candidate was found in
                    // this pass.
                    if (lowestLBStratum == null)
                        lowestLBStratum = bottomSurfaceLowestLBStratum;

                    selectedStratums.Add(lowestLBStratum);
                }

               
            }
            // ToArray on an empty list gives an empty array, not null, so the null checks below
            // always pass.
            conductiveStratums = (EDMDStratum[])selectedStratums.ToArray(typeof(EDMDStratum));
            
            if (conductiveStratums != null)
            {
                //monitor the upper band.
                foreach (EDMDStratum stratum in conductiveStratums)
                {
                    // Bottom-surface conductors are added to the output first. lastUB2 ends up as
                    // the last non-zero upper bound among them, in the chosen order.
                    if (stratum.OnBottomSurface())
                    {
                        if (stratum.GetUpperBound() != 0)
                        {
                            lastUB2 = stratum.GetUpperBound();
                        }
                        EDMD.Common.AddItem<EDMDStratum>(ref stratumObjs, stratum, "LAYER_", true);
                    }
                    
                }

                // All bottom-surface conductors get that shared upper bound, which becomes the
                // base for the dielectrics.
                foreach (EDMDStratum stratum in conductiveStratums)
                {
                    if (stratum.OnBottomSurface())
                    {
                        stratum.SetUpperBound(lastUB2);
                    }
                }
            }

            // Each dielectric in turn is moved to sit on top of the layers below it and keeps its
            // thickness. If its upper bound was zero, the board height is used as that bound
            // first.
            if (dielectricStratums != null)
            {
                foreach (EDMDStratum dielectric in dielectricStratums)
                {
                    EDMD.Common.AddItem<EDMDStratum>(ref stratumObjs, dielectric, "LAYER_", true);
                    // Example: with lastUB2 = 0.035 and a dielectric from 0 to 1.6, the shift is
                    // 0.035. The dielectric becomes 0.035 to 1.635, and the next dielectric starts
                    // at 1.635.
                    newInitialThickness = lastUB2 - dielectric.GetLowerBound();
                    dielectric.SetLowerBound(lastUB2);
                    if (dielectric.GetUpperBound() == 0)
                    {
                        dielectric.SetUpperBound(GetBoardHeight());
                    }
                    // The shift is added after the zero check, so a zero upper bound is first
                    // replaced by the board height and then shifted.
                    dielectric.SetUpperBound(dielectric.GetUpperBound() + newInitialThickness);
                    lastUB2 = dielectric.GetUpperBound();
                }
            }

            if (conductiveStratums != null)
            {
                foreach (EDMDStratum stratum in conductiveStratums)
                {
                    if (!stratum.OnBottomSurface())
                    {
                        // lastUB2 is not updated in this loop, so every remaining conductor is
                        // moved to start at the top of the last dielectric.
                        newInitialThickness = lastUB2 - stratum.GetLowerBound();
                        stratum.SetLowerBound(lastUB2);
                        stratum.SetUpperBound(stratum.GetUpperBound() + newInitialThickness);
                        // Conductors with zero thickness after the shift do not update lastUB.
                        if (stratum.GetLowerBound() != stratum.GetUpperBound())
                        {
                            lastUB = stratum.GetUpperBound();
                        }
                        EDMD.Common.AddItem<EDMDStratum>(ref stratumObjs, stratum, "LAYER_", true);
                    }
                }
            }
            // All remaining conductors are given the last non-zero upper bound seen in the
            // previous loop.
            if (conductiveStratums != null)
            {
                foreach (EDMDStratum stratum in conductiveStratums)
                {
                    if (!stratum.OnBottomSurface())
                        stratum.SetUpperBound(lastUB);

                }
            }


            // mStratums is the cache Stratums() returns, so later calls see the reordered list.
            Stratum5 = stratumObjs;
            mStratums = stratumObjs;
        }

        /// <summary>
        /// Rebuilds udtObj.Layers from the strata. For each stratum it walks the shape elements
        /// returned by GetShape with indices 0, 1, 2… until one is null. Every composite curve
        /// becomes an extrusion on the board outline, a pad, a trace or a filled area. If exactly
        /// one layer results and boardHeight is not zero, that height is applied to it.
        /// </summary>
        public void ToUDTLayers(global::cwUDTDEF.clsUDTDEF udtObj, double boardHeight, string fileName, int PostProcessorVersion)
        {
            global::cwUDTDEF.clsLayer udtLayer = null;
            global::cwUDTDEF.clsExtrusion extrusion = null;
            int nFirstLoop = 0;
            double centreX = 0, centreY = 0;

            bool addBaord = true;
            bool populateBoard = false;

            bool firstCurveObj = true;

            EDMDCompositeCurve[] compCurves = null;
            EDMDCurveSet2d defCurveSet = null;
            EDMDCompositeCurve prevCurve = null;

            bool noConnection = false;

            int udtLayerCount = 0;
            int foreachLayerCount = 0;
            // Holds stratum lower bounds in the order their UDT layers were created. A bound's
            // index in this list is the index of its layer in udtObj.Layers, so strata with the
            // same lower bound share one UDT layer.
            ArrayList addedToUDTLayer = new ArrayList();
            global::cwUDTDEF.clsBaseComponent.ComponentType objectType = global::cwUDTDEF.clsBaseComponent.ComponentType.ctTrace;

            if (this.Stratums() != null)
            {
                // Any existing layers on udtObj are discarded before the rebuild.
                udtObj.Layers = null;
                udtObj.nLayers = 0;
                foreach (EDMDStratum stratumObj in this.Stratums())
                {
                    firstCurveObj = true;
                    nFirstLoop = 0;
                    foreachLayerCount = 0;
                    // Both links are refreshed on the stratum. ShapeElementObj is reassigned again
                    // at the end of each pass of the inner loop below.
                    stratumObj.StratumTechnologyObj = GetStratumTech(stratumObj.StratumTechnology);
                    stratumObj.ShapeElementObj = GetShape(stratumObj, 0);

                    global::cwUDTDEF.clsBaseComponent udtObj2 = null;

                    if (stratumObj.ShapeElementObj != null)
                    {
                        defCurveSet = stratumObj.ShapeElementObj.GetDefiningShapeCurveSet(CurveSet2ds());

                        //added this to overwrite layers - handle preserving layer numbering from cad
                        if (!addedToUDTLayer.Contains(stratumObj.GetLowerBound()))
                        {
                            // Layer numbers come from udtLayerCount, the count of distinct lower
                            // bounds seen so far, not from the stratum's own position.
                            udtLayer = stratumObj.ToUDTLayer(udtLayerCount,  this.mUnits);
                            if (nFirstLoop == 0)
                            {
                                udtObj.AddLayer();
                                udtObj.Layers[udtLayerCount] = udtLayer;

                                addedToUDTLayer.Add(stratumObj.GetLowerBound());
                                udtLayerCount++;
                            }
                        }
                        else
                        {
                            // A stratum whose lower bound was already seen adds its objects to the
                            // existing UDT layer.
                            udtLayer = udtObj.Layers[addedToUDTLayer.IndexOf(stratumObj.GetLowerBound())];
                        }

                        // This type is only used to choose the CAD feature name prefix for
                        // extrusions below.
                        if (udtLayer.type == global::cwUDTDEF.clsLayer.layerType.ltDielectric)
                            objectType = global::cwUDTDEF.clsBaseComponent.ComponentType.ctTrace;
                        else
                            objectType = global::cwUDTDEF.clsBaseComponent.ComponentType.ctPad;

                        // Each pass handles one shape element of the stratum. GetShape with the
                        // next index at the end advances the loop, which ends when no further
                        // element exists.
                        while (defCurveSet != null)
                        {
                            compCurves = GetCompositeCurves(defCurveSet);
                            if (compCurves == null)
                            {
                                // A dielectric shape with no composite curves still raises the
                                // board's first extrusion to reach this layer.
                                if(udtLayer.type == global::cwUDTDEF.clsLayer.layerType.ltDielectric && udtObj.Boards[0] != null
                                    && udtObj.Boards[0].Shape.nExtrusions > 0)
                                {
                                    udtObj.Boards[0].Shape.Extrusions[0].zMaxLayer = udtLayer.number;
                                }
                            }
                            else
                            {
                                foreach (var compCurve in compCurves)
                                {
                                    compCurve.GetCurveObject(PolyLines(), Arc, CircleCentres());
                                    // When the curve connects to the previous one, no new object
                                    // or extrusion is created. ShapeFromCompositeCurve then adds
                                    // its geometry to the current extrusion, so a run of connected
                                    // arcs and lines builds one profile.
                                    noConnection = AreCurvesConnected(prevCurve, compCurve);

                                    if (!noConnection)
                                    {
                                        udtObj2 = AddObjectFromCompositeCurve(udtObj, compCurve, udtLayer, ref addBaord, udtObj2, stratumObj, ref centreX, ref centreY);
                                    }

                                    if (udtObj2 != null)
                                    {
                                        populateBoard = udtObj2.Type == global::cwUDTDEF.clsBaseComponent.ComponentType.ctBoard;
                                        // With the option to use only top and bottom layers set,
                                        // board outlines on layers above number 1 are not added as
                                        // geometry. They only stretch the board's existing
                                        // extrusions up to this layer.
                                        if (populateBoard && cwOPTDEF.clsOptions.Instance.PADSOnlyTopAndBottomLayers && udtLayer.number > 1)
                                        {
                                            foreach (global::cwUDTDEF.clsExtrusion ext in udtObj2.Shape.Extrusions)
                                            {
                                                    ext.zMaxLayer = udtLayer.number;
                                            }
                                            // Skips the rest of the loop body, including the
                                            // prevCurve update, so the next curve is compared with
                                            // the curve before this one.
                                            continue;
                                        }

                                        if (!noConnection)
                                        {
                                            extrusion = udtObj2.Shape.AddExtrusion();
                                            nFirstLoop++;
                                            if (nFirstLoop > 1)
                                                firstCurveObj = false;
                                        }

                                        // The stratum's current shape element gives the
                                        // transformation applied to the curve's points.
                                        ShapeFromCompositeCurve(compCurve, extrusion, stratumObj.ShapeElementObj.ShapeDescriptionTransformation);

                                        extrusion.zMaxDef = cwUDTDEF.clsExtrusion.enmZdefinition.zLayerTop;
                                        extrusion.zMinDef = cwUDTDEF.clsExtrusion.enmZdefinition.zLayerBottom;
                                        extrusion.zMaxLayer = udtLayer.number;
                                        extrusion.zMinLayer = udtLayer.number;
                                        // GetCADFeatureName takes the type by ref. The name is
                                        // that feature name plus the layer name.
                                        extrusion.Name = cwOPTDEF.clsOptions.Instance.GetCADFeatureName(ref objectType) + " " + udtLayer.name;

                                        // For the board, the first extrusion is the outline and
                                        // every later one a cutout. Any curve whose id contains
                                        // "CUTOUT" is also a cutout.
                                        if ((populateBoard && !firstCurveObj) || compCurve.ContainsId("CUTOUT", false))
                                            extrusion.ExtrudeType = cwUDTDEF.clsExtrusion.enmExtrudeType.etCutout;

                                        if (compCurve.polyLineObj != null)
                                        {
                                            // The poly line's thickness is converted from the data
                                            // set's units to metric and becomes the extrusion's
                                            // line width.
                                            extrusion.LineWidth = ConvertUnits(compCurve.polyLineObj.GetThickness(), mUnits, UnitsEnum.Metric);
                                        }

                                        //handle cutouts - not closed.
                                        if (!extrusion.ClosedProfile && udtObj2.Type == global::cwUDTDEF.clsBaseComponent.ComponentType.ctFilledArea)
                                        {
                                            // Closes an open filled-area profile with a straight
                                            // segment from the last end point back to the first
                                            // start point. Example: a profile from (0,0) to (5,0)
                                            // to (5,3) gets a segment from (5,3) back to (0,0).
                                            global::cwUDTDEF.clsLineSegment newSegment = extrusion.AddLineSegment();
                                            newSegment.x1 = extrusion.LineSegments[extrusion.nLineSegments - 1].x2;
                                            newSegment.y1 = extrusion.LineSegments[extrusion.nLineSegments - 1].y2;
                                            newSegment.x2 = extrusion.LineSegments[0].x1;
                                            newSegment.y2 = extrusion.LineSegments[0].y1;
                                            newSegment.segType = cwUDTDEF.clsLineSegment.enumsegType.stStraight;
                                        }


                                        // Anything not on the bottom surface designation counts as
                                        // top.
                                        udtObj2.Shape.OnTop = stratumObj.StratumSurfaceDesignation != StringEnum.GetStringValue(EDMDStratum.EDMDStratumSurfaceDesignationEnum.BottomSurface);
                                        // if we are doing a auto rotation generated by altiums then extrusion to be rotated alone. not the actual
                                        if(udtObj2.Shape.Rotation != 0)
                                        {
                                            // On the bottom the stored rotation is negated, and it
                                            // is negated again on each later extrusion of the same
                                            // object. The extrusion turns about its own centre.
                                            if (!udtObj2.Shape.OnTop)
                                            {
                                                udtObj2.Shape.Rotation = -udtObj2.Shape.Rotation;
                                            }
                                            // GetCentre overwrites centreX/centreY, including any
                                            // item-instance centre that
                                            // AddObjectFromCompositeCurve placed there.
                                            extrusion.GetCentre(ref centreX, ref centreY);
                                            extrusion.Rotate(udtObj2.Shape.Rotation, centreX, centreY);
                                        }

                                    }

                                    prevCurve = compCurve;
                                }
                                // Reset so the first curve of the next shape element is never
                                // joined to this element's last curve.
                                prevCurve = null;
                            }
                            stratumObj.ShapeElementObj = GetShape(stratumObj, ++foreachLayerCount);
                            if (stratumObj.ShapeElementObj != null)
                                defCurveSet = stratumObj.ShapeElementObj.GetDefiningShapeCurveSet(CurveSet2ds());
                            else
                                defCurveSet = null;
                        }
                    }
                }

                // The single-layer height override uses the boardHeight passed in and replaces
                // whatever height the stratum conversion gave.
                if (udtLayerCount == 1 && boardHeight != 0)
                    udtObj.Layers[0].height = boardHeight;
            }
        }

        /// <summary>
        /// Finds an existing pad or filled area on the first board whose first segment starts at
        /// the first given point. The point is converted from the data set's units to metric, and
        /// an empty objName matches any name. Other component types, or no match, return null.
        /// </summary>
        private global::cwUDTDEF.clsBaseComponent GetObjectFromPoints(global::cwUDTDEF.clsBaseComponent.ComponentType compType, global::cwUDTDEF.clsUDTDEF udtObj,
                                                                      EDMDCartesianPoint[] points, string objName)
        {
            global::cwUDTDEF.clsBaseComponent[] comps = null;

            if (points == null)
                return null;

            switch (compType)
            {
                case  global::cwUDTDEF.clsBaseComponent.ComponentType.ctPad:
                    comps = udtObj.Boards[0].Pads;
                    break;

                case global::cwUDTDEF.clsBaseComponent.ComponentType.ctFilledArea:
                    comps = udtObj.Boards[0].FilledAreas;
                    break;

            }

            if (comps != null)
            {
                foreach (global::cwUDTDEF.clsBaseComponent comp in comps)
                {
                    if (String.IsNullOrEmpty(objName) || objName == comp.Name)
                    {
                        // The values are compared exactly, with no rounding. Point values are
                        // parsed as text with double.Parse.
                        if (comp.Shape.Extrusions[0].LineSegments[0].x1 == ConvertUnits(double.Parse(points[0].X.Value), mUnits, UnitsEnum.Metric) &&
                            comp.Shape.Extrusions[0].LineSegments[0].y1 == ConvertUnits(double.Parse(points[0].Y.Value), mUnits, UnitsEnum.Metric))
                        {
                            return comp;
                        }
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Chooses the UDT object for one composite curve. The checks run in order: dielectric
        /// layer gives the board, a CUTOUT id gives prevObj, a pad id or pads layer gives a pad, a
        /// trace id or copper on a trace layer gives a trace, and a filled-area id or zero
        /// thickness gives a filled area. Anything else returns null.
        /// </summary>
        public global::cwUDTDEF.clsBaseComponent AddObjectFromCompositeCurve(global::cwUDTDEF.clsUDTDEF udtObj, EDMDCompositeCurve curve, global::cwUDTDEF.clsLayer layer,
                                                               ref bool clearBoardGeometry, global::cwUDTDEF.clsBaseComponent  prevObj, EDMDStratum stratum,
                                                                ref double centreX, ref double centreY)
        {
            string id = "";
            bool ifCopper = true;

            // ifCopper stays true when the curve has none of the three curve objects. A thickness
            // of zero or less marks non-copper.
            if (curve.polyLineObj != null)
            {
                ifCopper = curve.polyLineObj.GetThickness() > 0;
            }
            else if (curve.angleObj != null)
            {
                ifCopper = curve.angleObj.GetThickness() > 0;
            }
            else if (curve.circleCentreObj != null)
            {
                ifCopper = curve.circleCentreObj.GetThickness() > 0;
            }


            // The id is the first entry of the curve's Curve list, or "" when that list is null.
            if (curve.Curve != null)
            {
                id = curve.Curve[0];
            }

            if (layer.type == global::cwUDTDEF.clsLayer.layerType.ltDielectric)
            {
                // The first dielectric curve of a ToUDTLayers run clears the board's existing
                // extrusions. The ref flag is then turned off so later curves add to the cleared
                // board.
                if (clearBoardGeometry)
                {
                    udtObj.Boards[0].Shape.Extrusions = null;
                    udtObj.Boards[0].Shape.nExtrusions = 0;
                    clearBoardGeometry = false;
                }
                return udtObj.Boards[0];
            }

            // Cutout curves are not new objects. The caller adds them as extrusions on the
            // previous object.
            if (id.ToUpper().Contains("CUTOUT"))
            {
                return prevObj;
            }

            if (id.ToUpper().StartsWith("PAD") || stratum.IsPadsLayer(Namespaces.EDMDSchemaVersion.v20))
            {
                global::cwUDTDEF.clsPad udtPadObj = null;
                string name;

                EDMDCartesianPoint[] points = GetPointsFromCurve(curve, out name);

                // An existing pad at the same start point and with the same name is reused, so
                // repeated shapes do not add duplicate pads.
                udtPadObj = (global::cwUDTDEF.clsPad)GetObjectFromPoints(global::cwUDTDEF.clsBaseComponent.ComponentType.ctPad,
                                                                         udtObj, points, name);

                if (udtPadObj == null)
                    udtPadObj = udtObj.Boards[0].AddPad();

                // The shape element's description is preferred as the name. The curve id is used
                // only when the description is empty.
                if (stratum.ShapeElementObj != null)
                {
                    udtPadObj.Name = stratum.ShapeElementObj.Description;
                }
                if (String.IsNullOrEmpty(udtPadObj.Name))
                {
                    udtPadObj.Name = id;
                }

                if (udtPadObj.Name != "" && udtPadObj.Name.Contains("PIN_NUMBER"))
                {
                    // The pin id is taken from the text after "PIN_NUMBER" plus one more
                    // character, with quotes removed. The part before its last dot names the item
                    // instance that gives the pad's rotation and centre. An id without a dot names
                    // no item instance.
                    udtPadObj.AssPinID = udtPadObj.Name.Substring(udtPadObj.Name.IndexOf("PIN_NUMBER") + 11).Replace("\"", "");
                    // Example: Name "PIN_NUMBER=\"U1.3\"" gives AssPinID "U1.3". The item instance
                    // looked up is "U1".
                    EDMDItemInstance item = udtPadObj.AssPinID.LastIndexOf(".") < 0 ? null : GetItemInstanceByName(udtPadObj.AssPinID.Substring(0, udtPadObj.AssPinID.LastIndexOf(".")), this.Items());

                    if (item != null)
                    {
                        udtPadObj.Shape.Rotation = item.GetRotation(AngularUnitsEnum.Degs);
                        // The item's position, converted to metric, is returned through
                        // centreX/centreY.
                        centreX = item.GetX(mUnits, UnitsEnum.Metric);
                        centreY = item.GetY(mUnits, UnitsEnum.Metric);
                    }
                }


                layer.AddExistingPad(udtPadObj);
                // Layer 0 marks the object as bottom. Every other layer number counts as top.
                udtPadObj.OnTop = layer.number != 0;
                return udtPadObj;
            }




            // && binds tighter than ||. A "TRACE" id always makes a trace, while a trace layer
            // needs copper thickness as well.
            if (id.ToUpper().StartsWith("TRACE") || stratum.IsTraceLayer(Namespaces.EDMDSchemaVersion.v20) && ifCopper)
            {
                global::cwUDTDEF.clsTrace udtTraceObj = null;

                udtTraceObj = udtObj.Boards[0].AddTrace();

                if (stratum.ShapeElementObj != null)
                {
                    udtTraceObj.Name = stratum.ShapeElementObj.Description;
                }
                if (String.IsNullOrEmpty(udtTraceObj.Name))
                {
                    udtTraceObj.Name = id;
                }


                udtTraceObj.OnTop = layer.number != 0;
                layer.AddExistingTrace(udtTraceObj);
                return udtTraceObj;
            }

            // Any curve with zero thickness that reached this point becomes a filled area,
            // whatever its id.
            if (id.ToUpper().StartsWith("FILLEDAREA") || ifCopper == false)
            {
                global::cwUDTDEF.clsFilledArea udtFilledAreaObj = null;

                udtFilledAreaObj = udtObj.Boards[0].AddFilledArea();

                udtFilledAreaObj.Name = id;

                udtFilledAreaObj.OnTop = layer.number != 0;
                layer.AddExistingFilledArea(udtFilledAreaObj);
                return udtFilledAreaObj;
            }

            return null;
        }


        /// <summary>
        /// Adds one stratum per dielectric or conductive layer, with the layers stacked in array
        /// order. Each lower bound is the previous upper bound, and each height is converted from
        /// metric to the requested units. Other layer types still add their height to the stack but
        /// create no stratum.
        /// </summary>
        public EDMDStratum[] FromUDTLayers(global::cwUDTDEF.clsLayer[] udtLayers, EDMDBase.UnitsEnum units, bool baseLine, Namespaces.EDMDSchemaVersion version)
        {
            double lower, upper;
            int max;

            lower = 0;
            upper = 0;

            if (udtLayers != null)
            {
                max = udtLayers.Length - 1;
                for (int ii = 0; ii <= max; ii++)
                {
                    lower = upper;

                    // Example with metric output and heights 0.035, 1.5, 0.035: the bounds come
                    // out as 0–0.035, 0.035–1.535 and 1.535–1.57.
                    upper = upper + EDMDBase.ConvertUnits(udtLayers[ii].height, EDMDBase.UnitsEnum.Metric, units);

                    if (udtLayers[ii].type == cwUDTDEF.clsLayer.layerType.ltDielectric)
                    {
                        // Ids are "LAYER_" plus the array index. The index and the last index are
                        // passed along with the bounds.
                        this.AddStratum(EDMDStratum.CreateDielectricStratum("LAYER_" + ii.ToString(), ii, max, lower, upper, units, udtLayers[ii].name));
                    }
                    else if (udtLayers[ii].type == cwUDTDEF.clsLayer.layerType.ltConductive)
                    {
                        this.AddStratum(EDMDStratum.CreateConductiveStratum("LAYER_" + ii.ToString(), ii, max, lower, upper, units, udtLayers[ii].name));
                    }

                }
            }
            return this.Stratums();
        }

        /// <summary>
        /// Creates a data set for one revision: units, system and revision status first, then the
        /// board conversion. The previous change object from the revision is carried over when
        /// present.
        /// </summary>
        public static EDMDDataSetBody FromUDT(string boardName, cwUDTDEF.clsRevision objRev, UnitsEnum units, AngularUnitsEnum angUnits, bool baseLine, 
                                                Namespaces.EDMDSchemaVersion version, string scope, ref string boardId, ref EDMDChanges changes)
        {
            EDMDDataSetBody ret = new EDMDDataSetBody();

            ret.version = version;
            ret.SetUnits(units);
            ret.System = new EDMDSystem(scope, "SOLIDWORKS");

            ret.revStatus = objRev.GetRevisionStatus(false);
            if (objRev.EDMDChangeObject != null)
                ret.mPreviousChanges = (EDMDChanges)objRev.EDMDChangeObject;

            // A failure inside the board conversion is shown in a message box, and the partly
            // filled data set is still returned.
            try
            {
                ret.FromUDTBoard(boardName, objRev, units, angUnits, baseLine, version, scope, ref boardId, ref changes);
            }
            catch (Exception ex)
            {
                global::System.Windows.Forms.MessageBox.Show("FromUDT error: " + ex.ToString());
            }


            // The revision owner is set as the actor on the change set when one is supplied.
            if (changes != null)
                changes.SetActor(objRev.Owner);

            return ret;
        }

        public void SetUnits(EDMDBase.UnitsEnum units)
        {
            mUnits = units;
        }

        #endregion FromUDT

        #region Methods

        /// <summary>
        /// Collects items from the data set on the first call and caches them. If none are found,
        /// mItems stays null and the search runs again on the next call.
        /// </summary>
        public EDMDItem[] Items()
        {
            if (mItems == null)
            {
                // Array.Resize on a null field creates a new array of that length, which the copy
                // then fills.
                object[] items = EDMD.Common.GetObjectsOfType(new EDMDItem[1].GetType(), this);
                if (items != null && items.Length > 0)
                {
                    global::System.Array.Resize(ref mItems, items.Length);
                    global::System.Array.Copy(items, mItems, items.Length);
                }
            }
            return this.mItems;
        }

        /// <summary>
        /// Same lazy caching as Items, for external sources.
        /// </summary>
        public EDMDExternalSource[] ExternalSources()
        {
            if (mExtSources == null)
            {

                object[] extSources = (object[])EDMD.Common.GetObjectsOfType(new EDMDExternalSource[1].GetType(), this);
                if (extSources != null && extSources.Length > 0)
                {
                    global::System.Array.Resize(ref mExtSources, extSources.Length);
                    global::System.Array.Copy(extSources, mExtSources, extSources.Length);
                }
            }
            return mExtSources;
        }

        /// <summary>
        /// Same lazy caching for strata. Once OrderAndMergeStratums has assigned mStratums, this
        /// returns the reordered list.
        /// </summary>
        public EDMDStratum[] Stratums()
        {
            if (mStratums == null)
            {

                object[] stratums = (object[])EDMD.Common.GetObjectsOfType(new EDMDStratum[1].GetType(), this);
                if (stratums != null && stratums.Length > 0)
                {
                    global::System.Array.Resize(ref mStratums, stratums.Length);
                    global::System.Array.Copy(stratums, mStratums, stratums.Length);
                }
            }
            return mStratums;
        }

        #endregion Methods
    }
}
