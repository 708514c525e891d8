/*
 * Builds copper, pad, trace, filled-area and board-outline geometry on a UDT board model from the
 * strata of an EDMD data set, and normalizes that model's layer stack.
 * ReadCopperDataForMultiLayerBoard walks every stratum and each of its shapes, matches the
 * stratum's metric lower bound to a UDT layer, and passes each composite curve to
 * AddObjectFromCompositeCurve. That method picks or creates the board, a pad, a trace or a filled
 * area, and the curve is then drawn into an extrusion of that object, split at intersection points
 * for trace-like curves. GetObjectFromPoints lets an existing pad be reused instead of duplicated.
 * ArrangeUDTLayers drops enclosing layers, sorts the rest, fills gaps and rebuilds board outline
 * extrusions in the same Layers array the reader searches.
 */
using cwLanguage;
using cwOPTDEF;
using cwUDTDEF;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Serialization;

using LORRELIO;


namespace LORRELIO
{
    public partial class EDMDDataSetBody : EDMDBase
    {
        #region Read Copper Objects

        /// <summary>
        /// Reads copper for each stratum into udtObj. layersModified decides two things: whether
        /// the top layer is first stretched to the highest stratum, and whether pads and test
        /// points on an unmatched layer are left relative. udtObj.Layers must be non-empty. The
        /// stretch also needs at least two layers and board extrusions. boardHeight is not read
        /// here.
        /// </summary>
        public void ReadCopperDataForMultiLayerBoard(clsUDTDEF udtObj, double boardHeight,bool layersModified)
        {
            clsLayer layer = null;
            // layerNo and layer survive from one stratum to the next: when the layer lookup is
            // skipped, the values of the previous lookup stay in force. extruNo counts extrusions
            // made for the current stratum.
            int layerNo = 0, extruNo = 0;
            clsExtrusion extrusion = null;
            // Shared by ref with AddObjectFromCompositeCurve, which may fill them from a pin's
            // item instance, and later overwritten with an extrusion centre before rotating.
            double centreX = 0, centreY=0;
            double dlUpperBound = udtObj.Layers[udtObj.Layers.Length - 1].upperBound;
            double dlLowerBound = udtObj.Layers[0].lowerBound;
            
            bool isCutOut = false;
            EDMDCompositeCurve[] curves = null;
            EDMDCurveSet2d curveSet = null;
            // Previous curve of the current curve set, used to detect multi-part curves; reset to
            // null after each set so sets never join.
            EDMDCompositeCurve pCurve = null;
            bool isConnected = false;
            int strtmIdx = 0;
            // Metric lower bounds already looked up, used to skip repeated layer searches when the
            // shared map is absent.
            ArrayList arrLowerBound = new ArrayList();
            clsBaseComponent.ComponentType compType = clsBoard.ComponentType.COPPER_FILLED_AREA; //Default is Filled Area

            // With no strata nothing is read, but the shared map below is still cleared.
            if (Stratums() != null) //Multi-Layer/Rigid-Flex
            {
                double sUpperBound = 0, sLowerBound = 0;
                if (layersModified)
                {
                    // First pass: finds the stratum with the highest upper bound and keeps its
                    // lower bound with it; the shapes resolved here are resolved again in the
                    // second pass.
                    foreach (EDMDStratum edmdStrm in Stratums())
                    {
                        edmdStrm.StratumTechnologyObj = GetStratumTech(edmdStrm.StratumTechnology);
                        edmdStrm.ShapeElementObj = GetShape(edmdStrm, 0);

                        if (edmdStrm.ShapeElementObj == null) continue;

                        curveSet = edmdStrm.ShapeElementObj.GetDefiningShapeCurveSet(CurveSet2ds());

                        // Compared with the stratum's own bounds, without ConvertUnits; on equal
                        // upper bounds the first stratum wins.
                        if (edmdStrm.GetUpperBound() > sUpperBound)
                        {
                            sUpperBound = edmdStrm.GetUpperBound();
                            sLowerBound = edmdStrm.GetLowerBound();
                        }
                    }

                    // Example: top layer 1.6 to 1.635 and highest stratum 1.6 to 1.7 give a top
                    // layer of 1.6 to 1.7 (height 0.1) and a layer below that now ends at 1.6.
                    if (sUpperBound > udtObj.Layers[udtObj.Layers.Length - 1].upperBound)
                    {
                        udtObj.Layers[udtObj.Layers.Length - 1].upperBound = sUpperBound;
                        udtObj.Layers[udtObj.Layers.Length - 1].lowerBound = sLowerBound;
                        var newHeight = sUpperBound - sLowerBound;
                        udtObj.Layers[udtObj.Layers.Length - 1].height = newHeight;
                        udtObj.Layers[udtObj.Layers.Length - 2].upperBound = sLowerBound;
                        udtObj.Layers[udtObj.Layers.Length - 2].height = udtObj.Layers[udtObj.Layers.Length - 2].upperBound - udtObj.Layers[udtObj.Layers.Length - 2].lowerBound;
                        int i = 0;
                        // Board extrusion 0 and the run of Cutout extrusions right after it get
                        // zMin set to the new top-layer height and zMax to the upper bound of
                        // layer 1; i counts how many were touched.
                        udtObj.Boards[0].Shape.Extrusions[i].zMin = newHeight;
                        udtObj.Boards[0].Shape.Extrusions[i].zMax = udtObj.Layers[1].upperBound;
                        i++;
                        while (udtObj.Boards[0].Shape.Extrusions[i].ExtrudeType == clsExtrusion.enmExtrudeType.Cutout)
                        {
                            udtObj.Boards[0].Shape.Extrusions[i].zMin = newHeight;
                            udtObj.Boards[0].Shape.Extrusions[i].zMax = udtObj.Layers[1].upperBound;
                            i++;
                        }
                        // The same number of extrusions counted from the end of the array get zMax
                        // = sLowerBound; for i = 2 these are Length-2 and Length-1.
                        while (i > 0)
                        {
                            udtObj.Boards[0].Shape.Extrusions[udtObj.Boards[0].Shape.Extrusions.Length - i].zMax = sLowerBound;
                            i--;
                        }
                    }
                }
                else
                {
                    // Without layer changes only the bottom layer's height is recomputed from its
                    // bounds.
                    udtObj.Layers[0].height = udtObj.Layers[0].upperBound - udtObj.Layers[0].lowerBound;
                }

                List<string> shapeList = new List<string>();
                // shapeList receives the shape names of the board outline and cutouts; the flag
                // tells whether that list may be used for skipping.
                bool isConfirmObtained = GetShapeNamesForBoardOutlineAndCutouts(ref shapeList);

                foreach (EDMDStratum edmdStrm in Stratums())
                {
                    extruNo = 0;
                    strtmIdx = 0;
                    edmdStrm.StratumTechnologyObj = GetStratumTech(edmdStrm.StratumTechnology);
                    // Shape index 0 is the stratum's first shape; further shapes are fetched at
                    // the end of the curve-set loop.
                    edmdStrm.ShapeElementObj = GetShape(edmdStrm, 0);

                    //Skip outline stratum of primary surface
                    if (string.Compare(edmdStrm.StratumType, "DesignLayerStratum", true) == 0 && string.Compare(edmdStrm.StratumSurfaceDesignation, "PrimarySurface", true) == 0)
                    {
                        // A primary-surface design layer stratum is skipped only when the names
                        // were confirmed and its id is listed; otherwise it is read like any other
                        // stratum.
                        if (isConfirmObtained && shapeList.Contains(edmdStrm.id))
                            continue;
                    }

                    // Declared per stratum so that all its shapes share it; cutout curves get this
                    // object back from AddObjectFromCompositeCurve and extend it.
                    clsBaseComponent cObj = null;

                    if (edmdStrm.ShapeElementObj == null) continue;

                    curveSet = edmdStrm.ShapeElementObj.GetDefiningShapeCurveSet(CurveSet2ds());

                    // Bounds are converted to metric because UDT layer bounds are compared against
                    // them.
                    double maxjht = ConvertUnits(edmdStrm.GetUpperBound(), mUnits, UnitsEnum.Metric);
                    double minjht = ConvertUnits(edmdStrm.GetLowerBound(), mUnits, UnitsEnum.Metric);
                    

                    #region Getting the Layer

                    // While the shared map exists every stratum is looked up; otherwise only the
                    // first stratum with a given lower bound is, and later ones reuse whatever
                    // layer and layerNo the last lookup left.
                    if (EDMDMain.IDXLayerVsLowerAndUpperBoundMap != null || arrLowerBound.Contains(minjht) == false)
                    {
                        layer = null;
                        layerNo = 0;
                        foreach (clsLayer item in udtObj.Layers)
                        {
                            // Tolerance 0.0001: a layer with lowerBound 0.035 matches minjht
                            // 0.03504. On a match layerNo is the layer's zero-based index.
                            if (Math.Abs(item.lowerBound - minjht) < 0.0001)
                            {
                                layer = item;
                                break;
                            }
                            layerNo++;
                        }
                        // With no match layerNo equals Layers.Length, so the last layer is taken
                        // and, for more than one layer, renumbered Length-1. This is the only way
                        // layerNo can equal Layers.Length, which the pad handling below tests.
                        if (layer == null && layerNo <= udtObj.nLayers)
                        {
                            layer = udtObj.Layers[layerNo - 1];
                            layer.number = (layerNo > 1) ? layerNo - 1 : layer.number;
                        }
                        arrLowerBound.Add(minjht);
                    }

                    // compType only feeds the feature name given to extrusions: traces on surface
                    // layers, filled areas elsewhere.
                    if (layer.type == clsLayer.layerType.Surface_Layer)
                    {
                        compType = clsBoard.ComponentType.COPPER_TRACE;
                    }
                    else
                    {
                        compType = clsBoard.ComponentType.COPPER_FILLED_AREA;
                    }

                    // One pass per shape of the stratum; strtmIdx selects the shape and the loop
                    // ends when GetShape returns null.
                    while (curveSet != null)
                    {
                        curves = GetCompositeCurves(curveSet);

                        // Set when the curve was split; decides whether OnTop is set per piece or
                        // once after the curves.
                        bool isCutOutGeomInThisShape = false;
                        EDMDTransformation trObj;
                        if (curves != null)
                        {
                            foreach (EDMDCompositeCurve curve in curves)
                            {
                                // True when the first present of the polyline, angle or circle
                                // object reports a positive thickness; false when none is present.
                                bool isAbleTpParseThicknessValue = false;

                                List<int> TraceIndexList = new List<int>();
                                EDMDCartesianPoint[] intersectionPoints = null;
                                if (curve.polyLineObj != null)
                                {
                                    isAbleTpParseThicknessValue = (curve.polyLineObj.GetThickness() > 0);
                                }
                                else if (curve.angleObj != null)
                                {
                                    isAbleTpParseThicknessValue = (curve.angleObj.GetThickness() > 0);
                                }
                                else if (curve.circleCentreObj != null)
                                {
                                    isAbleTpParseThicknessValue =  (curve.circleCentreObj.GetThickness() > 0);
                                }
                                // Case-insensitive TRACE prefix, or a trace layer with positive
                                // thickness, triggers the search for split points; otherwise
                                // TraceIndexList stays empty and the curve is read whole.
                                if (curve.Curve[0].ToUpper().StartsWith("TRACE") ||
                                    ((edmdStrm.IsTraceLayer() || edmdStrm.IsTraceLayer_New(layer.idxName)) && isAbleTpParseThicknessValue ))
                                {
                                    FindIntersectingPointIndexes(curve, ref TraceIndexList, ref intersectionPoints);
                                }

                                if (TraceIndexList.Count == 0)
                                {
                                    isCutOutGeomInThisShape = false;
                                    curve.GetCurveObject(PolyLines(), Arc, CircleCentres());

                                    // A connected curve creates no new object or extrusion; cObj
                                    // and extrusion carry over and the curve is appended to them.
                                    isConnected = AreCurvesConnected(pCurve, curve);//Multi part curves (CompositeCurves)

                                    if (isConnected == false)
                                    {
                                        bool clearGeometry = false;
                                        // clearGeometry is passed false, so the board's extrusions
                                        // are never cleared from here.
                                        cObj = AddObjectFromCompositeCurve(udtObj, curve, layer, ref clearGeometry, cObj, edmdStrm, ref centreX, ref centreY);
                                    }

                                    if (cObj != null)
                                    {
                                        // BOARD comes back only for substrate layers; then the
                                        // curve is drawn into the board's first extrusion rather
                                        // than a new one.
                                        isCutOut = cObj.Type == clsBoard.ComponentType.BOARD;
                                        if (isConnected == false)
                                        {
                                            if (isCutOut == false)
                                            {
                                                extrusion = cObj.Shape.AddExtrusion();
                                            }
                                            else
                                            {
                                                extrusion = cObj.Shape.Extrusions[0];
                                                // The first extrusion taken for this stratum wipes
                                                // the board extrusion's existing segments; later
                                                // ones keep them.
                                                if (extrusion.nLineSegments > 0 && extruNo == 0)
                                                {
                                                    extrusion.LineSegments = null;
                                                    extrusion.LineWidths = null;
                                                    extrusion.nLineSegments = 0;
                                                }
                                            }
                                            extruNo++;
                                            // Once the board extrusion holds segments, further
                                            // unconnected curves of the stratum are skipped.
                                            if (isCutOut && extrusion.nLineSegments > 0)
                                                continue;
                                        }
                                    }

                                    // Null when AddObjectFromCompositeCurve matched no category;
                                    // the curve is then dropped.
                                    if (cObj == null)
                                        continue;
                                    int pLineSeg = 0;
                                    // The last argument is -1 here, whereas the split branch
                                    // passes the next split index or the point count.
                                    ShapeFromCompositeCurveforCopper(curve, extrusion, edmdStrm.ShapeElementObj.ShapeDescriptionTransformation, ref pLineSeg, -1);
                                    extrusion.zMaxDef = clsExtrusion.enmZdefinition.RELATIVE_TO_BOTTOM_SURFACE;
                                    extrusion.zMinDef = clsExtrusion.enmZdefinition.RELATIVE_TO_TOP_SURFACE;
                                    // layerNo is the zero-based index found by the lookup, or
                                    // Layers.Length when none matched.
                                    extrusion.zMaxLayer = layerNo;
                                    extrusion.zMinLayer = layerNo;

                                    // Name is the CAD feature name for compType, a space, then the
                                    // layer name.
                                    extrusion.Name = clsOptions.Instance.GetCADFeatureName(ref compType) + " " + layer.name;

                                    // Absolute z is used only when layers were not modified, the
                                    // object is a pad or test point, and no layer matched, so the
                                    // last layer's bounds are copied in.
                                    if (layersModified == false)
                                    {
                                        if (cObj.Type == clsBoard.ComponentType.PAD || cObj.Type == clsBoard.ComponentType.TEST_POINT)
                                        {
                                            //Last Layer
                                            if (layerNo == udtObj.Layers.Length)
                                            {
                                                extrusion.zMaxDef = clsExtrusion.enmZdefinition.absolute;
                                                extrusion.zMinDef = clsExtrusion.enmZdefinition.absolute;
                                                extrusion.zMax = udtObj.Layers[layerNo - 1].upperBound;
                                                extrusion.zMin = udtObj.Layers[layerNo - 1].lowerBound;
                                            }
                                        }
                                    }
                                    if (curve.polyLineObj != null)
                                    {
                                        // Polyline thickness becomes the line width, converted to
                                        // metric.
                                        extrusion.LineWidth = ConvertUnits(curve.polyLineObj.GetThickness(), mUnits, UnitsEnum.Metric);
                                    }
                                    // For an open filled-area profile a LINE segment is added,
                                    // starting at the x2/y2 of the segment at index
                                    // nLineSegments-1 and ending at the first segment's start
                                    // point.
                                    if ((extrusion.ClosedProfile == false) && (cObj.Type == clsBoard.ComponentType.FILLED_AREA))
                                    {
                                        clsLineSegment ls;
                                        ls = extrusion.AddLineSegment(0);
                                        ls.x1 = extrusion.LineSegments[extrusion.nLineSegments - 1].x2;
                                        ls.y1 = extrusion.LineSegments[extrusion.nLineSegments - 1].y2;
                                        ls.x2 = extrusion.LineSegments[0].x1;
                                        ls.y2 = extrusion.LineSegments[0].y1;
                                        ls.segType = clsLineSegment.enumsegType.LINE;

                                    }
                                }
                                else if (TraceIndexList.Count > 0)
                                {
                                    // Split branch: the curve is drawn piece by piece, one piece
                                    // per remaining split index plus a final piece.
                                    isCutOutGeomInThisShape = true;

                                    int nLineSeg = 0;
                                    // Each pass ends at the next split index, or at the point
                                    // count once the list is empty; with indexes 3 and 7 and 10
                                    // points the ends are 3, 7 and 10. The loop relies on
                                    // ShapeFromCompositeCurveforCopper moving nLineSeg forward
                                    // through its ref argument.
                                    while (TraceIndexList.Count > 0 || nLineSeg < intersectionPoints.Length)
                                    {
                                        curve.GetCurveObject(PolyLines(), Arc, CircleCentres());

                                        // pCurve does not change during the passes, so every piece
                                        // gets the same answer; an unconnected curve gets a new
                                        // object for each piece.
                                        isConnected = AreCurvesConnected(pCurve, curve);//Multi part curves (CompositeCurves)
                                        if (isConnected == false)
                                        {
                                            bool clearGeometry = false;
                                            cObj = AddObjectFromCompositeCurve(udtObj, curve, layer, ref clearGeometry, cObj, edmdStrm, ref centreX, ref centreY);
                                        }

                                        if (cObj != null)
                                        {
                                            isCutOut = cObj.Type == clsBoard.ComponentType.BOARD;
                                            if (isConnected == false)
                                            {
                                                if (isCutOut == false)
                                                {
                                                    extrusion = cObj.Shape.AddExtrusion();
                                                }
                                                else
                                                {
                                                    extrusion = cObj.Shape.Extrusions[0];
                                                    if (extrusion.nLineSegments > 0 && extruNo == 0)
                                                    {
                                                        extrusion.LineSegments = null;
                                                        extrusion.LineWidths = null;
                                                        extrusion.nLineSegments = 0;
                                                    }
                                                }
                                                extruNo++;
                                                // break leaves the split loop, so the curve's
                                                // remaining pieces are not drawn.
                                                if (isCutOut && extrusion.nLineSegments > 0)
                                                    break;
                                            }
                                        }

                                        if (cObj != null)
                                        {
                                            ShapeFromCompositeCurveforCopper(curve, extrusion, edmdStrm.ShapeElementObj.ShapeDescriptionTransformation, ref nLineSeg, TraceIndexList.Count > 0 ? TraceIndexList[0] : intersectionPoints.Length);
                                            extrusion.zMaxDef = clsExtrusion.enmZdefinition.RELATIVE_TO_BOTTOM_SURFACE;
                                            extrusion.zMinDef = clsExtrusion.enmZdefinition.RELATIVE_TO_TOP_SURFACE;
                                            extrusion.zMaxLayer = layerNo;
                                            if (cObj.Type == clsBoard.ComponentType.FILLED_AREA)
                                            {
                                                // Filled areas use layer.number, which can differ
                                                // from layerNo after the fallback renumbers the last
                                                // layer.
                                                extrusion.zMinLayer = layer.number;
                                            }
                                            else
                                            {
                                                extrusion.zMinLayer = layerNo;
                                            }
                                            
                                            extrusion.Name = clsOptions.Instance.GetCADFeatureName(ref compType) + " " + layer.name;
                                            if (layersModified == false)
                                            {
                                                if (cObj.Type == clsBoard.ComponentType.PAD || cObj.Type == clsBoard.ComponentType.TEST_POINT)
                                                {
                                                    //Last Layer
                                                    if (layerNo == udtObj.Layers.Length)
                                                    {
                                                        extrusion.zMaxDef = clsExtrusion.enmZdefinition.absolute;
                                                        extrusion.zMinDef = clsExtrusion.enmZdefinition.absolute;
                                                        extrusion.zMax = udtObj.Layers[layerNo - 1].upperBound;
                                                        extrusion.zMin = udtObj.Layers[layerNo - 1].lowerBound;
                                                    }
                                                }
                                            }
                                            if (curve.polyLineObj != null)
                                            {
                                                extrusion.LineWidth = ConvertUnits(curve.polyLineObj.GetThickness(), mUnits, UnitsEnum.Metric);
                                            }
                                            if ((extrusion.ClosedProfile == false) && (cObj.Type == clsBoard.ComponentType.FILLED_AREA))
                                            {
                                                clsLineSegment ls;
                                                ls = extrusion.AddLineSegment(0);
                                                ls.x1 = extrusion.LineSegments[extrusion.nLineSegments - 1].x2;
                                                ls.y1 = extrusion.LineSegments[extrusion.nLineSegments - 1].y2;
                                                ls.x2 = extrusion.LineSegments[0].x1;
                                                ls.y2 = extrusion.LineSegments[0].y1;
                                                ls.segType = clsLineSegment.enumsegType.LINE;

                                            }
                                        }
                                        // Consumes the split index just used; once the list is
                                        // empty, one more pass runs only if nLineSeg is still
                                        // short of the point count.
                                        if (TraceIndexList.Count > 0)
                                            TraceIndexList.RemoveAt(0);

                                        // Anything other than the bottom-surface designation
                                        // counts as top.
                                        cObj.Shape.OnTop = edmdStrm.StratumSurfaceDesignation != StringEnum.GetStringValue(EDMDStratum.EDMDStratumSurfaceDesignationEnum.BottomSurface);
                                    }
                                }
                                // Kept so the next curve in the set can be tested for connection
                                // to this one.
                                pCurve = curve;
                            }
                            pCurve = null;
                        }
                        // For unsplit shapes OnTop is set once, after all curves, on the last
                        // object produced.
                        if (isCutOutGeomInThisShape == false && cObj != null)
                        {
                            cObj.Shape.OnTop = edmdStrm.StratumSurfaceDesignation != StringEnum.GetStringValue(EDMDStratum.EDMDStratumSurfaceDesignationEnum.BottomSurface);
                        }

                        // Bottom-side objects have their rotation mirrored, e.g. 90 becomes -90.
                        if (cObj != null && cObj.Shape.Rotation != 0 && cObj.Shape.OnTop == false)
                        {
                            cObj.Shape.Rotation = -(cObj.Shape.Rotation);
                        }

                        // A nonzero shape rotation in degrees is applied to the last extrusion
                        // written, about that extrusion's own centre.
                        trObj = edmdStrm.ShapeElementObj.ShapeDescriptionTransformation;
                        if (trObj != null && extrusion != null)
                        {
                            double rot = trObj.GetRotation(AngularUnitsEnum.Degs);
                            if (0 != rot)
                            {
                                extrusion.GetCentre(ref centreX, ref centreY);
                                extrusion.Rotate(rot, centreX, centreY);
                            }
                        }

                        strtmIdx++;
                        edmdStrm.ShapeElementObj = GetShape(edmdStrm, strtmIdx);
                        if (edmdStrm.ShapeElementObj != null)
                            curveSet = edmdStrm.ShapeElementObj.GetDefiningShapeCurveSet(CurveSet2ds());
                        else
                            curveSet = null;
                    }


                    #endregion //Getting the Layer

                }
            }
            // The map lives on EDMDMain and is emptied and dropped after the read, so later reads
            // look up layers only for new lower bounds.
            if (EDMDMain.IDXLayerVsLowerAndUpperBoundMap != null)
            {
                EDMDMain.IDXLayerVsLowerAndUpperBoundMap.Clear();
                EDMDMain.IDXLayerVsLowerAndUpperBoundMap = null;
            }
        }

        /// <summary>
        /// Rewrites objECAD.Layers, nLayers and, when gaps exist, the board's extrusions. Zero or
        /// one layer leaves everything unchanged.
        /// </summary>
        public void ArrangeUDTLayers(clsUDTDEF objECAD)
        {
            List<string> displayStratumNames = new List<string>();
            if (objECAD.Layers.Length <= 1)
                return;
            List<clsLayer> lyrsLst = new List<clsLayer>();
            // A layer is dropped when its bounds enclose any later layer: 0 to 1.6 goes when 0.5
            // to 0.6 follows. Of two identical layers the earlier is dropped.
            for (int i = 0; i < objECAD.Layers.Length; i++)
            {
                bool IsInsideLayer = false;
                for (int j = i + 1; j < objECAD.Layers.Length; j++)
                {
                    if (objECAD.Layers[i].lowerBound <= objECAD.Layers[j].lowerBound && objECAD.Layers[i].upperBound >= objECAD.Layers[j].upperBound)
                    {
                        IsInsideLayer = true;
                        break;
                    }
                }
                if (IsInsideLayer == false)
                    lyrsLst.Add(objECAD.Layers[i]);
            }
            objECAD.Layers = lyrsLst.ToArray();
            objECAD.nLayers = objECAD.Layers.Length;
            // Exchange sort ascending by lowerBound; equal lower bounds may change order.
            for (int i = 0; i < objECAD.Layers.Length; i++)
            {
                for (int j = i + 1; j < objECAD.Layers.Length; j++)
                {
                    if (objECAD.Layers[i].lowerBound > objECAD.Layers[j].lowerBound)
                    {
                        clsLayer tempLayer = objECAD.Layers[i];
                        objECAD.Layers[i] = objECAD.Layers[j];
                        objECAD.Layers[j] = tempLayer;
                    }
                }
            }

            // A rebuild happens when any adjacent pair is more than 0.001 apart between upper and
            // next lower bound.
            double tolerance = 0.001;
            bool isLayersMissing = false;
            for (int i = 1; i < objECAD.Layers.Length; i++)
            {
                if (Math.Abs(objECAD.Layers[i-1].upperBound-objECAD.Layers[i].lowerBound) > tolerance)
                {
                    isLayersMissing = true;
                    break;
                }
            }
            if (isLayersMissing == true)
            {
                List<clsLayer> lyrsLst1 = new List<clsLayer>();
                // The first layer object is kept as is; later layers are rebuilt as new clsLayer
                // objects carrying only type, bounds, height, name, idxName and number.
                lyrsLst1.Add(objECAD.Layers[0]);
                displayStratumNames.Add(objECAD.Layers[0].idxName);
                for (int i = 1; i < objECAD.Layers.Length; i++)
                {
                    bool isMatchingDiel = true;
                    // A gap of exactly 0.001 is filled here even though it alone would not have
                    // triggered the rebuild.
                    if (Math.Abs(objECAD.Layers[i - 1].upperBound - objECAD.Layers[i].lowerBound ) < tolerance)
                    {
                        isMatchingDiel = false;
                    }
                    if (isMatchingDiel)
                    {
                        // The filler covers the gap, e.g. 1.5 to 1.6 with height 0.1. Its type is
                        // opposite to the previous layer's, and the current layer's type is
                        // flipped to match.
                        clsLayer nonCopperLayer = new clsLayer();
                        if (objECAD.Layers[i - 1].type == clsLayer.layerType.Substrate_Layer)
                        {
                            nonCopperLayer.type = clsLayer.layerType.Surface_Layer;
                            objECAD.Layers[i].type = clsLayer.layerType.Substrate_Layer;
                        }
                        else
                        {
                            nonCopperLayer.type = clsLayer.layerType.Substrate_Layer;
                            objECAD.Layers[i].type = clsLayer.layerType.Surface_Layer;
                        }
                        nonCopperLayer.lowerBound = objECAD.Layers[i - 1].upperBound;
                        nonCopperLayer.upperBound = objECAD.Layers[i].lowerBound;
                        nonCopperLayer.height = nonCopperLayer.upperBound - nonCopperLayer.lowerBound;
                        // number is the zero-based position in the new list at the time of
                        // insertion.
                        nonCopperLayer.number = lyrsLst1.Count;
                        nonCopperLayer.name = "Layer " + (lyrsLst1.Count);
                        lyrsLst1.Add(nonCopperLayer);
                    }
                    clsLayer copperLayer = new clsLayer();
                    copperLayer.type = objECAD.Layers[i].type;
                    copperLayer.upperBound = objECAD.Layers[i].upperBound;
                    copperLayer.lowerBound = objECAD.Layers[i].lowerBound;
                    copperLayer.height = copperLayer.upperBound - copperLayer.lowerBound;
                    copperLayer.name = "Layer " + (lyrsLst1.Count);
                    displayStratumNames.Add(objECAD.Layers[i].idxName);
                    copperLayer.idxName = objECAD.Layers[i].idxName;
                    copperLayer.number = lyrsLst1.Count;
                    lyrsLst1.Add(copperLayer);
                }
                // Names become 1-based, and types are re-alternated from the first layer's type,
                // overriding those chosen above: surface, substrate, surface, and so on.
                for (int i = 0; i < lyrsLst1.Count; i++)
                {
                    lyrsLst1[i].name = "Layer " + (i + 1);
                    if (i >= 1)
                    {
                        if (lyrsLst1[i - 1].type == clsLayer.layerType.Surface_Layer)
                        {
                            lyrsLst1[i].type = clsLayer.layerType.Substrate_Layer;
                        }
                        else
                        {
                            lyrsLst1[i].type = clsLayer.layerType.Surface_Layer;
                        }
                    }
                }
                objECAD.Layers = lyrsLst1.ToArray();
                objECAD.nLayers = lyrsLst1.Count;
                int layerno = 1;
                // Each original board extrusion gets absolute z spanning the first layer; layerno
                // gives them layer numbers 1, 2, 3 in order, and all are named Board_Outline 1.
                int originalExtruCount = objECAD.Boards[0].Shape.Extrusions.Length;
                for (int i = 0; i < originalExtruCount; i++)
                {
                    objECAD.Boards[0].Shape.Extrusions[i].zMaxDef = clsExtrusion.enmZdefinition.absolute;
                    objECAD.Boards[0].Shape.Extrusions[i].zMinDef = clsExtrusion.enmZdefinition.absolute;
                    objECAD.Boards[0].Shape.Extrusions[i].zMaxLayer = layerno;
                    objECAD.Boards[0].Shape.Extrusions[i].zMinLayer = layerno;
                    objECAD.Boards[0].Shape.Extrusions[i].zMin = objECAD.Layers[0].lowerBound;
                    objECAD.Boards[0].Shape.Extrusions[i].zMax = objECAD.Layers[0].upperBound;
                    objECAD.Boards[0].Shape.Extrusions[i].Name = "Board_Outline 1";
                    layerno++;
                }
                // The first substrate layer gets no copies; each later substrate layer gets a copy
                // of every original extrusion with its zero-based index as layer and its own
                // bounds as z.
                bool isOnceDone = true;
                for (int i = 0; i < objECAD.Layers.Length; i++)
                {
                    if (objECAD.Layers[i].type == clsLayer.layerType.Substrate_Layer)
                    {
                        if (isOnceDone)
                        {
                            isOnceDone = false;
                        }
                        else
                        {
                            for (int j = 0; j < originalExtruCount; j++)
                            {
                                int Extruindex = objECAD.Boards[0].Shape.Extrusions.Length;
                                clsExtrusion extru = objECAD.Boards[0].Shape.Extrusions[j];
                                // AddExtrusion grows the array, and the slot at the old length is
                                // then replaced by the copy; the name uses the count after growth.
                                objECAD.Boards[0].Shape.AddExtrusion();
                                objECAD.Boards[0].Shape.Extrusions[Extruindex] = extru.Copy();
                                objECAD.Boards[0].Shape.Extrusions[Extruindex].zMaxLayer = i;
                                objECAD.Boards[0].Shape.Extrusions[Extruindex].zMinLayer = i;
                                objECAD.Boards[0].Shape.Extrusions[Extruindex].zMin = objECAD.Layers[i].lowerBound;
                                objECAD.Boards[0].Shape.Extrusions[Extruindex].zMax = objECAD.Layers[i].upperBound;
                                objECAD.Boards[0].Shape.Extrusions[Extruindex].zMaxDef = clsExtrusion.enmZdefinition.absolute;
                                objECAD.Boards[0].Shape.Extrusions[Extruindex].zMinDef = clsExtrusion.enmZdefinition.absolute;
                                objECAD.Boards[0].Shape.Extrusions[Extruindex].Name = "Board_Outline " + objECAD.Boards[0].Shape.nExtrusions;
                            }
                        }
                    }
                }
            }
            else
            {
                for (int i = 0; i < objECAD.nLayers; i++)
                {
                    objECAD.Layers[i].name = "Layer " + (i + 1);
                    displayStratumNames.Add(objECAD.Layers[i].idxName);
                }
                // Without gaps, layers are only renamed and the board extrusions are built by
                // SetBoardExtrusionsForAllLayers.
                SetBoardExtrusionsForAllLayers(ref objECAD);
            }
            // Every layer but the last that is not a surface layer takes its display name as
            // idxName; surface layers keep the idxName the reader passes to IsTraceLayer_New and
            // IsPadLayer_New.
            for(int i=0;i<objECAD.Layers.Length - 1;i++)
            {
                if(objECAD.Layers[i].type != clsLayer.layerType.Surface_Layer)
                {
                    objECAD.Layers[i].idxName = objECAD.Layers[i].name;
                }
            }
        }

        /// <summary>
        /// Returns the first pad or filled area whose first extrusion starts exactly at the first
        /// point converted to metric, and whose name equals objName when objName is given. The
        /// comparison is exact double equality. Null points, other types or no match give null.
        /// Double.Parse reads the coordinate strings with the current culture.
        /// </summary>
        private clsBaseComponent GetObjectFromPoints(clsBaseComponent.ComponentType compType, clsUDTDEF udtObj, EDMDCartesianPoint[] points, string objName)
        {
            clsBaseComponent[] arrComps = null;
            if (points == null)
            {
                return null;
            }

            switch (compType)
            {
                case clsBaseComponent.ComponentType.PAD:
                    arrComps = udtObj.Boards[0].Pads;
                    break;
                case clsBaseComponent.ComponentType.FILLED_AREA:
                    arrComps = udtObj.Boards[0].FilledAreas;
                    break;
                default:
                    break;
            }
            if (arrComps != null)
            {
                foreach (clsBaseComponent cmp in arrComps)
                {
                    if ((string.IsNullOrEmpty(objName) || (objName == cmp.Name)) && (cmp.Shape.Extrusions[0].LineSegments[0].x1 == (ConvertUnits(Double.Parse(points[0].X.Value), mUnits, UnitsEnum.Metric)) && (cmp.Shape.Extrusions[0].LineSegments[0].y1 == (ConvertUnits(Double.Parse(points[0].Y.Value), mUnits, UnitsEnum.Metric)))))
                    {
                        return cmp;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Chooses the object a curve belongs to, testing in this order: substrate layer gives the
        /// board, a CUTOUT name gives prevObj, pad markers give a pad, trace markers give a trace,
        /// and a FILLEDAREA name or non-positive thickness gives a filled area. Anything else gives
        /// null.
        /// </summary>
        public clsBaseComponent AddObjectFromCompositeCurve(clsUDTDEF udtObj, EDMDCompositeCurve curve, clsLayer layer, ref bool clearBoardGeometry, clsBaseComponent prevObj,EDMDStratum stratum, ref double centreX, ref double centreY)
        {
            string curveType = "";
            string designator = "";
            // Starts true, so a curve with none of the three geometry objects counts as having
            // thickness.
            bool isAbleTpParseThicknessValue = true;
            
            if (curve.polyLineObj != null)
            {
                isAbleTpParseThicknessValue = (curve.polyLineObj.GetThickness() > 0);
            }
            else if (curve.angleObj != null)
            {
                isAbleTpParseThicknessValue = (curve.angleObj.GetThickness() > 0);
            }
            else if (curve.circleCentreObj != null)
            {
                isAbleTpParseThicknessValue = (curve.circleCentreObj.GetThickness() > 0);
            }
            // With no curve names curveType stays empty, so only the layer and stratum tests can
            // match.
            if (curve.Curve != null)
            {
                curveType = curve.Curve[0];
            }

            if (layer.type == clsLayer.layerType.Substrate_Layer)
            { //Board Shape for Substrates
                // Both calls in this document pass false, so the board's extrusions are returned
                // untouched.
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
                // Cutout curves return the previous object, so their geometry is added to it.
                return prevObj;
            }
            else if (curveType.ToUpper().StartsWith("PAD") || stratum.IsPadsLayer() || stratum.IsPadLayer_New(layer.idxName))
            {
                clsPad pad = null;
                EDMDCartesianPoint[] points;
                points = GetPointsFromCurve(curve, out designator);

                // An existing pad at the same first point and designator is reused; otherwise a
                // new pad is added.
                pad = (clsPad)GetObjectFromPoints(clsBoard.ComponentType.PAD, udtObj, points, designator);
                if (pad == null)
                {
                    pad = udtObj.Boards[0].AddPad();
                }
                if (stratum.ShapeElementObj != null)
                {
                    pad.Name = stratum.ShapeElementObj.Description;
                }
                if (string.IsNullOrEmpty(pad.Name))
                {
                    pad.Name = curveType;
                }
                if (pad.Name != "" && pad.Name.Contains("PIN_NUMBER"))
                {
                    // Takes the text 11 characters past the start of PIN_NUMBER and strips quotes:
                    // PIN_NUMBER="U1.3" yields U1.3.
                    pad.AssPinID = pad.Name.Substring(pad.Name.IndexOf("PIN_NUMBER") + 11).Replace("\"", "");

                    #region GetCentreOfPinForSet(4200022)
                    // The part before the last dot, U1 in that example, names the item instance
                    // whose rotation and position set the pad rotation and the shared centre.
                    EDMDItemInstance itInstance = pad.AssPinID.LastIndexOf(".") < 0 ? null : GetItemInstanceByName(pad.AssPinID.Substring(0, pad.AssPinID.LastIndexOf(".")), Items());
                    if (itInstance != null)
                    {
                        pad.Shape.Rotation = itInstance.GetRotation(AngularUnitsEnum.Degs);
                        centreX = itInstance.GetX(mUnits, UnitsEnum.Metric);
                        centreY = itInstance.GetY(mUnits, UnitsEnum.Metric);
                    }
                    #endregion
                }
                layer.AddExistingPad(pad);
                // Layer number 0 puts the pad on the bottom; every other number puts it on top.
                pad.OnTop = layer.number != 0;
                return pad;
            }
            else if ((curveType.ToUpper().StartsWith("TRACE")) || ((stratum.IsTraceLayer() || stratum.IsTraceLayer_New(layer.idxName)) && isAbleTpParseThicknessValue ))
            {
                clsTrace trace = null;
                // Traces are never reused; each call adds a new one.
                trace = udtObj.Boards[0].AddTrace();
                if (stratum.ShapeElementObj != null)
                {
                    trace.Name = stratum.ShapeElementObj.Description;
                }
                if (string.IsNullOrEmpty(trace.Name))
                {
                    trace.Name = curveType;
                }
                trace.OnTop = layer.number != 0;
                layer.AddExistingTrace(trace);
                return trace;
            }
            else if ((curveType.ToUpper().StartsWith("FILLEDAREA")) || !isAbleTpParseThicknessValue)
            {
                clsFilledArea filledArea = null;

                // A new filled area is always added, named by curveType, which may be empty.
                filledArea = udtObj.Boards[0].AddFilledArea();
                filledArea.Name = curveType;
                filledArea.OnTop = layer.number != 0;
                layer.AddExistingFilledArea(filledArea);
                return filledArea;
            }

            return null;
        }
        #endregion Read Copper
    }
}
