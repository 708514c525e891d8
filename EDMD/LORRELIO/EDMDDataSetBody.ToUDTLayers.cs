/*
 * Converts the parsed EDMD data set into the UDT model: stack-up layers, the extrusions that
 * belong to each stratum, and vias. ToUDTLayers walks the strata in their stored order and opens
 * one layer for each distinct lower bound. ToUDTLayers_New first reads the layer list from the
 * stack-up assembly in the baseline XML file, then converts strata. Either way, the composite
 * curves in each stratum's defining curve sets become extrusions on components returned by
 * AddObjectFromCompositeCurve. A curve whose end point touches the previous curve is appended to
 * the same extrusion instead of starting a new object. ToUDTVias_New reads the lower and upper
 * bounds already stored on udtObj.Layers, so the layer list must be filled before it runs.
 */
using EDMD;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Xml;
using System.Xml.Serialization;
using belbeLor;
using cwUDTDEF;
using cwOPTDEF;
using cwLanguage;

namespace LORRELIO
{
    public partial class EDMDDataSetBody : EDMDBase
    {
        #region Vias
        /// <summary>
        /// Removed when the file is imported as in older builds of file returnd Extrusions. Revised this to traces instead
        /// </summary>
        /// <param name="udtObj"></param>
        public void ToUDTVias_New(cwUDTDEF.clsUDTDEF udtObj)
        {
            //ShapeElement using templates doesnt contain actual points for both extrusions.
            //Stratum node no longer has any points and just refernces 
            //Below code is written according to the new files.

            EDMDShapeElement EDMDShape = null;
            EDMDCurveSet2d EDMDCurve2D = null;
            EDMDCompositeCurve[] compositeCurves = null;

            //indexing layers
            int lowerIndex = 0;
            // These two indexes are declared once, outside the feature loop, and are not reset for
            // each feature. A via whose bounds match no layer therefore keeps the indexes found
            // for the previous via, or 0 for the first one.
            int upperIndex = 0;

            //Board Objects
            cwUDTDEF.clsVia udtVia = null;
            cwUDTDEF.clsExtrusion udtExt = null;

            // InterStratumFeatures() is called again by the foreach, so the null test only
            // protects the enumeration when the accessor returns null.
            if (InterStratumFeatures() != null)
            {
                foreach (EDMDInterStratumFeature interStratumFeature in InterStratumFeatures())
                {
                    // Only plated cutouts are converted here. Every other inter-stratum feature
                    // type is skipped without any output.
                    if (interStratumFeature.InterStratumFeatureType == StringEnum.GetStringValue(EDMDInterStratumFeature.EDMDInterStratumFeatureTypeEnum.PlatedCutout))
                    {
                        EDMDShape = GetShapeById(interStratumFeature.ShapeElement);
                        if (EDMDShape.ShapeElementType != null)
                        {
                            // The shape type is upper-cased before the test, so "via", "Via" and
                            // "VIA" all match anywhere in the string.
                            if (EDMDShape.ShapeElementType.ToUpper().Contains("VIA"))                              //for proper SDroute data file should have via in name,sample 50-50-Via
                            {
                                // The via outline and its z range both come from this defining
                                // curve set. When it is null, no via is created.
                                EDMDCurve2D = EDMDShape.GetDefiningShapeCurveSet(CurveSet2ds());

                                if (EDMDCurve2D != null)
                                {
                                    // The tolerance is in the same units as the layer bounds. For
                                    // example, a layer lower bound of 0.035 and a curve lower
                                    // bound of 0.04 differ by 0.005, which is below 0.01, so that
                                    // layer matches.
                                    double tol = 0.01;
                                    // double.Parse uses the current culture and throws on text
                                    // that is not numeric. Nothing in this method catches the
                                    // exception.
                                    double lowerBound = double.Parse(EDMDCurve2D.LowerBound.Value);
                                    double upperbound = double.Parse(EDMDCurve2D.UpperBound.Value);
                                    // The search stops at the first layer whose lower bound is
                                    // within tolerance, so with overlapping layers the lowest
                                    // index wins.
                                    for (int iLayer = 0; iLayer < udtObj.Layers.Length; iLayer++)
                                    {
                                        if (Math.Abs(udtObj.Layers[iLayer].lowerBound - lowerBound) < tol)
                                        {
                                            lowerIndex = iLayer;
                                            break;
                                        }
                                    }


                                    // The upper index is found on its own, by matching layer upper
                                    // bounds. Because of this, a via can run from one layer to a
                                    // different layer.
                                    for (int iLayer = 0; iLayer < udtObj.Layers.Length; iLayer++)
                                    {
                                        if (Math.Abs(udtObj.Layers[iLayer].upperBound - upperbound) < tol)
                                        {
                                            upperIndex = iLayer;
                                            break;
                                        }
                                    }

                                    // Without composite curves there is no outline, and no via is
                                    // added even though the layer indexes were already computed.
                                    compositeCurves = GetCompositeCurves(EDMDCurve2D);
                                    if (compositeCurves != null)
                                    {
                                        // Every via is added to the first board. Boards[0] must
                                        // exist.
                                        udtVia = udtObj.Boards[0].AddVia();
                                        udtExt = udtVia.Shape.AddExtrusion();

                                        EDMDTransformation transformation = null;
                                        // The item lookup runs only when the new via has no name
                                        // yet. Otherwise it keeps the name and position that
                                        // AddVia gave it.
                                        if (udtVia.Name == "")
                                        {
                                            foreach (EDMDItem item in Items())
                                            {
                                                // The "single" item whose Shape refers to this
                                                // feature's id supplies the via name. Its
                                                // Identifier.Number is used directly.
                                                if (item.ItemType == "single" && item.Shape == interStratumFeature.id)
                                                {
                                                    //Board Outline Shape
                                                    udtVia.Name = item.Identifier.Number;

                                                    //Find associated shape Item
                                                    foreach (EDMDItem outlineItem in Items())
                                                    {
                                                        // The "assembly" item whose instance points at that
                                                        // single item supplies the via ID and the placement
                                                        // used below.
                                                        if (outlineItem.ItemType == "assembly" && outlineItem.ItemInstance != null && outlineItem.ItemInstance.Item == item.id)
                                                        {
                                                            udtVia.ID = outlineItem.Identifier.Number;
                                                            transformation = outlineItem.ItemInstance.Transformation;
                                                            break;
                                                        }
                                                    }

                                                    // Only the first matching single item is used. Later
                                                    // items with the same shape are ignored.
                                                    break;
                                                }
                                            }
                                        }


                                        ShapeFromCompositeCurves_New(compositeCurves, udtExt, null);

                                        // The z extent is copied from the matched layers: the
                                        // bottom of the lower layer and the top of the upper
                                        // layer.
                                        udtExt.zMin = udtObj.Layers[lowerIndex].lowerBound;
                                        udtExt.zMax = udtObj.Layers[upperIndex].upperBound;

                                        // When no assembly instance was found, transformation
                                        // stays null and the via position is left as created.
                                        if (transformation != null)
                                        {
                                            udtVia.Xpos = double.Parse(transformation.dx.Value);
                                            udtVia.Ypos = double.Parse(transformation.dy.Value);
                                        }

                                        udtExt.zMaxDef = cwUDTDEF.clsExtrusion.enmZdefinition.fromLayer;
                                        // default(enmZdefinition) is the enum member whose value
                                        // is 0, while zMax is explicitly defined from the layer.
                                        udtExt.zMinDef = default(cwUDTDEF.clsExtrusion.enmZdefinition);
                                        udtExt.zMaxLayer = upperIndex;
                                        udtExt.zMinLayer = lowerIndex;
                                        udtVia.OnTop = true;
                                        udtVia.Shape.OnTop = true;

                                        // This runs after the extrusion geometry and positions are
                                        // set, because it works from the finished via.
                                        SetXYPosAndZeroCentre(udtVia);

                                        // The via is passed on together with the complete layer
                                        // array.
                                        AddViaToTraces(udtObj.Layers, udtVia);
                                    }

                                }
                            }
                        }

                    }
                }
            }


        }


        #endregion Vias

        #region Common functions

        /// <summary>
        /// Method to check whether curve1 end points connected to curve2
        /// This method doest check for curves with 2 end points
        /// </summary>
        /// <param name="c1"></param>
        /// <param name="c2"></param>
        private bool AreCurvesConnected_New(EDMDCompositeCurve c1, EDMDCompositeCurve c2)
        {
            // retValue is never changed. The only true result comes from the end-point loop below.
            bool retValue = false;
            // teardrop stays true unless both curves exist and both carry a polyline object. Only
            // in that polyline-to-polyline case is the arc requirement below lifted.
            bool teardrop = true;

            if (c1 != null && c2 != null)
            {
                if (c1.polyLineObj != null && c2.polyLineObj != null)
                {
                    teardrop = false;
                }
            }
            // Null curves always give false. The first curve of a set has no predecessor, so it is
            // never treated as connected.
            if (teardrop)
            {
                if (c1 == null || c2 == null)
                {
                    return false;
                }
            }
            // For example, a previous polyline followed by an arc passes this test, and two bare
            // polylines are handled by the branch above. Two curves with neither an arc nor two
            // polylines give false.
            if (teardrop && c1.angleObj == null && c2.angleObj == null)
            {
                return false;
            }
            // Return false if Either one is a circle
            if (c1.circleCentreObj != null || c2.circleCentreObj != null)
                return false;

            // Points are resolved from the shared cartesian point table. A curve with no
            // resolvable points is never connected.
            EDMDCartesianPoint[] points1 = c1.GetPoints(CartesianPoints());
            EDMDCartesianPoint[] points2 = c2.GetPoints(CartesianPoints());


            if (points1 == null || points2 == null)
                return false;

            // Only the first and last points of each curve take part, so curves that touch only at
            // interior points are not joined.
            foreach (EDMDCartesianPoint point1 in points1)
            {
                if (point1 == points1[0] || point1 == points1[points1.Length - 1])
                {
                    foreach (EDMDCartesianPoint point2 in points2)
                    {
                        if (point2 == points2[0] || point2 == points2[points2.Length - 1])
                        {
                            // Coordinates are compared exactly as stored, with no tolerance. For
                            // example, c1 ending at (5,2) and c2 starting at (5,2) gives true,
                            // while (5,2) against (5.0001,2) gives false.
                            if (point1.X.Value == point2.X.Value && point1.Y.Value == point2.Y.Value)
                                return true;
                        }
                    }
                }
            }

            return retValue;


        }

        /// <summary>
        /// Method to check whether curve1 end points connected to curve2
        /// This method doest check for curves with 2 end points
        /// </summary>
        /// <param name="c1"></param>
        /// <param name="c2"></param>
        private bool AreCurvesConnected(EDMDCompositeCurve c1, EDMDCompositeCurve c2)
        {
            // Unlike AreCurvesConnected_New, this version needs at least one of the curves to be
            // an arc, so two polylines are never joined here.
            bool retValue = false;

            if (c1 == null || c2 == null)
                return false;

            // Return false if the curve is not of type Angle/Arc
            if (c1.angleObj == null && c2.angleObj == null)
                return false;

            // Return false if Either one is a circle
            if (c1.circleCentreObj != null || c2.circleCentreObj != null)
                return false;

            // Both point arrays come from the same cartesian point table used by
            // AreCurvesConnected_New.
            EDMDCartesianPoint[] points1 = c1.GetPoints(CartesianPoints());
            EDMDCartesianPoint[] points2 = c2.GetPoints(CartesianPoints());


            if (points1 == null || points2 == null)
                return false;

            // Same end-point test as AreCurvesConnected_New: only first and last points, with
            // exact coordinate equality.
            foreach (EDMDCartesianPoint point1 in points1)
            {
                if (point1 == points1[0] || point1 == points1[points1.Length - 1])
                {
                    foreach (EDMDCartesianPoint point2 in points2)
                    {
                        if (point2 == points2[0] || point2 == points2[points2.Length - 1])
                        {
                            if (point1.X.Value == point2.X.Value && point1.Y.Value == point2.Y.Value)
                                return true;
                        }
                    }
                }
            }

            return retValue;


        }

        /// <summary>
        /// Interstatum lower bound, upper bound will not be correct as interstartum features are done..
        /// Arrange the upper bound and lower bound based on the stratums cu_layer
        /// </summary>
        private void ArrangeStratumFromCopperData()
        {
            // boardFinalTop ends up as the upper bound of the last bottom-surface stratum, in
            // enumeration order, that has a positive upper bound. If there is none, it stays 0.
            double boardFinalTop;
            boardFinalTop = 0;
            foreach (EDMDStratum stratum in Stratums())
            {
                if ((stratum.OnBottomSurface()) && ((stratum.GetUpperBound()) > 0))
                {
                    boardFinalTop = stratum.GetUpperBound();
                }

            }

            // The second pass needs boardFinalTop from the first pass to be complete before it
            // starts.
            foreach (EDMDStratum stratum in Stratums())
            {
                int layerNumber = 0;
                // A dielectric with no item instance is placed on top of the bottom copper. An
                // upper bound of 0 counts as unset and is replaced by the board height.
                if (stratum.ItemInstanceObj == null && stratum.IsDielectric())
                {
                    stratum.SetLowerBound(boardFinalTop);
                    if (stratum.GetUpperBound() == 0)
                        stratum.SetUpperBound(GetBoardHeight());
                    // continue skips the user-property lookup below, which reads ItemInstanceObj.
                    continue;
                }


                //0) Get foreign layer properties
                foreach (EDMDUserProperty up in stratum.ItemInstanceObj.UserProperty)
                {
                    if (up.Key.ObjectName == "IDX_COPPER_LAYER_INDEX")
                    {
                        layerNumber = int.Parse(up.GetValue());

                        break;
                    }
                }


                // A layer number of 0 means the property was absent, or was 0; either way the
                // stratum keeps its current bounds.
                if (layerNumber != 0)
                {
                    if (EDMDMain.IDXLayerVsLowerAndUpperBoundMap.ContainsKey(layerNumber))
                    {
                        // The map entry holds the lower bound at index 0 and the upper bound at
                        // index 1.
                        double[] values = EDMDMain.IDXLayerVsLowerAndUpperBoundMap[layerNumber];

                        stratum.SetLowerBound(values[0]);
                        stratum.SetUpperBound(values[1]);
                    }
                }
            }
        }
        /// <summary>
        /// Orders the Stratums so that newstratum[0] is the Top bonding glu. Also adjusts any
        /// Prepreg layers that have bonding layers as their neighbours
        /// </summary>
        private void OrderAndMergeStratums()
        {
            // The result puts bottom coppers first, then the dielectrics, then the top
            // coppers. Each group is shifted so that it sits directly on the one below.
            EDMDStratum[] diels = null;
            EDMDStratum[] coppers = null;
            EDMDStratum[] newstratum = null;
            ArrayList objs = new ArrayList();
            EDMDStratum strat = null;
            EDMDStratum stratOn = null;
            // botbond carries the running top of the stack as the groups are placed. topbond ends
            // as the upper bound of the last top copper that has nonzero thickness.
            double min = 0, diff, topbond = 0, botbond = 0;

            // 1) Place the stratums in order of z definition
            foreach (EDMDStratum stratum in Stratums())
            {
                // Strata are split into dielectrics and coppers (anything not dielectric), keeping
                // their enumeration order.
                if (stratum.IsDielectric())
                    EDMD.Common.AddItem(ref diels, stratum, "", false);
                else
                    EDMD.Common.AddItem(ref coppers, stratum, "", false);
            }

            // Order the Diels
            if (diels != null)
            {
                // This is a selection pass: each round takes the not-yet-taken stratum with the
                // lowest lower bound. min is reset at the start of every round.
                while (objs.Count < diels.Length)
                {
                    strat = null;
                    min = double.MaxValue;
                    foreach (EDMDStratum stratum in diels)
                    {
                        // The test uses <=, so on equal lower bounds the later array element is
                        // taken first. For example, lower bounds 0.2, 0.0, 0.2 give the order:
                        // element 1, element 2, element 0.
                        if (!objs.Contains(stratum) && stratum.GetLowerBound() <= min)
                        {
                            strat = stratum;
                            min = stratum.GetLowerBound();
                        }
                    }
                    objs.Add(strat);
                }
            }

            // ArrayList.ToArray returns an empty array rather than null. When there are no
            // dielectrics, diels is empty and the merge loop below runs zero times.
            diels = (EDMDStratum[])objs.ToArray(typeof(EDMDStratum));
            objs.Clear();
            min = 0;

            // Order the coppers
            if (coppers != null)
            {
                // Each round finds the lowest remaining lower bound. A bottom-surface stratum is
                // preferred, though. For example, a bottom copper at 0.1 seen before a top copper
                // at 0.0 is chosen, because strat is already set when the loop ends.
                while (objs.Count < coppers.Length)
                {
                    strat = null;
                    stratOn = null;
                    min = double.MaxValue;
                    foreach (EDMDStratum stratum in coppers)
                    {
                        if (!objs.Contains(stratum) && stratum.GetLowerBound() <= min)
                        {
                            if (stratum.OnBottomSurface())
                            {
                                strat = stratum;
                                min = stratum.GetLowerBound();
                            }
                            else
                            {
                                stratOn = stratum;
                                min = stratum.GetLowerBound();

                            }
                        }
                    }
                    // The non-bottom candidate is used only when no bottom-surface stratum lowered
                    // min during this round.
                    if (strat == null)
                        strat = stratOn;
                    objs.Add(strat);
                }
            }
            // coppers is never null after this line, for the same reason as diels, so the
            // following null tests always pass.
            coppers = (EDMDStratum[])objs.ToArray(typeof(EDMDStratum));
            if (coppers != null)
            {
                foreach (EDMDStratum stratum in coppers)
                {
                    if (stratum == null || !stratum.OnBottomSurface())
                        continue;
                    // A bottom copper with an upper bound of 0 does not move botbond, so botbond
                    // is the top of the last bottom copper that has a real upper bound.
                    if (stratum.GetUpperBound() != 0)
                        botbond = stratum.GetUpperBound();
                    EDMD.Common.AddItem(ref newstratum, stratum, "LAYER_", true);
                }
                foreach (EDMDStratum stratum in coppers)
                {
                    if (stratum == null || !stratum.OnBottomSurface())
                        continue;
                    // Every bottom copper is given the same top, so they all end at the surface
                    // where the dielectrics start.
                    stratum.SetUpperBound(botbond);
                }

            }
            // Each dielectric is merged into the stack in turn, starting on the layer below it.
            if (diels != null)
            {
                // The dielectrics arrive in ascending lower-bound order. Each one is moved to sit
                // on botbond while keeping its thickness.
                foreach (EDMDStratum diel in diels)
                {
                    // The option only decides which name prefix is passed to AddItem when the
                    // dielectric is appended.
                    if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                    {
                        EDMD.Common.AddItem(ref newstratum, diel, "", true);
                    }
                    else
                    {
                        EDMD.Common.AddItem(ref newstratum, diel, "LAYER_", true);
                    }
                    // Worked example: botbond 0.035 and a dielectric from 0.0 to 0.2 give diff
                    // 0.035. The dielectric becomes 0.035 to 0.235, and botbond becomes 0.235.
                    diff = botbond - diel.GetLowerBound();
                    diel.SetLowerBound(botbond);

                    // An upper bound of 0 counts as unset. It is replaced with the board height
                    // before the shift is added.
                    if (diel.GetUpperBound() == 0)
                        diel.SetUpperBound(GetBoardHeight());

                    diel.SetUpperBound(diel.GetUpperBound() + diff);
                    botbond = diel.GetUpperBound();
                }
            }

            if (coppers != null)
            {
                foreach (EDMDStratum stratum in coppers)
                {
                    if (stratum == null || stratum.OnBottomSurface())
                        continue;
                    // Top coppers are shifted onto the top of the dielectrics in the same way,
                    // keeping their thickness.
                    diff = botbond - stratum.GetLowerBound();
                    stratum.SetLowerBound(botbond);
                    stratum.SetUpperBound(stratum.GetUpperBound() + diff);
                    // A copper of zero thickness does not update topbond.
                    if (stratum.GetLowerBound() != stratum.GetUpperBound())
                        topbond = stratum.GetUpperBound();
                    EDMD.Common.AddItem(ref newstratum, stratum, "LAYER_", true);
                }
                foreach (EDMDStratum stratum in coppers)
                {
                    if (stratum == null || stratum.OnBottomSurface())
                        continue;
                    // Every top copper gets topbond as its upper bound, so all of them end at the
                    // same surface.
                    stratum.SetUpperBound(topbond);
                }
            }

            // Both stored stratum arrays now refer to the merged order. They are null when there
            // were no strata.
            Stratum5 = newstratum;
            mStratums = newstratum;



        }

        #endregion Common functions
        #region To UDT methods

        /// <summary>
        /// Builds the layer list and layer geometry from the strata in stored order. One layer is
        /// created for each distinct stratum lower bound, and each defining curve set becomes
        /// extrusions on that layer. When the result has exactly one layer, boardHeight, if
        /// nonzero, replaces that layer's height.
        /// </summary>
        public void ToUDTLayers(cwUDTDEF.clsUDTDEF udtObj, double boardHeight)
        {

            clsLayer udtLayer = null;
            clsExtrusion udtExt = null;
            int nExts = 0;
            double xc = 0;
            double yc = 0;
            bool doArc = true;
            bool isPad = false;
            bool newExtrusion = true;
            EDMDCompositeCurve[] compositeCurves = null;
            EDMDCurveSet2d curveSet = null;
            EDMDCompositeCurve prevComposCurve = null;
            bool curvesConnected = false;
            int iLayer = 0;
            int principle_nLayers = 0;
            // The entries are boxed doubles added in the same order as the layers. The index of a
            // bound in this list is therefore the index of its layer in udtObj.Layers.
            ArrayList usedLowerBoundValues = new ArrayList();

            // compType is refreshed for each stratum from its layer type. It is used only to build
            // the extrusion name.
            clsBaseComponent.ComponentType compType = clsBaseComponent.ComponentType.ComponentType_PCB;
            

            if (Stratums() != null)
            {
                // Existing layers are discarded, so layer numbering restarts from 0 on every call.
                udtObj.Layers = null;
                udtObj.nLayers = 0;
                // Set the layers
                foreach (EDMDStratum stratum in Stratums())                     
                {
                    // These counters are per stratum: nExts counts the extrusions made for the
                    // current stratum, and principle_nLayers selects its next shape.
                    newExtrusion = true;
                    nExts = 0;
                    principle_nLayers = 0;

                    stratum.StratumTechnologyObj = GetStratumTech(stratum.StratumTechnology);
                    // Shape index 0 is the stratum's first shape. Further shapes are fetched at
                    // the end of each curve-set pass.
                    stratum.ShapeElementObj = GetShape(stratum, 0);

                    clsBaseComponent udtObj2 = null;

                    // A stratum without a shape element creates no layer and no geometry.
                    if (stratum.ShapeElementObj != null)
                    {
                        // NOTE: BaseLine 4.1 doesn't support more than one defining curve !!!!!!
                        // i.e. GetDefiningShapeCurveSet returns first defining curve

                        curveSet = stratum.ShapeElementObj.GetDefiningShapeCurveSet(CurveSet2ds());
                        // Strata that share a lower bound (matched by exact double equality) share
                        // one layer. For these, udtLayer is the layer created for the earlier
                        // stratum with that bound.
                        if (!usedLowerBoundValues.Contains(stratum.GetLowerBound()))
                        {
                            // The layer number passed in is the next free index, so layer numbers
                            // follow the order in which new lower bounds are met.
                            udtLayer = stratum.ToUDTLayer(iLayer, mUnits);
                            // AddLayer grows the array first, so slot iLayer exists before it is
                            // overwritten with the converted layer.
                            udtObj.AddLayer();
                            udtObj.Layers[iLayer] = udtLayer;
                            usedLowerBoundValues.Add(stratum.GetLowerBound());
                            iLayer++;
                        }
                        else
                        {
                            udtLayer = udtObj.Layers[usedLowerBoundValues.IndexOf(stratum.GetLowerBound())];
                        }
                        if (udtLayer.type == clsLayer.layerType.Dielectric)  //if Dielectric then componenttype is regiontype
                            compType = clsBaseComponent.ComponentType.ComponentType_PCBregion;
                        else
                            compType = clsBaseComponent.ComponentType.ComponentType_PCB;

                        // Each pass handles one shape: 0, 1, 2 and so on. The loop ends when
                        // GetShape returns no further shape or the shape has no defining curve
                        // set.
                        while (curveSet != null) // No more defining shapes  // Multiple Defining shapes handling
                        {
                            compositeCurves = GetCompositeCurves(curveSet);

                            if (compositeCurves == null)
                            {
                                // A dielectric curve set with no composite curves only raises the
                                // first board extrusion's top layer to this layer's number.
                                if (udtLayer.type == clsLayer.layerType.Dielectric && udtObj.Boards[0] != null)
                                {
                                    if (udtObj.Boards[0].Shape.nExtrusions > 0)
                                        udtObj.Boards[0].Shape.Extrusions[0].zMaxLayer = udtLayer.number;
                                }
                            }
                            else
                            {
                                // Create Extrusion                   
                                foreach (EDMDCompositeCurve compCurve in compositeCurves)
                                {
                                    // This resolves the polyline, arc and circle objects that the
                                    // connection test and ShapeFromCompositeCurve read, so it must
                                    // run before both.
                                    compCurve.GetCurveObject(PolyLines(), Arc, CircleCentres());
                                    // prevComposCurve is null for the first curve of every set, so
                                    // that curve always starts a new object.
                                    curvesConnected = AreCurvesConnected(prevComposCurve, compCurve);

                                    if (!curvesConnected)
                                    {
                                        // A new component is made only for a curve that does not
                                        // join the previous one. A joined curve reuses udtObj2 and
                                        // udtExt, so its segments go into the same extrusion.
                                        udtObj2 = AddObjectFromCompositeCurve(udtObj, compCurve, udtLayer, ref doArc, udtObj2, stratum, ref xc, ref yc);
                                    }
                                    if (udtObj2 != null)        //the only time it is null is if its not a SM or CC so useless
                                    {
                                        isPad = udtObj2.Type == clsBaseComponent.ComponentType.ComponentType_Pad;

                                        // With this option on, a pad above layer 1 gets no new
                                        // extrusion. Its existing extrusions are stretched up to
                                        // this layer instead.
                                        if (isPad && cwOPTDEF.clsOptions.Instance.PADSOnlyTopAndBottomLayers && udtLayer.number > 1)
                                        {
                                            foreach (clsExtrusion udtextrusion in udtObj2.Shape.Extrusions)
                                            {
                                                udtextrusion.zMaxLayer = udtLayer.number;
                                            }
                                            // continue also skips setting prevComposCurve, so the
                                            // next curve is tested against the curve before this
                                            // pad.
                                            continue;
                                        }

                                        if (!curvesConnected)
                                        {
                                            udtExt = udtObj2.Shape.AddExtrusion();
                                            nExts++;
                                            // From the stratum's second extrusion on, newExtrusion
                                            // is false. For a pad, that makes the later extrusions
                                            // subtract from the first.
                                            if (nExts > 1)
                                                newExtrusion = false;
                                        }
                                        // This adds the curve's geometry to the current extrusion,
                                        // using the shape's description transformation.
                                        ShapeFromCompositeCurve(compCurve, udtExt, stratum.ShapeElementObj.ShapeDescriptionTransformation);
                                        udtExt.zMaxDef = clsExtrusion.enmZdefinition.fromLayer;
                                        udtExt.zMinDef = clsExtrusion.enmZdefinition.fromBelowLayer;
                                        udtExt.zMaxLayer = udtLayer.number;
                                        // Minimum and maximum both name this layer, so the
                                        // extrusion spans exactly one layer, measured from the
                                        // layer below.
                                        udtExt.zMinLayer = udtLayer.number;
                                        udtExt.Name = cwOPTDEF.clsOptions.Instance.GetCADFeatureName(ref compType) + " " + udtLayer.name;

                                        // Curves whose id contains CUTOUT also subtract, whatever
                                        // component they belong to.
                                        if ((isPad && !newExtrusion) || compCurve.ContainsId("CUTOUT", false))
                                            udtExt.ExtrudeType = clsExtrusion.enmExtrudeType.Subtract;

                                        // The polyline thickness is converted from the file units
                                        // to metric and used as the drawn line width.
                                        if (compCurve.polyLineObj != null)
                                            udtExt.LineWidth = ConvertUnits(compCurve.polyLineObj.GetThickness(), mUnits, UnitsEnum.Metric);

                                        // To close the unclosed Trace, add a final extrusion Line Segment....
                                        if (!udtExt.ClosedProfile && udtObj2.Type == clsBaseComponent.ComponentType.ComponentType_TraceDetail)
                                        {
                                            clsLineSegment udtLineSegExt = udtExt.AddLineSegment(0);
                                            udtLineSegExt.x1 = udtExt.LineSegments[udtExt.nLineSegments - 1].x2;
                                            udtLineSegExt.y1 = udtExt.LineSegments[udtExt.nLineSegments - 1].y2;
                                            udtLineSegExt.x2 = udtExt.LineSegments[0].x1;
                                            udtLineSegExt.y2 = udtExt.LineSegments[0].y1;
                                            udtLineSegExt.segType = clsLineSegment.enumsegType.segType_LINE;
                                        }

                                        // Layer owns component if component is on top
                                        udtObj2.Shape.OnTop = stratum.StratumSurfaceDesignation != StringEnum.GetStringValue(EDMDStratum.EDMDStratumSurfaceDesignationEnum.BottomSurface);
                                        // If there has been a rotation - do rotation around central point...
                                        if (udtObj2.Shape.Rotation != 0)
                                        {
                                            // Need to reverse rotation for component on bottom
                                            if (!udtObj2.Shape.OnTop)
                                                udtObj2.Shape.Rotation = -udtObj2.Shape.Rotation;

                                            // Revert to central point        
                                            udtExt.GetCentre(ref xc, ref yc);

                                            udtExt.Rotate(udtObj2.Shape.Rotation, xc, yc);
                                        }


                                    }
                                    prevComposCurve = compCurve;
                                }
                                // This reset means curves from different curve sets are never
                                // joined.
                                prevComposCurve = null;
                            }

                            principle_nLayers++;
                            // This fetches the next shape of the same stratum. A null shape ends
                            // the while loop.
                            stratum.ShapeElementObj = GetShape(stratum, principle_nLayers);
                            if (stratum.ShapeElementObj != null)
                                curveSet = stratum.ShapeElementObj.GetDefiningShapeCurveSet(CurveSet2ds());
                            else
                                curveSet = null;
                        }
                    }
                }

                // On a single-layer board, the caller's board height replaces the layer height
                // that the stratum gave.
                if (iLayer == 1 && boardHeight != 0)
                {
                    udtObj.Layers[0].height = boardHeight;
                }
            }
        }
        /// <summary>
        /// Builds the layer list from the stack-up items in the baseline XML file and then converts
        /// the matching strata into extrusions. When no baseline file is loaded, the layers are
        /// still cleared, but none are added.
        /// </summary>
        public void ToUDTLayers_New(cwUDTDEF.clsUDTDEF udtObj, double boardHeight)
        {

            clsLayer udtLayer = null;
            clsExtrusion udtExt = null;
            int nExts = 0;
            double xc = 0;
            double yc = 0;
            bool doArc = true;
            bool isPad = false;
            bool newExtrusion = true;
            EDMDCompositeCurve[] compositeCurves = null;
            EDMDCurveSet2d curveSet = null;
            EDMDCompositeCurve prevComposCurve = null;
            bool curvesConnected = false;
            int iLayer = 0;
            int principle_nLayers = 0;

            clsBaseComponent.ComponentType compType = clsBaseComponent.ComponentType.ComponentType_PCB;

            // In the second stage, only strata whose id equals tempband are converted.
            string tempband = "";

            //To Read Stack up order from baseLineFile
            XmlDocument xDoc = new XmlDocument();
            // With a null resolver, Load does not fetch external DTDs or entities that the file
            // refers to.
            xDoc.XmlResolver = null;
            // A baseline read from an archive (.idz) has no file of its own: no stack-up is read.
            if (iBaselineFile != "")
                xDoc.Load(iBaselineFile);

            // Matching is by the qualified name exactly as written in the file.
            // GetElementsByTagName returns an empty list, never null, so the block below always
            // runs.
            XmlNodeList nodeList = xDoc.GetElementsByTagName("foundation:Item");

            if (nodeList != null)
            {
                // Layers are rebuilt from scratch, and layerOrder indexes them from 0.
                udtObj.Layers = null;
                udtObj.nLayers = 0;

                foreach (XmlNode allNode in nodeList)
                {
                    // An item is taken as the stack-up definition only when all four flags end
                    // true: primary name, assembly type, StackupDefinition description, and a
                    // number containing "pcb".
                    bool itemLayer = false;
                    bool foundationType = itemLayer;
                    bool pdmItem = itemLayer;
                    bool systemNumber = itemLayer;
                    bool pdmItemChildNode1 = false;
                    bool pdmItemchild = false;
                    bool foundationDesc = false;
                    bool foundationName = false;

                    #region Check for StackUpDefinition

                    // The loop stops as soon as all four tags have been seen, or at the first tag
                    // whose value fails its test.
                    for (int i = 0; i < allNode.ChildNodes.Count; i++)  //Checkout loop
                    {
                        if (foundationName && pdmItemchild && foundationDesc && pdmItemChildNode1)
                            break;

                        string nodeName = allNode.ChildNodes[i].Name;
                        string nodeValue = allNode.ChildNodes[i].InnerText;

                        // Both names and values are lower-cased, so every test below is
                        // case-insensitive and matches a substring.
                        nodeName = nodeName.ToLower();
                        nodeValue = nodeValue.ToLower();

                        if (foundationName == false && nodeName.Contains("foundation:name"))
                        {
                            foundationName = true;
                            // For example, a name of "Primary Stackup" passes. Any name without
                            // "primary" ends the scan for this item.
                            if (!nodeValue.Contains("primary"))
                            {
                                break;
                            }
                            foundationType = true;

                        }
                        else if (pdmItemchild == false && nodeName.Contains("pdm:itemtype"))
                        {
                            pdmItemchild = true;

                            if (!nodeValue.Contains("assembly"))
                            {
                                break;
                            }
                            pdmItem = true;

                        }
                        else if (foundationDesc == false && nodeName.Contains("foundation:description"))
                        {
                            foundationDesc = true;

                            if (!nodeValue.Contains("stackupdefinition"))
                            {
                                break;
                            }
                            systemNumber = true;

                        }
                        else if (pdmItemChildNode1 == false && nodeName.Contains("pdm:identifier"))
                        {
                            pdmItemChildNode1 = true;

                            // Only the first identifier child whose name contains
                            // foundation:number is checked. Its value must contain "pcb".
                            for (int j = 0; j < allNode.ChildNodes[i].ChildNodes.Count; j++)     // pdm:identifier loop
                            {
                                string innerChildNode1 = allNode.ChildNodes[i].ChildNodes[j].Name;
                                string innerChildNode2 = allNode.ChildNodes[i].ChildNodes[j].InnerText;

                                string tempNodeName = innerChildNode1.ToLower();
                                innerChildNode2 = innerChildNode2.ToLower();

                                if (tempNodeName.Contains("foundation:number"))
                                {
                                    if (!innerChildNode2.Contains("pcb"))
                                    {
                                        break;
                                    }
                                    itemLayer = true;
                                    break;
                                }
                            }
                        }
                    }
                    #endregion

                    #region Find the Appropriate Layers_index and do query and add the layers in that order, this cannot be done in the previous step as the information is scattered in the zcad file.
                    // Item instances are read in document order, so the layer order is the order
                    // of the instances in the stack-up item.
                    if (foundationType && pdmItem && systemNumber && itemLayer)
                    {
                        int layerOrder = 0;
                        foreach (XmlNode childNodeA in allNode.ChildNodes)          //for our purpose this foreach loop is redundant and it will enter only once
                        {
                            string tempChildName = childNodeA.Name;
                            // Each child whose name contains pdm:iteminstance contributes at most
                            // one layer.
                            if (childNodeA.Name.ToLower().Contains("pdm:iteminstance"))
                            {

                                string iteminstanceID = "";

                                foreach (XmlNode innerChildNodeA in childNodeA.ChildNodes)
                                {
                                    // The first child whose name contains pdm:item gives the
                                    // referenced item id, lower-cased so it can be compared with
                                    // lower-cased attribute values.
                                    if (innerChildNodeA.Name.ToLower().Contains("pdm:item"))
                                    {
                                        iteminstanceID = innerChildNodeA.InnerText;
                                        iteminstanceID = iteminstanceID.ToLower();
                                        break;
                                    }
                                }
                                // All foundation:Item nodes are searched for the one whose id
                                // matches the instance.
                                foreach (XmlNode childNodeB in nodeList)
                                {
                                    if (childNodeB.Attributes != null)
                                    {
                                        bool itemInstanceAttribID = false;
                                        bool itemInstanceAttribIdCompare = false;

                                        // Only the first attribute whose name contains "id" is
                                        // compared. The id must match exactly.
                                        for (int i = 0; i < childNodeB.Attributes.Count; i++)     //check for all atrribIdd in nodelist
                                        {
                                            string attName_lower = childNodeB.Attributes[i].Name.ToLower();
                                            string attValue_lower = childNodeB.Attributes[i].Value.ToLower();

                                            if (attName_lower.Contains("id"))
                                            {
                                                itemInstanceAttribID = true;

                                                if (attValue_lower != iteminstanceID)
                                                {
                                                    break;
                                                }

                                                itemInstanceAttribIdCompare = true;
                                                break;
                                            }
                                        }

                                        if (itemInstanceAttribID & itemInstanceAttribIdCompare)
                                        {
                                            String layerType = "";
                                            String layerIndexName = "";
                                            // parameterX holds the upper bound, or a thickness;
                                            // parameterY holds the lower bound. Both stay 0 when
                                            // the value is absent or fails to parse.
                                            double parameterX = 0, parameterY = 0;
                                            clsLayer tempLayer;

                                            foreach (XmlNode cnL in childNodeB.ChildNodes)
                                            {
                                                string clName = cnL.Name;

                                                clName = clName.ToLower();


                                                if (clName.Contains("foundation:name"))
                                                {
                                                    // The item's name is kept as idxName on the layer.
                                                    layerIndexName = cnL.InnerText;
                                                }
                                                else if (clName.Contains("foundation:userproperty"))
                                                {
                                                    // Each user property must hold a key element with at
                                                    // least two children, and a value element as its
                                                    // second child. Any other layout throws, and nothing
                                                    // here catches it.
                                                    string iChildName = cnL.ChildNodes[0].ChildNodes[1].InnerText;
                                                    iChildName = iChildName.ToLower();


                                                    // <foundation:UserProperty>
                                                    //     <foundation: Key ObjMap = 'fhh0a' />
                                                    //     <foundation:Value>10000000111</foundation:Value>
                                                    //</ foundation:UserProperty >

                                                    //<xsapi:AttributeList ObjMapAlloc='' ObjMapLocator='' Id='fhh09'>
                                                    //    <xsapi:Attribute Name = 'xtobject__key__' Type='Binary'>10000000111</xsapi:Attribute>
                                                    //    <xsapi:Attribute Name = 'ci507fd40__layertype' Type='Enum'>Dielectric</xsapi:Attribute>
                                                    //    <xsapi:Attribute Name = 'ci507fd40__height' Type='String'>0.2</xsapi:Attribute>
                                                    //    <xsapi:Attribute Name = 'ci507fd40__upperband' Type='String'>630</xsapi:Attribute>
                                                    //    <xsapi:Attribute Name = 'ci507fd40__lowerband' Type='String'>-670</xsapi:Attribute>
                                                    //</xsapi:AttributeList>

                                                    if (iChildName.Contains("upperbound"))
                                                    {
                                                        // TryParse sets the output to 0 on failure and uses
                                                        // the current culture.
                                                        Double.TryParse(cnL.ChildNodes[1].InnerText, out parameterX);

                                                    }
                                                    else if (iChildName.Contains("lowerbound"))
                                                    {
                                                        Double.TryParse(cnL.ChildNodes[1].InnerText, out parameterY);

                                                    }
                                                    else if (iChildName.Contains("layertype"))
                                                    {

                                                        layerType = cnL.ChildNodes[1].InnerText;
                                                    }
                                                    else if (iChildName.Contains("thickness"))
                                                    {
                                                        // Thickness also writes parameterX, and whichever of
                                                        // upper bound and thickness comes later wins. For
                                                        // example, a thickness of 0.2 with a lower bound of
                                                        // 0 gives a height of 0.2.
                                                        Double.TryParse(cnL.ChildNodes[1].InnerText, out parameterX);
                                                    }
                                                }

                                            }
                                            tempLayer = new clsLayer();
                                            // The comparison ignores case. Any other value,
                                            // including an empty one, makes the layer a conductor.
                                            if (String.Compare(layerType, "Dielectric", true) == 0)
                                            {
                                                tempLayer.type = clsLayer.layerType.Dielectric;
                                            }
                                            else
                                                tempLayer.type = clsLayer.layerType.Conductor;

                                            // The height is upper minus lower, converted to
                                            // metric. For example, an upper bound of 0.5 and a
                                            // lower bound of 0.3 give 0.2 before conversion.
                                            tempLayer.height = ConvertUnits((parameterX - parameterY), mUnits, UnitsEnum.Metric);
                                            tempLayer.number = layerOrder;
                                            // The name is the language string followed by the
                                            // one-based position, so the first layer ends in " 1".
                                            tempLayer.name = cwLanguage.clsLanguage.langStr(1501) + " " + (layerOrder + 1);
                                            tempLayer.idxName = layerIndexName;
                                            // AddLayer grows the array so that slot layerOrder
                                            // exists. This works because the layers were cleared
                                            // before the loop.
                                            udtObj.AddLayer();
                                            udtObj.Layers[layerOrder] = tempLayer;
                                            udtObj.Layers[layerOrder].lowerBound = ConvertUnits(parameterY, mUnits, UnitsEnum.Metric);
                                            udtObj.Layers[layerOrder].upperBound = ConvertUnits(parameterX, mUnits, UnitsEnum.Metric);
                                            layerOrder++;
                                            // nLayers is set explicitly after each layer, so it
                                            // always equals the number of layers read so far.
                                            udtObj.nLayers = layerOrder;
                                            // Only the first item node with a matching id is used
                                            // for each instance.
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                        // Only the first qualifying stack-up item is read. Later items are not
                        // examined.
                        break;
                    }
                    #endregion
                }
            }

            foreach (EDMDStratum stratum in Stratums())
            {
                if (stratum.id == tempband)
                {

                    newExtrusion = true;
                    nExts = 0;
                    principle_nLayers = 0;

                    stratum.StratumTechnologyObj = GetStratumTech(stratum.StratumTechnology);
                    stratum.ShapeElementObj = GetShape(stratum, 0);

                    clsBaseComponent udtObj2 = null;

                    if (stratum.ShapeElementObj != null)        
                    {
                        // NOTE: BaseLine 4.1 doesn't support more than one defining curve !!!!!!
                        // i.e. GetDefiningShapeCurveSet returns first defining curve

                        curveSet = stratum.ShapeElementObj.GetDefiningShapeCurveSet(CurveSet2ds());

                        while (curveSet != null)
                        {
                            compositeCurves = GetCompositeCurves(curveSet);     //For paths there are multiple definitons of CurveSet2D for single shape element

                            if (compositeCurves == null)                        //So GetDefiningShapeCurveSet(returns first found non null value)
                            {
                                // With no layer, or a dielectric layer, the board's first
                                // extrusion gets its top layer from that layer's number, or 0 when
                                // there is no layer.
                                if ((udtLayer == null || udtLayer.type == clsLayer.layerType.Dielectric) && udtObj.Boards[0] != null)
                                {
                                    if (udtObj.Boards[0].Shape.nExtrusions > 0)
                                        if (udtLayer != null)
                                            udtObj.Boards[0].Shape.Extrusions[0].zMaxLayer = udtLayer.number;
                                        else
                                            udtObj.Boards[0].Shape.Extrusions[0].zMaxLayer = 0;
                                }
                            }
                            else
                            {
                                // Create Extrusion                   
                                foreach (EDMDCompositeCurve compCurve in compositeCurves)
                                {
                                    compCurve.GetCurveObject(PolyLines(), Arc, CircleCentres());

                                    // This version of the connection test also joins two polylines
                                    // that touch at an end point. A multi-segment path defined as
                                    // separate polylines therefore stays in one extrusion.
                                    curvesConnected = AreCurvesConnected_New(prevComposCurve, compCurve);

                                    if (!curvesConnected)
                                    {
                                        //If curves are connected it means the current segment/curve/arc has already been created in the passed compClurve..so we skip it

                                        bool doubleboundCheck = false;

                                        // The flag is true only when the curve set has a positive
                                        // z extent.
                                        if (curveSet.GetUpperBound() - curveSet.GetLowerBound() > 0)
                                        {
                                            doubleboundCheck = true;
                                        }


                                        udtObj2 = AddObjectFromCompositeCurve_New(udtObj, compCurve, udtLayer, ref doArc, udtObj2, stratum, ref xc, ref yc, doubleboundCheck);
                                    }
                                    if (udtObj2 != null)        //the only time it is null is if its not a SM or CC so useless
                                    {
                                        isPad = udtObj2.Type == clsBaseComponent.ComponentType.ComponentType_Pad;

                                        if (!curvesConnected)
                                        {

                                            udtExt = udtObj2.Shape.AddExtrusion();
                                            nExts++;
                                            if (nExts > 1)
                                                newExtrusion = false;
                                        }
                                        ShapeFromCompositeCurve(compCurve, udtExt, stratum.ShapeElementObj.ShapeDescriptionTransformation);
                                        udtExt.zMaxDef = clsExtrusion.enmZdefinition.fromLayer;
                                        udtExt.zMinDef = clsExtrusion.enmZdefinition.fromBelowLayer;

                                        // Without a layer, the extrusion is placed on layer 0 and
                                        // named Board_Outline.
                                        if (udtLayer != null)
                                        {
                                            udtExt.zMaxLayer = udtLayer.number;
                                            udtExt.zMinLayer = udtLayer.number;
                                            udtExt.Name = cwOPTDEF.clsOptions.Instance.GetCADFeatureName(ref compType) + " " + udtLayer.name;
                                        }
                                        else
                                        {
                                            udtExt.zMaxLayer = 0;
                                            udtExt.zMinLayer = 0;
                                            udtExt.Name = "Board_Outline";
                                        }


                                        if ((isPad && !newExtrusion) || compCurve.ContainsId("CUTOUT", false))
                                            udtExt.ExtrudeType = clsExtrusion.enmExtrudeType.Subtract;

                                        // Here the line width is the curve set's z extent, not the
                                        // polyline thickness. For example, bounds of 0.1 and 0.3
                                        // give a width of 0.2.
                                        if (compCurve.polyLineObj != null)
                                            udtExt.LineWidth = curveSet.GetUpperBound() - curveSet.GetLowerBound();

                                        // To close the unclosed Trace, add a final extrusion Line Segment....
                                        if (!udtExt.ClosedProfile && udtObj2.Type == clsBaseComponent.ComponentType.ComponentType_TraceDetail)
                                        {
                                            clsLineSegment udtLineSegExt = udtExt.AddLineSegment(0);
                                            udtLineSegExt.x1 = udtExt.LineSegments[udtExt.nLineSegments - 1].x2;
                                            udtLineSegExt.y1 = udtExt.LineSegments[udtExt.nLineSegments - 1].y2;
                                            udtLineSegExt.x2 = udtExt.LineSegments[0].x1;
                                            udtLineSegExt.y2 = udtExt.LineSegments[0].y1;
                                            udtLineSegExt.segType = clsLineSegment.enumsegType.segType_LINE;
                                        }

                                        // Layer owns component if component is on top
                                        udtObj2.Shape.OnTop = stratum.StratumSurfaceDesignation != StringEnum.GetStringValue(EDMDStratum.EDMDStratumSurfaceDesignationEnum.BottomSurface);
                                        // If there has been a rotation - do rotation around central point...
                                        if (udtObj2.Shape.Rotation != 0)
                                        {
                                            // Need to reverse rotation for component on bottom
                                            if (!udtObj2.Shape.OnTop)
                                                udtObj2.Shape.Rotation = -udtObj2.Shape.Rotation;

                                            // Revert to central point        
                                            udtExt.GetCentre(ref xc, ref yc);

                                            udtExt.Rotate(udtObj2.Shape.Rotation, xc, yc);
                                        }


                                    }
                                    prevComposCurve = compCurve;
                                }
                                prevComposCurve = null;
                            }

                            principle_nLayers++;
                            stratum.ShapeElementObj = GetShape(stratum, principle_nLayers);
                            if (stratum.ShapeElementObj != null)
                                curveSet = stratum.ShapeElementObj.GetDefiningShapeCurveSet(CurveSet2ds());
                            else
                                curveSet = null;
                        }
                    }
                }
            }

            // iLayer is not advanced in this method, so this block applies only while it holds 1.
            if (iLayer == 1 && boardHeight != 0)
            {
                udtObj.Layers[0].height = boardHeight;
            }
        }




        /// <summary>
        /// To read Board Outline and CutOut shape ID from edmdfile
        /// </summary>
        /// <param name="BoardOutlineAndCutOutShape">To read shape IDs of Board Outline and CutOut</param>
        /// <returns></returns>
        public bool GetShapeNamesForBoardOutlineAndCutouts(ref List<string> BoardOutlineAndCutOutShape)
        {
            try
            {
                // This maps the id of each single item to its shape id. A repeated item id makes
                // Add throw, which is handled by the catch below.
                Dictionary<string, string> TempItem_ShapeID = new Dictionary<string, string>();     
                
                foreach (EDMDItem Item in Items())
                {
                    // Item types are matched ignoring case.
                    if (Item.ItemType.Equals("single", StringComparison.InvariantCultureIgnoreCase))
                    {
                        if (!string.IsNullOrEmpty(Item.Shape))
                        {
                            TempItem_ShapeID.Add(Item.id, Item.Shape);
                        }
                    }
                }

                foreach (EDMDItem Item in Items())
                {
                    if (Item.ItemType.Equals("assembly", StringComparison.InvariantCultureIgnoreCase))
                    {
                        if (Item.ItemInstance!=null)
                        {
                            string ItemName = Item.ItemInstance.InstanceName.ObjectName;

                            // The instance name must equal BoardOutline, ignoring case, or contain
                            // CutOut anywhere, also ignoring case.
                            if (ItemName.Equals("BoardOutline", StringComparison.InvariantCultureIgnoreCase) || -1 != ItemName.IndexOf("CutOut", StringComparison.InvariantCultureIgnoreCase))
                            {
                                string TempShape_ID = Item.ItemInstance.Item;
                                // Instances that refer to an item without a shape are skipped. The
                                // same shape can be added more than once if several instances
                                // refer to it.
                                if (TempItem_ShapeID.ContainsKey(TempShape_ID))
                                {
                                    BoardOutlineAndCutOutShape.Add(TempItem_ShapeID[TempShape_ID]);
                                }
                            }
                        }
                    }
                }

                // Shape ids are appended to the caller's list, so entries already in it are kept
                // on success.
                return true;

            }
            catch
            {
                // On any exception, such as a null item type or instance name, the caller's whole
                // list is emptied, including earlier entries, and false is returned.
                BoardOutlineAndCutOutShape.Clear();
                return false;
            }
        }

        /// <summary>
        /// To find point index in composite curve
        /// </summary>
        /// <param name="c"> To check each composite curve</param>
        /// <param name="spliLineIndex">To hold pointer position for last and first point</param>
        /// <param name="cPoints">To hold all points available in composite curve</param>
        private bool FindIntersectingPointIndexes(EDMDCompositeCurve c, ref List<int> spliLineIndex,ref EDMDCartesianPoint[] cPoints)
        {
            bool returnvalue;

            try
            {
                // The curve objects must be resolved before GetPolyLine reads them.
                c.GetCurveObject(PolyLines(), Arc, CircleCentres());

                EDMDPolyLine polyLine = GetPolyLine(c);

                if (polyLine!=null)
                {
                    // Curves that are not polylines, or have no points, leave the list unchanged
                    // and still return true.
                    cPoints = GetPoints(polyLine);

                    if (cPoints!=null)
                    {
                        List<clsLineSegment> lines = new List<clsLineSegment>();

                        // The first segment seeds the comparison list. With fewer than two points,
                        // no segment is built.
                        if (cPoints.Length > 1)
                        {
                            clsLineSegment line = new clsLineSegment();
                            line.x1 = StringToDouble((cPoints[0]).X.Value);
                            line.y1 = StringToDouble((cPoints[0]).Y.Value);
                            line.x2 = StringToDouble((cPoints[1]).X.Value);
                            line.y2 = StringToDouble((cPoints[1]).Y.Value);
                            lines.Add(line);
                        }

                        // Each later segment is compared with the segments kept since the last
                        // split point.
                        for (int i = 2; i < cPoints.Length; i++)
                        {
                            clsLineSegment line = new clsLineSegment();
                            line.x1 = StringToDouble((cPoints[i-1]).X.Value);
                            line.y1 = StringToDouble((cPoints[i-1]).Y.Value);
                            line.x2 = StringToDouble((cPoints[i]).X.Value);
                            line.y2 = StringToDouble((cPoints[i]).Y.Value);

                            foreach(clsLineSegment tempLine in lines)
                            {
                                // An exact repeat of an earlier segment records both of its point
                                // indexes, i-1 and i.
                                if (tempLine.x1 == line.x1 && tempLine.y1 == line.y1 && tempLine.x2==line.x2 && tempLine.y2==line.y2)
                                {
                                    spliLineIndex.Add(i - 1);
                                    spliLineIndex.Add(i);
                                    // Clearing the list means later segments are compared only
                                    // with segments from this point on.
                                    lines.Clear();
                                    lines.Add(line);
                                    break;
                                }

                                // Variable to hold Intercept
                                double interceptX = 0;
                                double intrceptY = 0;

                                if (tempLine.GetIntersect(line, ref interceptX, ref intrceptY))
                                {
                                    // An intersection that is an end point of both segments is
                                    // ignored. The shared joint of two consecutive segments is
                                    // such a point.
                                    if (tempLine.isEndPoint((float)interceptX, (float)intrceptY) && line.isEndPoint((float)interceptX, (float)intrceptY))
                                    {
                                        continue;
                                    }

                                    // A crossing that lies on both segments records only the start
                                    // index, i-1. For example, a crossing found while i is 3
                                    // records 2.
                                    if (tempLine.IsPointOnLine(interceptX, intrceptY) && line.IsPointOnLine(interceptX, intrceptY))
                                    {
                                        spliLineIndex.Add(i - 1);
                                        lines.Clear();
                                        lines.Add(line);
                                        break;
                                    }
                                }
                            }

                            lines.Add(line);
                        }
                    }
                }

                // The result is true whether or not any index was recorded. Only an exception
                // gives false.
                returnvalue = true;

            }
            catch
            {
                // On failure, the index list is emptied and cPoints is set to null, so callers
                // cannot use partial results.
                spliLineIndex.Clear();
                cPoints = null;
                returnvalue = false;
            }

            return returnvalue;

        }
    }






    #endregion To UDT methods
}
