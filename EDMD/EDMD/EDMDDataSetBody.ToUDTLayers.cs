/*
 * Turns the dataset body's strata, shapes and inter-stratum features into the UDT board model, and
 * turns UDT layers back into strata. ToUDTLayers clears the UDT layer list and rebuilds it, one
 * layer per distinct stratum lower bound. It walks each stratum's shape elements and composite
 * curves, and AddObjectFromCompositeCurve decides whether each curve becomes board geometry, a
 * pad, a trace or a filled area. ToUDTVias reads udtObj.Layers to link vias to trace ends, so it
 * finds traces only after ToUDTLayers has filled that list. The typed accessors at the end scan
 * the body once and cache the result in a member field, which OrderAndMergeStratums also writes
 * directly.
 */
using System;
using System.Xml.Serialization;
using System.Collections;
using cwEDMDUDT;
using cwOPTDEF;
using cwUDTDEF;

namespace EDMD
{
	public partial class EDMDDataSetBody : EDMDBase
	{
        /// <summary>
        /// Links a via to each trace whose first segment starts or last segment ends at the via's
        /// centre. Only the layers named by the via's first extrusion are searched: its top layer,
        /// and its bottom layer when that differs.
        /// </summary>
        public void AddViaToTraces(clsLayer[] layers, clsVia via)
        {
            // Stays null unless the via, the layer array and the via's extrusions are all present;
            // the search below then does nothing.
            clsLayer[] viaLayers = null;
            clsLayer maxLayer = null;
            clsLayer minLayer = null;
            clsLineSegment lineSegment1=null;
            clsLineSegment lineSegment2 = null;
            if (via != null && layers != null && via.Shape.Extrusions!=null)
            {
                // The extrusion's layer numbers are used directly as indexes into layers, so they
                // must lie within the array's bounds.
                maxLayer = layers[via.Shape.Extrusions[0].zMaxLayer];
                minLayer = layers[via.Shape.Extrusions[0].zMinLayer];
                Common.AddItem<clsLayer>(ref viaLayers, maxLayer);
                // Layers are compared by reference. A via whose top and bottom resolve to the same
                // layer object searches that layer only once.
                if (maxLayer != minLayer)
                {
                    Common.AddItem<clsLayer>(ref viaLayers, minLayer);
                }
            }
            if (viaLayers!=null)
            {
                foreach (clsLayer layer in viaLayers)
                {
                    if (layer.Traces!=null)
                    {
                        foreach (clsTrace trace in layer.Traces)
                        {
                            // The segment count check guards the LineSegments[0] access; traces
                            // without extrusions or segments are skipped.
                            if (trace.Shape.Extrusions != null && trace.Shape.Extrusions[0].nLineSegments > 0)
                            {
                                // For a trace, only the start point (x1, y1) of its first segment
                                // and the end point (x2, y2) of its last segment are compared with
                                // the via.
                                lineSegment1 = trace.Shape.Extrusions[0].LineSegments[0];
                                // For a one-segment trace this is the same segment as
                                // lineSegment1, so its start and end are both tried.
                                lineSegment2 = trace.Shape.Extrusions[0].LineSegments[trace.Shape.Extrusions[0].nLineSegments - 1];
                                // Coordinates are rounded to 4 decimals before the exact compare.
                                // For example, 10.00004 and 9.99996 both become 10.0000 and match,
                                // while 1.23454 and 1.23456 become 1.2345 and 1.2346 and do not.
                                if (Math.Round(lineSegment1.x1,4) == Math.Round(via.Xpos,4)
                                    && Math.Round(lineSegment1.y1,4) == Math.Round(via.Ypos,4))
                                {
                                    trace.AddVia(via, false, 4);
                                    // This break leaves the loop over the layer's traces, not just
                                    // this trace. At most one trace per searched layer gets the
                                    // via, and the search then moves to the next layer in
                                    // viaLayers.
                                    break;
                                }
                                else if (Math.Round(lineSegment2.x2, 4) == Math.Round(via.Xpos, 4)
                                    && Math.Round(lineSegment2.y2,4)==Math.Round(via.Ypos,4))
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
		/// Builds one UDT via on the first board for each Via or FilledVia feature whose shape
		/// yields composite curves. Each curve becomes one extrusion spanning from the feature's
		/// first stratum to its second, and the finished via is then linked to touching traces.
		/// </summary>
		public void ToUDTVias(clsUDTDEF udtObj)
		{
            EDMDCurveSet2d curveSet=null;
            EDMDCompositeCurve[] compCurves = null;
            EDMDStratum minStratum = null;
            EDMDStratum maxStratum = null;
            clsVia udtVia = null;
            clsExtrusion udtExt = null;
            // True only while the first curve of the current feature is being handled; it is reset
            // for every feature.
            bool addedVia=true;

            if (this.InterStratumFeatures() != null)
            {
                foreach (EDMDInterStratumFeature feat in this.InterStratumFeatures())
                {
                    addedVia = true;
                    if (feat.InterStratumFeatureType == StringEnum.GetStringValue(EDMDInterStratumFeature.EDMDInterStratumFeatureTypeEnum.Via)
                        || feat.InterStratumFeatureType == StringEnum.GetStringValue(EDMDInterStratumFeature.EDMDInterStratumFeatureTypeEnum.FilledVia))
                    {
                        curveSet = GetShapeById(feat.ShapeElement).GetDefiningShapeCurveSet(CurveSet2ds());
                        if (curveSet != null)
                        {
                            // The feature's first stratum reference is used as the bottom and the
                            // second as the top, so the feature needs at least two entries.
                            minStratum = GetStratum(feat.Stratum[0]);
                            maxStratum = GetStratum(feat.Stratum[1]);
                            compCurves = GetCompositeCurves(curveSet);
                            if (compCurves != null)
                            {
                                // The via is added only after composite curves are found, so a
                                // feature whose curve set yields none adds nothing to the board.
                                udtVia = udtObj.Boards[0].AddVia();
                                foreach (EDMDCompositeCurve curve in compCurves)
                                {
                                    udtExt = udtVia.Shape.AddExtrusion();
                                    ShapeFromCompositeCurve(curve, udtExt, null);
                                    udtExt.zMaxDef = clsExtrusion.enmZdefinition.LayerTop;
                                    udtExt.zMinDef = clsExtrusion.enmZdefinition.LayerBottom;
                                    udtExt.zMaxLayer = maxStratum.GetLayerNo();
                                    udtExt.zMinLayer = minStratum.GetLayerNo();
                                    // Only the first extrusion keeps its default extrude type.
                                    // With three curves, the second and third become polygon
                                    // voids.
                                    if (!addedVia)
                                    {
                                        udtExt.ExtrudeType = clsExtrusion.enmExtrudeType.emtPolygonVoid;
                                    }
                                    addedVia = false;
                                }
                                udtVia.OnTop= true;
                                udtVia.Shape.OnTop = true;
                                SetXYPosAndZeroCentre(udtVia);
                                // AddViaToTraces matches trace ends against the via's Xpos and
                                // Ypos, so it runs after the via's shape and position have been
                                // set.
                                AddViaToTraces(udtObj.Layers, udtVia);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Reports whether two composite curves share an end point, so that ToUDTLayers can write
        /// the second curve into the same extrusion as the first. Circles are never joined, and at
        /// least one of the two curves must carry an arc object.
        /// </summary>
        private bool AreCurvesConnected(EDMDCompositeCurve c1, EDMDCompositeCurve c2)
        {
            bool areConnected = false;
            if (c1==null || c2==null)
            {
                return false;
            }
            // Two curves with no arc object, such as two polylines, are never treated as
            // connected.
            if (c1.angleObj == null && c2.angleObj == null)
            {
                return false;
            }
            if (c1.circleCentreObj != null || c2.circleCentreObj != null)
            {
                return false;
            }
            EDMDCartesianPoint[] c1Points = c1.GetPoints(CartesianPoints());
            EDMDCartesianPoint[] c2Points = c2.GetPoints(CartesianPoints());

            if (c1Points == null || c2Points == null)
            {
                return false;
            }
            foreach (EDMDCartesianPoint c1p in c1Points)
            {
                // Only the first and last points of each curve take part; interior points are
                // passed over.
                if (c1p == c1Points[0] || c1p == c1Points[c1Points.Length - 1])
                {
                    foreach (EDMDCartesianPoint c2p in c2Points)
                    {
                        if (c2p==c2Points[0] || c2p==c2Points[c2Points.Length-1])
                        {
                            // The coordinate values are compared as stored. Elsewhere they are
                            // passed to Double.Parse, so they are text: "1.0" and "1" count as
                            // different points.
                            if (c1p.X.Value == c2p.X.Value && c1p.Y.Value == c2p.Y.Value)
                            {
                                return true;
                            }
                        }
                    }
                }
            }
            return areConnected;
        }

        /// <summary>
        /// Re-stacks the strata into one vertical order. Bottom-surface conductive strata come
        /// first and share one upper bound. Dielectrics are then stacked on top with their
        /// thicknesses kept, and the remaining conductive strata are placed on the top of that
        /// stack with one shared upper bound. The new order replaces both the serialized array and
        /// the cache.
        /// </summary>
        private void OrderAndMergeStratums()
        {
            EDMDStratum[] dStrats = null;
            EDMDStratum[] cStrats = null;
            EDMDStratum[] newStrats = null;
            ArrayList procStrats = new ArrayList();
            EDMDStratum addstrat = null;
            EDMDStratum addstratbomod = null;
            double lowestLayer = 0;
            double layerHeight = 0;
            double newUpper = 0;
            double objectsUpper = 0;
            foreach (EDMDStratum s in this.Stratums())
            {
                if (s.IsDielectric())
                {
                    Common.AddItem<EDMDStratum>(ref dStrats, s);
                }
                else
                {
                    Common.AddItem<EDMDStratum>(ref cStrats, s);
                }
            }
            if (dStrats != null)
            {
                // Each pass adds the unused dielectric stratum whose lower bound is lowest.
                while (procStrats.Count < dStrats.Length)
                {
                    addstrat = null;
                    lowestLayer = double.MaxValue;
                    foreach (EDMDStratum s in dStrats)
                    {
                        // lowestLayer starts each pass above every bound, so the unused stratum
                        // with the lowest lower bound is picked.
                        if (!procStrats.Contains(s) && s.GetLowerBound() <= lowestLayer)
                        {
                            addstrat = s;
                            lowestLayer = s.GetLowerBound();
                        }
                    }
                    procStrats.Add(addstrat);
                }
            }
            // ToArray always returns an array, empty when procStrats is empty, so dStrats is
            // non-null from here on.
            dStrats = (EDMDStratum[])procStrats.ToArray(typeof(EDMDStratum));
            procStrats.Clear();
            lowestLayer = 0;
            if (cStrats != null)
            {
                while (procStrats.Count < cStrats.Length)
                {
                    addstrat = null;
                    addstratbomod = null;
                    lowestLayer = double.MaxValue;
                    foreach (EDMDStratum s in cStrats)
                    {
                        // Bottom-surface and other conductive strata compete for the same running
                        // minimum, but a bottom-surface candidate wins the pass when one was
                        // recorded. With [bottom 0.5, other 0] the bottom one is taken first; with
                        // [other 0, bottom 0.5] the other one is taken first, because 0.5 no
                        // longer passes the compare.
                        if (!procStrats.Contains(s) && s.GetLowerBound() <= lowestLayer)
                        {
                            if (s.OnBottomSurface())
                            {
                                addstrat = s;
                                lowestLayer = s.GetLowerBound();
                            }
                            else
                            {
                                addstratbomod = s;
                                lowestLayer = s.GetLowerBound();
                            }
                        }
                    }
                    if (addstrat == null)
                    {
                        addstrat = addstratbomod;
                    }
                    procStrats.Add(addstrat);
                }
            }
            // As with dStrats, cStrats is never null after this point, so the null checks below
            // always pass.
            cStrats = (EDMDStratum[])procStrats.ToArray(typeof(EDMDStratum));
            if (cStrats != null)
            {
                foreach (EDMDStratum s in cStrats)
                {
                    if (s.OnBottomSurface())
                    {
                        // An upper bound of 0 is skipped so that it does not reset objectsUpper.
                        // objectsUpper ends as the last nonzero upper bound among the
                        // bottom-surface strata in sorted order.
                        if (s.GetUpperBound() != 0)
                        {
                            objectsUpper = (double)s.GetUpperBound();
                        }
                        Common.AddItem<EDMDStratum>(ref newStrats, s, "LAYER_", true);
                    }
                }
                foreach (EDMDStratum s in cStrats)
                {
                    if (s.OnBottomSurface())
                    {
                        // Every bottom-surface stratum gets the same upper bound, and its lower
                        // bound is kept.
                        s.SetUpperBound(objectsUpper);
                    }                    
                }
            }
            // Each dielectric is moved to start at objectsUpper, keeping its thickness. For
            // example, bounds 0 to 1.6 with objectsUpper 0.035 become 0.035 to 1.635.
            if (dStrats != null)
            {
                for (int i = 0; i < dStrats.Length; i++)
                {
                    Common.AddItem<EDMDStratum>(ref newStrats, dStrats[i], "LAYER_", true);
                    // The shift is computed from the old lower bound before SetLowerBound
                    // overwrites it; swapping these two lines would make every shift zero.
                    layerHeight = objectsUpper - dStrats[i].GetLowerBound();
                    dStrats[i].SetLowerBound(objectsUpper);
                    // An upper bound of 0 is read as unset and replaced by the board height before
                    // the shift. For example, bounds 0 to 0 with board height 1.6 and objectsUpper
                    // 0.035 become 0.035 to 1.635.
                    if (dStrats[i].GetUpperBound() == 0)
                    {
                        dStrats[i].SetUpperBound(GetBoardHeight());
                    }
                    dStrats[i].SetUpperBound(dStrats[i].GetUpperBound() + layerHeight);
                    // The next dielectric starts where this one now ends, so the dielectrics stack
                    // without gaps.
                    objectsUpper = dStrats[i].GetUpperBound();
                }
            }
            if (cStrats != null)
            {
                foreach (EDMDStratum s in cStrats)
                {
                    if (!s.OnBottomSurface())
                    {
                        // objectsUpper is not advanced in this loop, so every remaining conductive
                        // stratum starts at the top of the dielectric stack.
                        layerHeight = objectsUpper - s.GetLowerBound();
                        s.SetLowerBound(objectsUpper);
                        s.SetUpperBound(s.GetUpperBound() + layerHeight);
                        // newUpper comes from the last such stratum with nonzero thickness. If
                        // none has any thickness, it stays 0 and every one of them gets an upper
                        // bound of 0.
                        if (s.GetLowerBound() != s.GetUpperBound())
                        {
                            newUpper = s.GetUpperBound();
                        }
                        Common.AddItem<EDMDStratum>(ref newStrats, s, "LAYER_", true);
                    }
                }
                foreach (EDMDStratum s in cStrats)
                {
                    if (!s.OnBottomSurface())
                    {
                        s.SetUpperBound(newUpper);
                    }
                }
            }
            this.Stratum5 = newStrats;
            // Setting the cache as well makes Stratums() return the new order without scanning the
            // body again.
            this.mStratums = newStrats;
        }
        /// <summary>
        /// Rebuilds udtObj.Layers from the strata. Strata with equal lower bounds share one UDT
        /// layer. Each stratum's shape elements are read by index until GetShape returns null, and
        /// each composite curve is added to a board, pad, trace or filled area as an extrusion.
        /// boardHeight is applied only when exactly one layer results.
        /// </summary>
        public void ToUDTLayers(clsUDTDEF udtObj,double boardHeight)
        {
            clsLayer udtlayer = null;
            clsExtrusion udtextrusion = null;
            int numExtrusion = 0;
            double centreX = 0;
            double centreY = 0;
			// Passed by ref to AddObjectFromCompositeCurve for the whole call, so the board's old
			// extrusions are cleared once, on the first curve of a dielectric layer.
			bool clearBoardGeom = true;
            bool onTop = false;
            bool clearExtrusions = true;
            EDMDCompositeCurve[] CompCurves = null;
            EDMDCurveSet2d curveSet = null;
            EDMDCompositeCurve curve2 = null;
            bool sameCurves = false;
            int layersa = 0;
            int e = 0;
            // Holds the lower bounds of the layers made so far, in the same order as
            // udtObj.Layers.
            ArrayList procStrats = new ArrayList();
            clsBaseComponent.ComponentType bctp = clsBaseComponent.ComponentType.ctDielectricLayer;

            if (this.Stratums() != null)
            {
                udtObj.Layers = null;
                udtObj.nLayers = 0;
                foreach (EDMDStratum stratum in this.Stratums())
                {
                    clearExtrusions = true;
                    numExtrusion = 0;
                    e = 0;
                    stratum.StratumTechnologyObj = GetStratumTech(stratum.StratumTechnology);
                    stratum.ShapeElementObj = GetShape(stratum, 0);
                    clsBaseComponent udtcomp = null;
                    if (stratum.ShapeElementObj != null)
                    {
                        curveSet = stratum.ShapeElementObj.GetDefiningShapeCurveSet(CurveSet2ds());

                        // Lower bounds are matched by equal value. Two strata at 0.035 share one
                        // layer, while 0.035 and 0.0350001 make two.
                        if (!procStrats.Contains(stratum.GetLowerBound()))
                        {
                            udtlayer = stratum.ToUDTLayer(layersa, mUnits);
                            udtObj.AddLayer();
                            // The new layer goes at index layersa, and procStrats grows in the
                            // same step. That keeps IndexOf on procStrats equal to the layer's
                            // position in udtObj.Layers, which the lookup in the else branch
                            // relies on.
                            udtObj.Layers[layersa] = udtlayer;
                            procStrats.Add(stratum.GetLowerBound());
                            layersa++;
                        }
                        else
                        {
                            udtlayer = udtObj.Layers[procStrats.IndexOf(stratum.GetLowerBound())];
                        }

                        // bctp is used only to build the feature name given to each extrusion
                        // below.
                        if (udtlayer.type == clsLayer.layerType.CONDUCTIVE)
                        {
                            bctp = clsBaseComponent.ComponentType.ctConductiveLayer;
                        }
                        else
                        {
                            bctp = clsBaseComponent.ComponentType.ctDielectricLayer;
                        }

                        while (curveSet != null)
                        {
                            CompCurves = GetCompositeCurves(curveSet);
                            if (CompCurves == null)
                            {
                                // A dielectric shape without composite curves only raises the top
                                // layer of the board's first extrusion to this layer.
                                if (udtlayer.type == clsLayer.layerType.Dielectric & udtObj.Boards[0] != null)
                                {
                                    if (udtObj.Boards[0].Shape.nExtrusions > 0)
                                    {
                                        udtObj.Boards[0].Shape.Extrusions[0].zMaxLayer = udtlayer.number;
                                    }
                                }
                            }
                            else
                            {
                                foreach (EDMDCompositeCurve curve in CompCurves)
                                {
                                    // This resolves the curve's polyline, arc or circle objects,
                                    // which AreCurvesConnected and AddObjectFromCompositeCurve
                                    // read, so it must come first.
                                    curve.GetCurveObject(PolyLines(), Arc, CircleCentres());
                                    // curve2 is the previous curve in this curve set and is null
                                    // for the first, so the first curve always starts a new
                                    // object.
                                    sameCurves = AreCurvesConnected(curve2, curve);
                                    if (!sameCurves)
                                    {
                                        // For a connected curve, udtcomp and udtextrusion keep the
                                        // previous component and extrusion, and the curve's
                                        // geometry goes into that same extrusion.
                                        udtcomp = AddObjectFromCompositeCurve(udtObj, curve, udtlayer, ref clearBoardGeom, udtcomp, stratum, ref centreX, ref centreY);
                                    }

                                    if (udtcomp !=null)
                                    {
                                        onTop = udtcomp.Type == clsBaseComponent.ComponentType.ctBoard;
                                        // With the option set, on layers numbered above 1 the
                                        // board's existing extrusions only get their top layer
                                        // raised, and the curve itself adds no geometry. continue
                                        // also skips setting curve2, so the next curve is compared
                                        // with the one before this.
                                        if (onTop && clsOptions.Instance.PADSOnlyTopAndBottomLayers && udtlayer.number > 1)
                                        {
                                            foreach (clsExtrusion udtexecl in udtcomp.Shape.Extrusions)
                                            {
                                                udtexecl.zMaxLayer = udtlayer.number;
                                            }
                                            continue;
                                        }
                                        if (!sameCurves)
                                        {                                      
                                            udtextrusion = udtcomp.Shape.AddExtrusion();
                                            numExtrusion++;
                                            // clearExtrusions turns false from the second
                                            // extrusion of this stratum onward. numExtrusion is
                                            // reset for each stratum.
                                            if (numExtrusion > 1)
                                            {
                                                clearExtrusions = false;
                                            }
                                        }
                                        ShapeFromCompositeCurve(curve, udtextrusion,
                                            stratum.ShapeElementObj.ShapeDescriptionTransformation);
                                        udtextrusion.zMaxDef = clsExtrusion.enmZdefinition.LayerTop;
                                        udtextrusion.zMinDef = clsExtrusion.enmZdefinition.LayerBottom;

                                        udtextrusion.zMaxLayer = udtlayer.number;
                                        udtextrusion.zMinLayer = udtlayer.number;
                                        // Stratum bounds are converted from the body's units to
                                        // metric, the units the UDT model is given here.
                                        udtextrusion.zMin = EDMDBase.ConvertUnits(stratum.GetLowerBound(), mUnits, UnitsEnum.Metric);
                                        udtextrusion.zMax = EDMDBase.ConvertUnits(stratum.GetUpperBound(), mUnits, UnitsEnum.Metric);
                                    
                                        udtextrusion.Name = clsOptions.Instance.GetCADFeatureName(ref bctp) 
                                            + " " + udtlayer.name;
                                        // The board's outline and cut-outs are named as the other readers name them, so that
                                        // their features in the model read back as the board's.
                                        if (onTop) udtextrusion.Name = clearExtrusions ? "Board_Outline" : cwLanguage.clsLanguage.langStr(940) + " " + (numExtrusion - 1);
                                        // Later board extrusions, and any curve with a CUTOUT id,
                                        // become contour voids in the shape of their curve.
                                        if ((onTop && !clearExtrusions) || curve.ContainsId("CUTOUT", false))
                                        {
                                            udtextrusion.ExtrudeType = clsExtrusion.enmExtrudeType.emtContourVoid;
                                        }

                                        // Only polyline curves set a line width; arc and circle
                                        // curves keep the extrusion's default.
                                        if (curve.polyLineObj != null)
                                        {
                                            udtextrusion.LineWidth= EDMDBase.ConvertUnits(curve.polyLineObj.GetThickness(), 
                                                mUnits, UnitsEnum.Metric);
                                        }
									    // An open filled-area outline is closed with a straight
									    // segment from the last end back to the first start.
									    // Segments (0,0)-(1,0) and (1,0)-(1,1) gain (1,1)-(0,0).
									    // The extrusion must already hold at least one segment.
									    if(!udtextrusion.ClosedProfile && udtcomp.Type== clsBaseComponent.ComponentType.ctFilledArea)
									    {
										    clsLineSegment line = udtextrusion.AddLineSegment();
										    line.x1 = udtextrusion.LineSegments[udtextrusion.nLineSegments - 1].x2;
										    line.y1 = udtextrusion.LineSegments[udtextrusion.nLineSegments - 1].y2;
										    line.x2 = udtextrusion.LineSegments[0].x1;
										    line.y2 = udtextrusion.LineSegments[0].y1;
										    line.segType = clsLineSegment.enumsegType.linear;
									    }

                                        // Any surface designation other than bottom, including
                                        // none, counts as top.
                                        udtcomp.Shape.OnTop = stratum.StratumSurfaceDesignation != StringEnum.GetStringValue(EDMDStratum.EDMDStratumSurfaceDesignationEnum.BottomSurface);
                                        if (udtcomp.Shape.Rotation != 0)
                                        {
                                            if (!udtcomp.Shape.OnTop)
                                            {
                                                udtcomp.Shape.Rotation = -(udtcomp.Shape.Rotation);
                                            }
                                            // GetCentre overwrites centreX and centreY, so the
                                            // extrusion turns about its own centre rather than the
                                            // pad position set by AddObjectFromCompositeCurve.
                                            udtextrusion.GetCentre(ref centreX, ref centreY);
                                            udtextrusion.Rotate(udtcomp.Shape.Rotation, centreX, centreY);
                                        }
                                    }
                                    curve2 = curve;                               
                                }
                                // Cleared between shape elements so that curves from different
                                // curve sets are never joined.
                                curve2 = null;
                            }
                            e++;
                            curveSet = null;
                            // Steps to the next shape element; the while loop ends when GetShape
                            // returns null for index e.
                            stratum.ShapeElementObj = GetShape(stratum, e);
                            if (stratum.ShapeElementObj != null)
                            {
                                curveSet = stratum.ShapeElementObj.GetDefiningShapeCurveSet(CurveSet2ds());
                            }
                        }
                    }
                }
                // Only a single-layer result takes boardHeight, and only when it is nonzero.
                if (layersa == 1 && boardHeight!=0)
                {
                    udtObj.Layers[0].height = boardHeight;
                }                
            }
        }

        /// <summary>
        /// Finds an existing pad or filled area on the first board whose first segment starts at
        /// the first given point, with the point converted to metric before the exact compare. A
        /// null or empty objName matches any name. Other component types give null.
        /// </summary>
        private clsBaseComponent GetObjectFromPoints(clsBaseComponent.ComponentType compType,
            clsUDTDEF udtObj,
			EDMDCartesianPoint[] points,string objName)
        {
            clsBaseComponent[] comps = null;
            clsBaseComponent compObj = null;
            if (points==null)
            {
                return null;
            }
            switch (compType)
            {
                case clsBaseComponent.ComponentType.ctPad:
                        comps = udtObj.Boards[0].Pads;
                        break;
                case clsBaseComponent.ComponentType.ctFilledArea:
                        comps = udtObj.Boards[0].FilledAreas;
                        break;
            }
            if (comps != null)
            {
                foreach (clsBaseComponent comp in comps)
                {
					if (string.IsNullOrEmpty(objName) || objName == comp.Name)
					{
						// Each component compared must have at least one extrusion with at least
						// one segment, or the index fails.
						if (comp.Shape.Extrusions[0].LineSegments[0].x1 == ConvertUnits(Double.Parse(points[0].X.Value),
							mUnits, EDMDBase.UnitsEnum.Metric)
							&& comp.Shape.Extrusions[0].LineSegments[0].y1 == ConvertUnits(Double.Parse(points[0].Y.Value),
								mUnits, EDMDBase.UnitsEnum.Metric))
						{
							return comp;
						}
					}
                }
            }
            return compObj;
        }

        /// <summary>
        /// Chooses, in order, the board, the previous object, a pad, a trace or a filled area for
        /// one curve, and returns null when none applies. A null return makes ToUDTLayers skip the
        /// curve's geometry. centreX and centreY are set only for pads tied to a component
        /// instance.
        /// </summary>
        public clsBaseComponent AddObjectFromCompositeCurve(clsUDTDEF udtObj, EDMDCompositeCurve curve, clsLayer layer, 
            ref bool clearBoardGeometry,
            clsBaseComponent prevObj, 
            EDMDStratum stratum,
            ref double centreX, ref double centreY)
        {
            clsPad udtpad = null;
            clsTrace udttrace = null;
            clsFilledArea udtArea = null;            
            string curveType = "";
            string compName = "";
            // Starts true, so a curve with no polyline, arc or circle object is handled as having
            // positive thickness.
            bool negative = true;
            if (curve.polyLineObj != null)
            {
                negative = curve.polyLineObj.GetThickness() > 0;
            }
            else if (curve.angleObj != null)
            {
                negative = curve.angleObj.GetThickness() > 0;
            }
            else if (curve.circleCentreObj != null)
            {
                negative = curve.circleCentreObj.GetThickness() > 0;
            }
            if (curve.Curve != null)
            {
                // Only the first entry of the curve's Curve array decides the type.
                curveType = curve.Curve[0];
            }

            if (layer.type == clsLayer.layerType.Dielectric)
            {
                // Clears the board's old extrusions only on the first dielectric curve of the
                // whole ToUDTLayers call; later dielectric curves add to the board.
                if (clearBoardGeometry)
                {
                    udtObj.Boards[0].Shape.Extrusions = null;
                    udtObj.Boards[0].Shape.nExtrusions = 0;
                    clearBoardGeometry = false;
                }
                return udtObj.Boards[0];
            }
            else if (curveType.ToUpper().Contains("CUTOUT"))
            {
                // A CUTOUT curve returns the previous object, so the cutout becomes another
                // extrusion of that component.
                return prevObj;
            }
			else if (curveType.ToUpper().StartsWith("PAD") || stratum.IsPadsLayer())
            {
                EDMDCartesianPoint[] psp = null;
                psp = GetPointsFromCurve(curve, out compName);
                // A pad whose first point and name match an existing pad is reused, so repeated
                // curves for one pad do not add duplicates.
                udtpad = (clsPad)GetObjectFromPoints(clsBaseComponent.ComponentType.ctPad, udtObj, psp, compName);
                if (udtpad == null)
                {
                    udtpad = udtObj.Boards[0].AddPad();
                }
                if (stratum.ShapeElementObj != null)
                {
                    udtpad.Name = stratum.ShapeElementObj.Description;
                }
                if (String.IsNullOrEmpty(udtpad.Name))
                    udtpad.Name = curveType;
                if (udtpad.Name != "" && udtpad.Name.Contains("PIN_NUMBER"))
                {
                    // "PIN_NUMBER" is 10 characters, and +11 also skips the character after it.
                    // For PIN_NUMBER="U1.3" this leaves "U1.3", and removing the quotes gives
                    // U1.3.
                    udtpad.AssPinID = udtpad.Name.Substring(udtpad.Name.IndexOf("PIN_NUMBER") + 11).Replace("\"", "");
                    int dotPos = udtpad.AssPinID.LastIndexOf(".");
                    // The text before the last dot names the component instance, so U1.3 looks up
                    // U1. A pin id without a dot looks up nothing.
                    EDMDItemInstance compInstance = dotPos < 0 ? null : GetItemInstanceByName(udtpad.AssPinID.Substring(0, 
                        dotPos),Items());
                    if (compInstance != null)
                    {
                        udtpad.Shape.Rotation = compInstance.GetRotation(EDMDBase.AngularUnitsEnum.Degs);
                        // These values reach ToUDTLayers through the ref parameters, but they are
                        // overwritten there if the shape has a rotation.
                        centreX = compInstance.GetX(mUnits, EDMDBase.UnitsEnum.Metric);
                        centreY = compInstance.GetY(mUnits, EDMDBase.UnitsEnum.Metric);
                    }
                }
                layer.AddExistingPad(udtpad);
                // Any layer number other than 0 counts as top side.
                udtpad.OnTop = layer.number != 0;
                return udtpad;
            }
			else if (curveType.ToUpper().StartsWith("TRACE") ||(stratum.IsTraceLayer() & negative))
            {
                // Unlike pads, a new trace is added for every curve that reaches this branch.
                udttrace = udtObj.Boards[0].AddTrace();
                if (stratum.ShapeElementObj!=null)
                {
                    udttrace.Name = stratum.ShapeElementObj.Description;
                }
                if (String.IsNullOrEmpty(udttrace.Name))
                    udttrace.Name = curveType;
                udttrace.OnTop = layer.number != 0;
                layer.AddExistingTrace(udttrace);
                return udttrace;
            }
			else if (curveType.ToUpper().StartsWith("FILLEDAREA") || !negative)
            {
                udtArea = udtObj.Boards[0].AddFilledArea();
                udtArea.Name = curveType;
                udtArea.OnTop = layer.number != 0;
                layer.AddExistingFilledArea(udtArea);
                return udtArea;
            }
            return null;
        }
		
        /// <summary>
        /// Stacks the UDT layers bottom-up by cumulative height, each lower bound equal to the
        /// previous upper bound. Heights 0.035, 1.6 and 0.035 give bounds 0 to 0.035, 0.035 to
        /// 1.635 and 1.635 to 1.67 before unit conversion. A layer of any other type still advances
        /// the height but adds no stratum, leaving a gap.
        /// </summary>
        public EDMDStratum[] FromUDTLayers(clsLayer[] udtLayers,UnitsEnum units,bool baseLine, Namespaces.EDMDSchemaVersion version)
        {
            double lb = 0;
            double ub = 0;
            int lastnum = 0;
            if (udtLayers != null)
            {
                lastnum=udtLayers.Length - 1;
                for (int l = 0; l <= lastnum; l++)
                {
                    lb = ub;
                    // Heights are held in metric and converted to the requested units as they are
                    // summed.
                    ub += EDMDBase.ConvertUnits(udtLayers[l].height, UnitsEnum.Metric, units);
                    if (udtLayers[l].type == clsLayer.layerType.Dielectric)
                    {
                        this.AddStratum(EDMDStratum.CreateDielectricStratum(
                            "LAYER_" + l.ToString(),
                            l,
                            lastnum,
                            lb,
                            ub,
                            units,
                            udtLayers[l].name));
                    }
                    else if (udtLayers[l].type == clsLayer.layerType.CONDUCTIVE)
                    {
                        this.AddStratum(EDMDStratum.CreateConductiveStratum(
                            "LAYER_" + l.ToString(),
                            l,
                            lastnum,
                            lb,
                            ub,
                            units,
                            udtLayers[l].name));
                    }
                }
            }
            return this.Stratums();
        }
        /// <summary>
        /// Creates a body with the given units, system scope and revision status, then fills it
        /// from the board. An exception from FromUDTBoard is shown in a message box and the body is
        /// still returned, possibly only partly filled.
        /// </summary>
        public static EDMDDataSetBody FromUDT(
            string boardName,
            clsRevision objRev,
            UnitsEnum units,
            AngularUnitsEnum angUnits,
            bool baseLine,
            Namespaces.EDMDSchemaVersion version,
            string scope,
            ref string boardId,
            ref EDMDChanges changes)
        {
            EDMDDataSetBody body = new EDMDDataSetBody();
            body.version = version;
            body.SetUnits(units);
            body.System = new EDMDSystem(scope, "SOLIDWORKS");
            body.revStatus = objRev.GetRevisionStatus(false);
            if (objRev.EDMDChangeObject != null)
            {
                body.mPreviousChanges = (EDMDChanges)objRev.EDMDChangeObject;
            }
            try
            {
                body.FromUDTBoard(boardName, objRev, units, angUnits, baseLine, version, scope, ref boardId, ref changes);
            }
            catch (Exception ex)
            {
                global::System.Windows.Forms.MessageBox.Show("FromUDT error: " + ex.ToString());
            }
            if (changes != null)
            {
                // The actor is set on whatever change set FromUDTBoard left in changes, including
                // after an exception.
                changes.SetActor(objRev.Owner);
            }
            return body;
        }
        public void SetUnits(UnitsEnum units)
        {
            this.mUnits = units;
        }
        /// <summary>
        /// The first call that finds items copies them into the cache, and later calls return that
        /// array. When none are found the field stays null, so every call scans the body again. The
        /// accessors below follow the same pattern.
        /// </summary>
        public EDMDItem[] Items()
        {
            if(this.mItems == null)
            {
                object[] objs = Common.GetObjectsOfType(new EDMDItem[1].GetType(), this);
                if ((objs!=null) && (objs.Length > 0))
                {
                    Array.Resize(ref this.mItems, objs.Length);
                    Array.Copy(objs, this.mItems, objs.Length);
                }
            }
            return this.mItems;
        }

        public EDMDExternalSource[] ExternalSources()
        {
            if (this.mExtSources == null)
            {
                object[] objs = Common.GetObjectsOfType(new EDMDExternalSource[1].GetType(), this);
                if ((objs != null) && (objs.Length > 0))
                {
                    Array.Resize(ref this.mExtSources, objs.Length);
                    Array.Copy(objs, this.mExtSources, objs.Length);
                }
            }
            return this.mExtSources;
        }

        public EDMDStratum[] Stratums()
        {
            if (this.mStratums == null)
            {
                object[] objs = Common.GetObjectsOfType(new EDMDStratum[1].GetType(), this);
                if ((objs != null) && (objs.Length > 0))
                {
                    Array.Resize(ref this.mStratums, objs.Length);
                    Array.Copy(objs, this.mStratums, objs.Length);
                }
            }
            return this.mStratums;
        }
        public EDMDShapeElement[] ShapeElements()
        {
            if (this.mShapes == null)
            {
                object[] objs = Common.GetObjectsOfType(new EDMDShapeElement[1].GetType(), this);
                if ((objs != null) && (objs.Length > 0))
                {
                    Array.Resize(ref this.mShapes, objs.Length);
                    Array.Copy(objs, this.mShapes, objs.Length);
                }
            }
            return this.mShapes;
        }
        /// <summary>
        /// Merges the base curve-set type and the EDMDCurveSet2d4 and EDMDCurveSet2d6 types into
        /// one cached array of the base type.
        /// </summary>
        public EDMDCurveSet2d[] CurveSet2ds()
        {
            if (this.mCurveSets == null)
            {
                object[] objs = Common.GetObjectsOfType(new EDMDCurveSet2d[1].GetType(), this);
                if ((objs != null) && (objs.Length > 0))
                {
                    Array.Resize(ref this.mCurveSets, objs.Length);
                    Array.Copy(objs, this.mCurveSets, objs.Length);
                }
                objs = Common.GetObjectsOfType(new EDMDCurveSet2d4[1].GetType(), this);
                // No length check is needed here, because iterating an empty array adds nothing.
                if ((objs != null))
                {
                    foreach (EDMDCurveSet2d4 set in objs)
                    {
                        Common.AddItem<EDMDCurveSet2d>(ref this.mCurveSets, (EDMDCurveSet2d)set);
                    }
                }
				objs = Common.GetObjectsOfType(new EDMDCurveSet2d6[1].GetType(), this);
				if ((objs != null))
                {
                    foreach (EDMDCurveSet2d6 set in objs)
                    {
                        Common.AddItem<EDMDCurveSet2d>(ref this.mCurveSets, (EDMDCurveSet2d)set);
                    }
                }
            }
            return this.mCurveSets;
        }
        public EDMDCartesianPoint[] CartesianPoints()
        {
            if (this.mPoints == null)
            {
                object[] objs = Common.GetObjectsOfType(new EDMDCartesianPoint[1].GetType(), this);
                if ((objs != null) && (objs.Length > 0))
                {
                    Array.Resize(ref this.mPoints, objs.Length);
                    Array.Copy(objs, this.mPoints, objs.Length);
                }
            }
            return this.mPoints;
        }        
        public EDMDPolyLine[] PolyLines()
        {
            if (this.mPolyLines == null)
            {
                object[] objs = Common.GetObjectsOfType(new EDMDPolyLine[1].GetType(), this);
                if ((objs != null) && (objs.Length > 0))
                {
                    Array.Resize(ref this.mPolyLines, objs.Length);
                    Array.Copy(objs, this.mPolyLines, objs.Length);
                }
            }
            return this.mPolyLines;
        }
        public EDMDCompositeCurve[] CompositeCurves()
        {
            if (this.mCurves == null)
            {
                object[] objs = Common.GetObjectsOfType(new EDMDCompositeCurve[1].GetType(), this);
                if ((objs != null) && (objs.Length > 0))
                {
                    Array.Resize(ref this.mCurves, objs.Length);
                    Array.Copy(objs, this.mCurves, objs.Length);
                }
            }
            return this.mCurves;
        }
        public EDMDKeepIn[] KeepIns()
        {
            if (this.mKeepIns == null)
            {
                object[] objs = Common.GetObjectsOfType(new EDMDKeepIn[1].GetType(), this);
                if ((objs != null) && (objs.Length > 0))
                {
                    Array.Resize(ref this.mKeepIns, objs.Length);
                    Array.Copy(objs, this.mKeepIns, objs.Length);
                }
            }
            return this.mKeepIns;
        }
        public EDMDKeepOut[] KeepOuts()
        {
            if (this.mKeepOuts == null)
            {
                object[] objs = Common.GetObjectsOfType(new EDMDKeepOut[1].GetType(), this);
                if ((objs != null) && (objs.Length > 0))
                {
                    Array.Resize(ref this.mKeepOuts, objs.Length);
                    Array.Copy(objs, this.mKeepOuts, objs.Length);
                }
            }
            return this.mKeepOuts;
        }
        public EDMDInterStratumFeature[] InterStratumFeatures()
        {
            if (this.mIntStratumFeats == null)
            {
                object[] objs = Common.GetObjectsOfType(new EDMDInterStratumFeature[1].GetType(), this);
                if ((objs != null) && (objs.Length > 0))
                {
                    Array.Resize(ref this.mIntStratumFeats, objs.Length);
                    Array.Copy(objs, this.mIntStratumFeats, objs.Length);
                }
            }
            return this.mIntStratumFeats;
        }
        public EDMDAssemblyComponent[] AssemblyComponents()
        {
            if (this.mAssyComponents == null)
            {
                object[] objs = Common.GetObjectsOfType(new EDMDAssemblyComponent[1].GetType(), this);
                if ((objs != null) && (objs.Length > 0))
                {
                    Array.Resize(ref this.mAssyComponents, objs.Length);
                    Array.Copy(objs, this.mAssyComponents, objs.Length);
                }
            }
            return this.mAssyComponents;
        }
        public EDMDCircleCenter[] CircleCentres()
        {
            if (this.mCircleCentres == null)
            {
                object[] objs = Common.GetObjectsOfType(new EDMDCircleCenter[1].GetType(), this);
                if ((objs != null) && (objs.Length > 0))
                {
                    Array.Resize(ref this.mCircleCentres, objs.Length);
                    Array.Copy(objs, this.mCircleCentres, objs.Length);
                }
            }
            return this.mCircleCentres;
        }

        public string GetScopeString(bool isMCAD)
        {
            if (isMCAD)
            {
                return "MCADSYSTEM";
            }
            return "ECADSYSTEM";
        }
        /// <summary>
        /// Any owner text containing MCAD in any letter case, such as "mcadsystem", gives MCAD.
        /// Everything else, including null and empty, gives ECAD.
        /// </summary>
        public cwUDTDEF.clsInstance.InstanceOwner GetUDTOwner(string owner)
        {
            if (owner != "" && owner != null)
            {
                if (owner.ToUpper().Contains("MCAD"))
                {
                    return cwUDTDEF.clsInstance.InstanceOwner.MCAD;
                }
                else
                {
                    return cwUDTDEF.clsInstance.InstanceOwner.ECAD;
                }
            }
            else
            {
                return cwUDTDEF.clsInstance.InstanceOwner.ECAD;
            }
        }
        /// <summary>
        /// Any owner value other than ECAD maps to "MCAD".
        /// </summary>
        public string UDTOwnerToString(cwUDTDEF.clsInstance.InstanceOwner owner)
        {
            if (owner == cwUDTDEF.clsInstance.InstanceOwner.ECAD)
            {
                return "ECAD";
            }
            else
            {
                return "MCAD";
            }
        }
        /// <summary>
        /// Sets the location on every external source of the matching side. A default
        /// design-summary source is added only when no source matched.
        /// </summary>
        public void SetFileLocation(string fileName, bool isMCAD)
        {
            int cntr = 0;
            if (ExternalSources() != null)
            {
                foreach (EDMDExternalSource extS in ExternalSources())
                {
                    if (extS.IsMCAD() == isMCAD)
                    {
                        extS.SetLocation(fileName, this.GetScopeString(isMCAD));
                        cntr++;
                    }
                }
            }
            if (cntr == 0)
            {
                Common.AddItem<EDMDExternalSource>(ref this.ExternalSource5,
                    EDMDExternalSource.GetDefault("DESIGNSUMMARY","IDX_DESIGN_SUMMARY", fileName, this.mUnits,
                    this.GetScopeString(isMCAD)), "DESIGNSUMMARY", true);
            }
        }
        /// <summary>
        /// Returns the path of the first external source on the matching side, or an empty string
        /// when none matches.
        /// </summary>
        public string GetFileLocation(bool isMCAD)
        {
            if (ExternalSources() != null)
            {
                foreach (EDMDExternalSource extS in ExternalSources())
                {
                    if (extS.IsMCAD() == isMCAD)
                    {
                        return extS.GetExternalPath();
                    }
                }
            }
            return "";
        }
        /// <summary>
        /// Makes one note per simple text, resolving point references through the cached points.
        /// The result is null when there are no simple texts.
        /// </summary>
        public clsNote[] ToUDTNotes()
        {
            clsNote[] notes = null;
            if (SimpleTexts != null)
            {
                foreach (EDMDSimpleText text in SimpleTexts)
                {
                    Common.AddItem<clsNote>(ref notes, text.ToUDTNote(CartesianPoints(), mUnits));
                }
            }
            return notes;
        }
	}
}
