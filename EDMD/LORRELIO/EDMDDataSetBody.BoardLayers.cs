/*
 * Adds the board layer structure to the body node and supplies helpers for shapes, revision
 * lookups and part associations. AddBoardLayers appends one assembly item per layer to the shared
 * Item5 array, then a "PCB" assembly whose instances carry each layer's upper bound, lower bound
 * and layer type, plus a second "layers_1_span_N" assembly for baseline output. Item ids are
 * "ITEM" plus a running counter kept equal to the item's 1-based position in Item5, so the
 * counters passed by ref must advance in step with each Array.Resize. The other helpers turn
 * extrusion line segments into curve sets and shape elements, read transaction ids and history
 * records from a revision's change node, and find the component instance a hole or keepout belongs
 * to.
 */
using System;
using System.Xml.Serialization;
using cwUDTDEF;
using cwOPTDEF;
using belbeLor;
using System.Windows.Forms;
using cwLanguage;

namespace LORRELIO
{
    /// <summary>
    /// class for writing the body node of an x.mxw file
    /// </summary>
    public partial class EDMDDataSetBody : EDMDBase
    {
        #region Methods
        /// <summary>
        /// function to add layers using extrusion objects for baseline output
        /// </summary>
        public void AddBoardLayers(clsExtrusion[] objExtrusions, UnitsEnum units, bool baseLine, int numExtPerLayer,  ref clsLayer[] objLayers)
        {
            // The counter is the 1-based position the next appended item will take, which becomes
            // its "ITEM" id. For example, if Item5 already holds 4 items, the first layer item
            // becomes ITEM5.
            int itemCount = 1;

            if (Item5 != null)
            {
                itemCount = Item5.Length + 1;
            }

            // Remembers the id of the first layer item so that instances written later can point
            // back at the layer items. For example, with 3 layers starting at 5, the layer items
            // are ITEM5 to ITEM7 and the PCB assembly is ITEM8.
            int topLevelItemCount = itemCount;
            int layerCount = 1;

            // Writes one item per entry in objLayers. Only the count of layers is used here; the
            // bounds and type go on the instances below.
            for (int layercounter = 0; layercounter < objLayers.Length; layercounter++)
            {
                this.WriteLayerItem(baseLine, ref itemCount, ref layerCount);
            }

            // Resets the counter so that instance names restart at INNER_LAYER_1 and match the
            // layer item names.
            layerCount = 1;

            // The master takes the id that comes after the last layer item. It is only appended to
            // Item5 once all its instances have been added.
            EDMDItem objMasterItem = new EDMDItem();

            objMasterItem.id = "ITEM" + itemCount.ToString();
            objMasterItem.Name = "PCB";
            objMasterItem.Description = "ActivePassivePCB";
            objMasterItem.ItemType = "assembly";

            objMasterItem.Identifier = new EDMDIdentifier();

            if (baseLine)
            {
                objMasterItem.Identifier.SystemScope = "MCADSYSTEM";
            }
            else
            {
                objMasterItem.Identifier.SystemScope = "ECADSYSTEM";
            }

            objMasterItem.Identifier.Number = "PCB";
            objMasterItem.Identifier.Version = 1;
            objMasterItem.Identifier.Revision = 0;
            objMasterItem.Identifier.Sequence = 0;
            objMasterItem.ReferenceName = objMasterItem.Name;

            // Bounds are derived from the extrusions only when the last layer has no bounds set
            // (both are zero) and the first extrusion has a non-zero z range. Otherwise the layers
            // keep the bounds they arrived with.
            if (objLayers.Length > 0)
            {
                if ((objLayers[objLayers.Length - 1].upperBound == 0 && objLayers[objLayers.Length - 1].lowerBound == 0)
                    && (objExtrusions[0].zMin != 0 || objExtrusions[0].zMax != 0))
                {
                    // When the stack starts with a core, even-indexed layers are cores and
                    // odd-indexed layers take an extrusion's z range. A core sits directly below
                    // the next unused extrusion. Once extrusions run out, it is stacked on top of
                    // the previous layer using its own height.
                    if (objLayers[0].type == clsLayer.layerType.core)
                    {
                        int extCount = 0;

                        for (int layercounter = 0; layercounter < objLayers.Length; layercounter++)
                        {
                            double objectHeight = objLayers[layercounter].height;

                            if (layercounter % 2 == 0)
                            {
                                if (extCount < objExtrusions.Length)
                                {
                                    // For example, a core of height 0.2 below an extrusion
                                    // spanning 1.0 to 1.035 gets bounds 0.8 to 1.0, and the next
                                    // layer gets 1.0 to 1.035.
                                    objLayers[layercounter].upperBound = objExtrusions[extCount].zMin;
                                    objLayers[layercounter].lowerBound = objLayers[layercounter].upperBound - objectHeight;
                                }
                                else
                                {
                                    objLayers[layercounter].lowerBound = objLayers[layercounter - 1].upperBound;
                                    objLayers[layercounter].upperBound = objLayers[layercounter].lowerBound + objectHeight;
                                }
                            }
                            else
                            {
                                objLayers[layercounter].upperBound = objExtrusions[extCount].zMax;
                                objLayers[layercounter].lowerBound = objExtrusions[extCount].zMin;
                                extCount++;
                            }
                        }
                    }
                    else
                    {
                        // Otherwise even-indexed layers copy extrusion extCount's z range, and
                        // odd-indexed layers fill the gap from that extrusion's zMax to the next
                        // extrusion's zMin. For example, extrusions spanning 0 to 0.035 and 0.2 to
                        // 0.235 give layers of 0 to 0.035, 0.035 to 0.2, and 0.2 to 0.235.
                        int extCount = 0;

                        for (int layercounter = 0; layercounter < objLayers.Length; layercounter++)
                        {
                            if (layercounter % 2 == 0)
                            {
                                objLayers[layercounter].lowerBound = objExtrusions[extCount].zMin;
                                objLayers[layercounter].upperBound = objExtrusions[extCount].zMax;
                            }
                            else
                            {
                                objLayers[layercounter].lowerBound = objExtrusions[extCount].zMax;
                                objLayers[layercounter].upperBound = objExtrusions[extCount + 1].zMin;
                                extCount++;
                            }
                        }
                    }
                }
            }

            // Starts instance references at the first layer item, so the n-th instance written
            // points at ITEM(topLevelItemCount + n - 1).
            int instanceItemCount = topLevelItemCount;

            // Walks the layers from last to first. The first instance written, named INNER_LAYER_1
            // and pointing at the first layer item, therefore carries the bounds of the last entry
            // in objLayers.
            for (int layercounter = objLayers.Length - 1; layercounter >= 0; layercounter--)
            {
                this.WriteLayerItemInstance(baseLine, ref objMasterItem, ref instanceItemCount, ref layerCount, ref objLayers[layercounter]);
            }

            // itemCount is Item5.Length + 1 at this point, so the resize adds exactly one slot and
            // the master's id matches its position.
            Array.Resize(ref Item5, itemCount);
            Item5[Item5.Length - 1] = objMasterItem;
            // Advances the counter so the second assembly, if written, gets the next id.
            itemCount++;

            // if writing a baseline file we will add two more items, which we can think
            // of as top level assemblies in an x-file import. The reason for this is when we have to
            // define relative positions of the layers of the board, only axial distances are given
            // and each layer is filled, so we cannot really add offsets to the board shape as a whole, as the layers
            // would be cutback to the size of the board shape. We have to create top level assemblies that have the correct
            // offset also. The instances from the first of these top level assemblies will be positioned at 0,0,0. Once 
            // the layers are defined we will use these first two items to create the third top level assembly, the 
            // offset values can then be correctly assigned to the layers, as they will be created in the correct dimensions
            // in the first top level assembly.
            // This is all only necessary when dealing with mcad files. IDF files positioning data can more adequately by
            // converted into axial distances, as a layer shape in IDF files are usually defined as a single closed curve.
            if (baseLine)
            {
                // A second assembly with the same layer instances as PCB, named after the number
                // of layers it spans. For example, 5 layers gives "layers_1_span_5".
                EDMDItem objMasterItemR = new EDMDItem();

                objMasterItemR.id = "ITEM" + itemCount.ToString();
                objMasterItemR.Name = "layers_1_span_" + objLayers.Length.ToString();
                objMasterItemR.Description = "ActivePassivePCB";
                objMasterItemR.ItemType = "assembly";

                objMasterItemR.Identifier = new EDMDIdentifier();

                if (baseLine)
                {
                    objMasterItemR.Identifier.SystemScope = "MCADSYSTEM";
                }
                else
                {
                    objMasterItemR.Identifier.SystemScope = "ECADSYSTEM";
                }

                objMasterItemR.Identifier.Number = "PCB";
                objMasterItemR.Identifier.Version = 1;
                objMasterItemR.Identifier.Revision = 0;
                objMasterItemR.Identifier.Sequence = 0;
                objMasterItemR.ReferenceName = objMasterItemR.Name;

                // Both counters are reset so this assembly's instances reference the same layer
                // items, under the same names, as those of PCB.
                instanceItemCount = topLevelItemCount;
                layerCount = 1;

                for (int layercounter = objLayers.Length - 1; layercounter >= 0; layercounter--)
                {
                    this.WriteLayerItemInstance(baseLine, ref objMasterItemR, ref instanceItemCount, ref layerCount, ref objLayers[layercounter]);
                }

                // Same append pattern as for PCB: one extra slot, with the id number equal to the
                // new length.
                Array.Resize(ref Item5, itemCount);
                Item5[Item5.Length - 1] = objMasterItemR;
                itemCount++;
            }
        }

        /// <summary>
        /// Function to write the layer Item node
        /// </summary>
        private void WriteLayerItem(bool baseLine, ref int itemCount, ref int layerCount)
        {
            // Builds an empty assembly item for one layer, named INNER_LAYER_<layerCount> with id
            // ITEM<itemCount>.
            EDMDItem objLayer = new EDMDItem();
            objLayer.id = "ITEM" + itemCount.ToString();
            objLayer.ItemType = "assembly";
            objLayer.ReferenceName = "INNER_LAYER_" + layerCount.ToString();
            objLayer.Name = objLayer.ReferenceName;
            objLayer.Description = "ActivePassivePCB";
            objLayer.Identifier = new EDMDIdentifier();

            if (baseLine)
            {
                objLayer.Identifier.SystemScope = "MCADSYSTEM";
            }
            else
            {
                objLayer.Identifier.SystemScope = "ECADSYSTEM";

            }

            objLayer.Identifier.Number = "PCB"; //no number given in file, we therefore use PCB
            objLayer.Identifier.Version = 1;
            objLayer.Identifier.Revision = 0;
            objLayer.Identifier.Sequence = 0;

            // Resizes Item5 to itemCount instead of appending. The caller must keep itemCount
            // equal to Item5.Length + 1, because a smaller value would drop existing items and a
            // larger one would leave null slots.
            Array.Resize(ref Item5, itemCount);
            Item5[Item5.Length - 1] = objLayer;

            // Both counters come back to the caller advanced, so the next call writes ITEM<n+1>
            // and INNER_LAYER_<m+1>.
            itemCount += 1;
            layerCount += 1;
        }

        /// <summary>
        /// Function to write the layer item instance
        /// </summary>
        private void WriteLayerItemInstance(bool baseLine, ref EDMDItem objMasterItem, ref int itemCount, ref int layerCount, ref clsLayer objLayer)
        {
            // Builds one layer instance carrying three user properties: UpperBound, LowerBound and
            // LayerType, each with a system scope chosen by baseLine.
            EDMDItemInstance objItemInstance = new EDMDItemInstance();

            // Sized to exactly three slots, which are filled in order below as upper bound, lower
            // bound and type.
            Array.Resize(ref objItemInstance.UserProperty, 3);

            EDMDUserSimpleProperty10 upUpperBound = new EDMDUserSimpleProperty10();

            upUpperBound.IsChanged = false;
            upUpperBound.IsNew = false;

            if (baseLine)
            {
                upUpperBound.Key.SystemScope = "MCADSYSTEM";
            }
            else
            {
                upUpperBound.Key.SystemScope = "ECADSYSTEM";
            }

            upUpperBound.Key.ObjectName = "UpperBound";

            EDMDUserSimpleProperty10 upLowerBound = new EDMDUserSimpleProperty10();

            upLowerBound.IsChanged = false;
            upLowerBound.IsNew = false;

            if (baseLine)
            {
                upLowerBound.Key.SystemScope = "MCADSYSTEM";
            }
            else
            {
                upLowerBound.Key.SystemScope = "ECADSYSTEM";
            }

            upLowerBound.Key.ObjectName = "LowerBound";

            EDMDUserSimpleProperty10 upLayerType = new EDMDUserSimpleProperty10();

            upLayerType.IsChanged = false;
            upLayerType.IsNew = false;

            if (baseLine)
            {
                upLayerType.Key.SystemScope = "MCADSYSTEM";
            }
            else
            {
                upLayerType.Key.SystemScope = "ECADSYSTEM";
            }

            upLayerType.Key.ObjectName = "LayerType";

            // The bounds are written with double.ToString(), so their text follows the current
            // culture's number format.
            upUpperBound.Value = objLayer.upperBound.ToString();
            upLowerBound.Value = objLayer.lowerBound.ToString();

            // Only Dielectric maps to "Dielectric". Every other layer type, core included, is
            // written as "Signal".
            if (objLayer.type == clsLayer.layerType.Dielectric)
            {
                upLayerType.Value = "Dielectric";
            }
            else
            {
                upLayerType.Value = "Signal";
            }

            objItemInstance.InstanceName = new EDMDName();
            if (baseLine)
            {
                objItemInstance.InstanceName.SystemScope = "MCADSYSTEM";
            }
            else
            {
                objItemInstance.InstanceName.SystemScope = "ECADSYSTEM";

            }

            // References the layer item ITEM<itemCount>. The counters then advance, so the next
            // instance points at the next layer item and the next INNER_LAYER name.
            objItemInstance.Item = "ITEM" + itemCount.ToString();

            objItemInstance.InstanceName.ObjectName = "INNER_LAYER_" + layerCount.ToString();

            itemCount += 1;
            layerCount += 1;

            objItemInstance.UserProperty[0] = upUpperBound;
            objItemInstance.UserProperty[1] = upLowerBound;
            objItemInstance.UserProperty[2] = upLayerType;

            // An identity rotation with zero offset places every layer at the origin. Vertical
            // placement comes only from the UpperBound and LowerBound properties.
            objItemInstance.Transformation = new EDMDTransformation();
            objItemInstance.Transformation.xx = "1";
            objItemInstance.Transformation.xy = "0";
            objItemInstance.Transformation.xz = "0";
            objItemInstance.Transformation.yx = "0";
            objItemInstance.Transformation.yy = "1";
            objItemInstance.Transformation.yz = "0";
            objItemInstance.Transformation.zx = "0";
            objItemInstance.Transformation.zy = "0";
            objItemInstance.Transformation.zz = "1";
            objItemInstance.Transformation.dx = new EDMDLengthProperty(0);
            objItemInstance.Transformation.dy = new EDMDLengthProperty(0);
            objItemInstance.Transformation.dz = new EDMDLengthProperty(0);

            // Added to the master's instance list. The master is only mutated here, never
            // replaced.
            objMasterItem.nItemInstances.Add(objItemInstance);
        }

        /// <summary>
        /// converts an extrusions lineSegments to curves, then adds them to a curveset
        /// </summary>       
        private EDMDCurveSet2d UDTExtrusionToCurveSet(clsExtrusion ext, ref EDMDCurveSet2d curveSet, UnitsEnum units, AngularUnitsEnum angUnits,
            double xOffset, double yOffset, string prefix, bool useCompositeCurves, bool closeLoop, string objectName, bool zeroPoints)
        {
            // Points come from the extrusion's line segments, shifted by xOffset and yOffset. A
            // null result is handled below as a single circle centre.
            EDMDCartesianPoint[] objPoints = this.PointArrayFromUDTLineSegments(ext.LineSegments, units, angUnits, xOffset, yOffset, prefix, zeroPoints);

            EDMDCompositeCurve[] objCurves = null;

            // With no points, a point at the offset position stands in as the circle centre and is
            // registered with the prefix through AddPoints.
            if (objPoints == null)
            {
                // this is possibly a circle defined by a width in IDX

                EDMDCartesianPoint objCircleCenter = new EDMDCartesianPoint(xOffset, yOffset, units);
                EDMDCircleCenter circle = new EDMDCircleCenter(objCircleCenter, 0.0, units);

                objPoints = new EDMDCartesianPoint[1];
                objPoints[0] = objCircleCenter;

                this.AddPoints(objPoints, prefix);
            }


            // A single point goes into the curve set by its circle's id when it has a circle, or
            // otherwise by its own id. Two or more points are first turned into curves.
            if (objPoints.Length == 1)
            {
                // have to deal with the fact that the single x,y point we were given is in fact a centerpoint for a circle defined by a width in IDX
                if (objPoints[0].GetCircle() != null)
                {
                    // An empty objectName leaves the circle's existing name unchanged.
                    if (objectName != "")
                    {
                        objPoints[0].GetCircle().Name = objectName;
                    }

                    // curveSet is passed by ref. It is created on the first call and extended on
                    // later calls, so a caller can gather several extrusions into one set. Its z
                    // range is taken from the first extrusion, converted from metric into the
                    // target units.
                    if (curveSet == null)
                    {
                        curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", ConvertUnits(ext.zMin, UnitsEnum.Metric, units), ConvertUnits(ext.zMax, UnitsEnum.Metric, units), units, new String[1] { objPoints[0].GetCircle().id });
                    }
                    else
                    {
                        curveSet.AddCompositeCurves(new String[1] { objPoints[0].GetCircle().id });
                    }
                }
                else
                {
                    if (curveSet == null)
                    {
                        curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", ConvertUnits(ext.zMin, UnitsEnum.Metric, units), ConvertUnits(ext.zMax, UnitsEnum.Metric, units), units, new String[1] { objPoints[0].id });
                    }
                    else
                    {
                        curveSet.AddCompositeCurves(new String[1] { objPoints[0].id });
                    }
                }
            }
            else
            {
                // The curves use the extrusion's line width, and closeLoop decides whether the
                // outline is closed.
                objCurves = this.CurvesFromPoints(objPoints, useCompositeCurves, prefix, ext.LineWidth, units, closeLoop, objectName);

                if (curveSet == null)
                {
                    curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", ConvertUnits(ext.zMin, UnitsEnum.Metric, units), ConvertUnits(ext.zMax, UnitsEnum.Metric, units), units, objCurves, useCompositeCurves);
                }
                else
                {
                    curveSet.AddCompositeCurves(objCurves, useCompositeCurves);
                }
            }

            return curveSet;
        }


        /// <summary>
        /// converts an extrusions lineSegments to curves, then adds them to a curveset
        /// </summary>       
        private EDMDShapeElement UDTExtrusionToShape(clsExtrusion ext, UnitsEnum units, AngularUnitsEnum angUnits,
            double xOffset, double yOffset, string prefix, bool useCompositeCurves, bool closeLoop, string shapeType, out bool shapeCreated, double lBound = 0, double uBound = 0, bool isChild = false)
        {
            // Returns a shape element for the extrusion. For a board extrusion that maps to an
            // existing stratum, it reuses that stratum's shape and curve set instead of creating
            // new ones.
            EDMDCartesianPoint[] objPoints = this.PointArrayFromUDTLineSegments(ext.LineSegments, units, angUnits, xOffset, yOffset, prefix, false);

            EDMDShapeElement retVal = null;
            EDMDCurveSet2d pCurveSet = null;
            EDMDCompositeCurve[] objCurves = null;
            EDMDStratum stratum = null;
            bool shapeFound = false;

            // shapeCreated starts true and becomes false only when an existing curve set is
            // reused. It keeps that value even when the method later returns null.
            shapeCreated = true;
            // Only BOARD extrusions with a z definition search for a stratum. With a non-zero zMax
            // the search is by both bounds and then by lower bound alone; otherwise it is by the
            // zMinLayer layer number.
            if (ext.zMinDef != clsExtrusion.enmZdefinition.cwNone && shapeType == "BOARD")
            {
                if (ext.zMax != 0)
                {
                    stratum = GetStratumByBounds(ext.zMin, ext.zMax) ?? GetStratumByLowerBound(ext.zMin);
                }
                else
                {
                    stratum = GetStratumFromLayerNo(ext.zMinLayer);
                }

                if (stratum != null)
                {
                    retVal = stratum.ShapeElementObj;
                    if (retVal != null)
                    {
                        pCurveSet = retVal.DefiningShapeCurveSetObj;
                    }
                }
            }
            if (pCurveSet != null)
            {
                shapeFound = true;
                shapeCreated = false;
            }

            if (objPoints == null)
            {
                // Returns null when the segments yield no points. Unlike the curve set method,
                // this one does not fall back to a circle centre.
                return null;
            }
            if (objPoints.Length == 1)
            {
                if (objPoints[0].GetCircle() != null)
                {
                    // A round board shape takes lBound and uBound as a board shape of curves does below.
                    if (!shapeFound && clsOptions.Instance.UseNewIDX3Project && shapeType == "BOARD")
                    {
                        // Under the new IDX3 project option, a new round board outline takes
                        // lBound and uBound as given, without the metric conversion applied to
                        // zMin and zMax elsewhere.
                        pCurveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", lBound, uBound, units, new String[1] { objPoints[0].GetCircle().id });
                    }
                    else if (!shapeFound)
                    {
                        pCurveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", ConvertUnits(ext.zMin, UnitsEnum.Metric, units), ConvertUnits(ext.zMax, UnitsEnum.Metric, units), units, new String[1] { objPoints[0].GetCircle().id });
                    }
                    else
                    {
                        pCurveSet.AddCompositeCurves(new String[1] { objPoints[0].GetCircle().id });
                    }
                }
                else
                {
                    if (!shapeFound)
                    {
                        pCurveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", ConvertUnits(ext.zMin, UnitsEnum.Metric, units), ConvertUnits(ext.zMax, UnitsEnum.Metric, units), units, new String[1] { objPoints[0].id });
                    }
                    else
                    {
                        pCurveSet.AddCompositeCurves(new String[1] { objPoints[0].id });
                    }
                }
            }
            else
            {
                // Curves are built with an empty prefix and name, unlike in
                // UDTExtrusionToCurveSet.
                objCurves = this.CurvesFromPoints(objPoints, useCompositeCurves, "", ext.LineWidth, units, closeLoop, "");
                if (!shapeFound)
                {
                    if (clsOptions.Instance.UseNewIDX3Project && shapeType == "BOARD")
                    {
                        pCurveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", lBound, uBound, units, objCurves, useCompositeCurves);
                    }
                    else if (clsOptions.Instance.UseNewIDX3Project && shapeType == "COMPONENT")
                    {
                        // Changing the prefix also changes the ids under which the curve set and
                        // shape are registered below, giving CMPCURVESET and CMPSHAPE.
                        prefix = "CMP";
                        pCurveSet = new EDMDCurveSet2d5("CMPCURVESET", "GeometricModel", lBound, uBound, units, objCurves, useCompositeCurves);
                    }
                    else if (clsOptions.Instance.UseNewIDX3Project && shapeType == "PlacementGroupArea")
                    {
                        prefix = "PGA";
                        pCurveSet = new EDMDCurveSet2d5("PGACURVESET", "GeometricModel", lBound, uBound, units, objCurves, useCompositeCurves);
                    }
                    else if (isChild && prefix.Contains("KO"))
                    {
                        // Children whose prefix contains "KO" take their z range from lBound and
                        // uBound, converted from metric, instead of from the extrusion.
                        pCurveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", ConvertUnits(lBound, UnitsEnum.Metric, units), ConvertUnits(uBound, UnitsEnum.Metric, units), units, objCurves, useCompositeCurves);
                    }
                    else
                    {
                        pCurveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", ConvertUnits(ext.zMin, UnitsEnum.Metric, units), ConvertUnits(ext.zMax, UnitsEnum.Metric, units), units, objCurves, useCompositeCurves);
                    }
                }
                else
                {
                    pCurveSet.AddCompositeCurves(objCurves, useCompositeCurves);
                }
            }

            // Only a newly built curve set and shape are registered in CurveSet2d5 and
            // ShapeElement. A reused stratum shape is returned as is, with the new curves already
            // added to its curve set.
            if (!shapeFound)
            {
                EDMD.Common.AddItem(ref this.CurveSet2d5, pCurveSet, prefix + "CURVESET", true);
                // Only a child with the exact prefix "CKO" gets a NonFeatureShapeElement. Any
                // other combination gets a FeatureShapeElement.
                if (isChild && prefix == "CKO")
                {
                    retVal = new EDMDShapeElement(prefix + "SHAPE", "NonFeatureShapeElement", pCurveSet.id);
                }
                else
                {
                    retVal = new EDMDShapeElement(prefix + "SHAPE", "FeatureShapeElement", pCurveSet.id);
                }
                EDMD.Common.AddItem(ref this.ShapeElement, retVal, prefix + "SHAPE", true);
            }

            // Under the new IDX3 option, a board cutout marks the shape as inverted. This also
            // applies to a shape reused from a stratum.
            if (clsOptions.Instance.UseNewIDX3Project && shapeType == "BOARD" && ext.ExtrudeType == clsExtrusion.enmExtrudeType.cwCutout)
            {
                retVal.Inverted = true;
            }
            return retVal;
        }

        /// <summary>
        /// Returns true at the first instance that is not filtered out. A null array, an empty one,
        /// or one where every instance is filtered out gives false.
        /// </summary>
        private bool HasUnfilteredInstances(clsInstance[] instances)
        {
            if (instances != null)
            {
                foreach (clsInstance objInstance in instances)
                {
                    if (!objInstance.IsFilteredOut())
                    {
                        return true;
                    }

                }
            }

            return false;
        }

        /// <summary>
        /// Extracts the transaction ID from the deleted instance name attached to a keepout revision
        /// </summary>
        private string GetTransactionIDFromChangesNode(clsRevision objRev, clsKeepout ki)
        {

            // An empty string means no matching transaction id was found.
            string retVal = "";
            // find the deletedInstance name node to extract current unique transaction ID
            EDMDChanges objChangesNode = (EDMDChanges)objRev.EDMDChangeObject;
            // Walks the transactions and their changes looking for a deleted instance whose name
            // equals the keepout's name. From it, the value of the first user property keyed
            // IDX_TRANSACTION_ID, compared in upper case, is taken.
            if (objChangesNode.AbstractChanges != null)
            {
                foreach (EDMDTransaction objTransNode in objChangesNode.AbstractChanges)
                {
                    if (objTransNode.Change != null)
                    {
                        foreach (EDMDChange objChangeNode in objTransNode.Change)
                        {
                            if (objChangeNode.DeletedInstanceName != null)
                            {
                                if (objChangeNode.DeletedInstanceName.ObjectName == ki.Name)
                                {
                                    foreach (EDMDUserProperty objDelUP in objChangeNode.UserProperty)
                                    {
                                        if (objDelUP.Key.ObjectName.ToUpper() == "IDX_TRANSACTION_ID")
                                        {
                                            retVal = objDelUP.GetValue();
                                            break;
                                        }
                                    }
                                }
                                // Once a value is found, each enclosing loop breaks in turn, so
                                // the first match in document order wins.
                                if (retVal != "")
                                {
                                    break;
                                }
                            }
                        }
                        if (retVal != "")
                        {
                            break;
                        }
                    }
                }
            }

            return retVal;
        }

        /// <summary>
        /// Gets the history records associated with a keepout assembly
        /// </summary>
        private EDMDHistoryRecord[] GetPreviousHistoryRecordsForKeepout(clsRevision objRev, clsKeepout ki)
        {
            // Returns null when no change matches.
            EDMDHistoryRecord[] retVal = null;
            // find the deletedInstance name node to extract current unique transaction ID
            EDMDChanges objChangesNode = (EDMDChanges)objRev.EDMDChangeObject;
            if (objChangesNode.AbstractChanges != null)
            {
                foreach (EDMDTransaction objTransNode in objChangesNode.AbstractChanges)
                {
                    if (objTransNode.Change != null)
                    {
                        // Changes without a deleted instance name are matched by the new item's
                        // number against the keepout's first instance's EDMDAssemblyID. Those with
                        // one are matched by name against the keepout's name.
                        foreach (EDMDChange objChangeNode in objTransNode.Change)
                        {
                            // if this is a deleted changed instance - then the deleted instance name should be the full 
                            // idf assembly id with filename and revision extension
                            if (objChangeNode.DeletedInstanceName == null)
                            {
                                // a new instance in atleast the new revision file - probably not going to see this
                                if (objChangeNode.NewItem.Number == ki.Instances[0].EDMDAssemblyID)
                                {
                                    // The first matching change supplies the records, and the
                                    // outer loop stops once retVal is set.
                                    retVal = objChangeNode.GetHistoryRecords();
                                    break;
                                }
                            }
                            else
                            {
                                if (objChangeNode.DeletedInstanceName.ObjectName == ki.Name)
                                {
                                    retVal = objChangeNode.GetHistoryRecords();
                                    break;
                                }
                            }

                        }
                        if (retVal != null)
                        {
                            break;
                        }
                    }
                }
            }
            return retVal;
        }

        /// <summary>
        /// Searches every instance of every board component for an association with the given hole
        /// or keepout. It sets compInstance to the first instance that matches, and leaves it null
        /// when there is none.
        /// </summary>
        public bool isChildItem(ref clsBoard brd, clsBaseComponent ko, ref clsInstance compInstance)
        {
            bool isAssociated = false;
            compInstance = null;
            // The test compares the runtime type's full name with "cwUDTDEF.clsHole", so only that
            // exact type is treated as a hole. Any other type, including a subclass, is matched
            // against the keep-in/keepout list.
            string pType = ko.GetType().ToString();

            //Check components
            if (brd.Components != null)
            {
                foreach (var comp in brd.Components)
                {
                    foreach (clsInstance pInstance in comp.Instances)
                    {
                        if (pType == "cwUDTDEF.clsHole")
                        {
                            foreach (var hole in pInstance.compAssociatedHoles)
                            {
                                // Holes match on ID alone, using the first element of each
                                // associated tuple.
                                if (hole.Item1 == ko.ID)
                                {
                                    compInstance = pInstance;
                                    isAssociated = true;
                                    break;
                                }
                            }

                            if (isAssociated == true)
                            {
                                break;
                            }
                        }
                        else
                        {
                            foreach (var kio in pInstance.compAssociatedKeepInKeepOuts)
                            {
                                // Keepouts and keep-ins match when the first element of the tuple
                                // equals either their Name or their ID.
                                if (kio.Item1 == ko.Name || kio.Item1 == ko.ID)
                                {
                                    compInstance = pInstance;
                                    isAssociated = true;
                                    break;
                                }
                            }

                            if (isAssociated == true)
                            {
                                break;
                            }
                        }

                    }

                    // Each level of the search breaks once a match is set, so the first associated
                    // instance in component order is the one returned.
                    if (isAssociated == true)
                    {
                        break;
                    }

                }
            }

            return isAssociated;
        }
        #endregion Methods
    }
}
