using System;

namespace EDMD3X
{
    public partial class EDMDDataSetBody : EDMDBase
    {
        /// <summary>
        /// Appends one Item per layer, then a "PCB" assembly whose instances point at those layer
        /// Items, and for a baseline also a "layers_1_span_N" assembly pointing at the same layer
        /// Items. Layer bounds that are all zero may be filled in from the extrusions first, and
        /// that change is written back into objLayers.
        /// </summary>
        public void AddBoardLayers(cwUDTDEF.clsExtrusion[] objExtrusions, UnitsEnum units, bool baseLine, int numExtPerLayer, ref cwUDTDEF.clsLayer[] objLayers)
        {
            // Item ids are 1-based and run in step with Item5. Every Array.Resize(ref Item5,
            // itemCount) below relies on itemCount always being Item5.Length + 1.
            int itemCount = 1;
            if (Item5 != null) itemCount = Item5.Length + 1;

            // Id number of the first layer Item. Layer Items get masterCount .. masterCount+N-1
            // and the PCB assembly gets masterCount+N. For example, with 4 existing Items and 3
            // layers, the layers are ITEM5..ITEM7 and the PCB is ITEM8.
            int masterCount = itemCount;

            int layerCount = 1;

            //first loop through the layers and create separate Items for each layer
            for (int l = 0; l < objLayers.Length; l++)
            {
                //add an EDMDItem for each layer..
                //these will be added to the document with the master Item
                WriteLayerItem(baseLine, ref itemCount, ref layerCount);
            }

            //now write out the overall Item with all the layers included...
            layerCount = 1;
            // Must be built after the layer loop, so its id is the next number after the last
            // layer Item.
            EDMDItem masterItem = new EDMDItem();
            masterItem.id = "ITEM" + itemCount.ToString();
            masterItem.Name = "PCB";
            masterItem.Description = "ActivePassivePCB";
            masterItem.ItemType = "assembly";
            masterItem.Identifier = new EDMD3X.EDMDIdentifier();
            if (baseLine)
            {
                masterItem.Identifier.SystemScope = "MCADSYSTEM";
            }
            else
            {
                masterItem.Identifier.SystemScope = "ECADSYSTEM";
            }
            masterItem.Identifier.Number = "PCB";
            masterItem.Identifier.Version = 1;
            masterItem.Identifier.Revision = 0;
            masterItem.Identifier.Sequence = 0;
            masterItem.ReferenceName = masterItem.Name;

            if (objLayers.Length > 0)
            {
                // Bounds are derived only when the top layer has no bounds at all and the first
                // extrusion has a real height. Otherwise the layers keep the values given.
                if (objLayers[objLayers.Length - 1].upperBound == 0 && objLayers[objLayers.Length - 1].lowerBound == 0)
                {
                    if(objExtrusions[0].zMin != 0 || objExtrusions[0].zMax != 0)
                    {
                        //no board thickness was selected...
                        //generate one based on the extrusions sent in...

                        //we only need temporary values, but I prefer to be very clear about the extrusions for now
                        if (objLayers[0].type == cwUDTDEF.clsLayer.layerType.SURFACE)
                        {
                            // Surface stackup: the even layers are outer or copper layers and the
                            // odd layers take one extrusion each. For example, with one extrusion
                            // from 0.1 to 1.7 and a height of 0.035: layer 0 becomes 0.065..0.1,
                            // layer 1 becomes 0.1..1.7, and layer 2, with no extrusion left,
                            // becomes 1.7..1.735.
                            int extCount = 0;
                            for (int loop = 0; loop < objLayers.Length; loop++)//allow for the possibility that someone is silly and does have an empty layer...
                            {   
                                double height = objLayers[loop].height;
                                if (loop % 2 == 0)
                                {
                                    // This layer sits directly under the next unused extrusion, so
                                    // its upper bound is that extrusion's zMin.
                                    if(extCount < objExtrusions.Length)//1st layer is External...
                                    {                                        
                                        objLayers[loop].upperBound = objExtrusions[extCount].zMin;
                                        objLayers[loop].lowerBound = objLayers[loop].upperBound - height;
                                    }
                                    else
                                    {
                                        // Past the last extrusion, the layer is stacked on the
                                        // previous layer, which is why the lower bound is set
                                        // before the upper bound.
                                        objLayers[loop].lowerBound = objLayers[loop - 1].upperBound;
                                        objLayers[loop].upperBound = objLayers[loop].lowerBound + height;
                                    }
                                }
                                else
                                {
                                    // Only odd layers move extCount forward, so each extrusion is
                                    // paired with one even layer and one odd layer.
                                    objLayers[loop].upperBound = objExtrusions[extCount].zMax;
                                    objLayers[loop].lowerBound = objExtrusions[extCount].zMin;
                                    extCount++;
                                }
                            }
                        }
                        else
                        {
                            // Non-surface stackup: the even layers take an extrusion's own span,
                            // and the odd layers fill the gap between extrusion k's zMax and
                            // extrusion k+1's zMin.
                            int extCount = 0;
                            for (int loop = 0; loop < objLayers.Length; loop++)//allow for the possibility that someone is silly and does have an empty layer...
                            {                                
                                if (loop % 2 == 0)
                                {
                                    objLayers[loop].lowerBound = objExtrusions[extCount].zMin;
                                    objLayers[loop].upperBound = objExtrusions[extCount].zMax;
                                }
                                else
                                {
                                    objLayers[loop].lowerBound = objExtrusions[extCount].zMax;
                                    objLayers[loop].upperBound = (extCount + 1 < objExtrusions.Length) ? objExtrusions[extCount+1].zMin : objLayers[loop].lowerBound + objLayers[loop].height;
                                    extCount ++;
                                }
                            }
                        }
                    }
                }                
            }

            //now, write out the corresponding ItemInstance with all the appropriate properties.
            int instanceCount = masterCount;
            // Walks the layers top-down while instanceCount counts up from masterCount, so the top
            // layer's bounds are attached to the first layer Item (INNER_LAYER_1).
            for (int l = objLayers.Length - 1; l >= 0; l--) 
            {
                //console order is bottom to top...
                //reverse the order in the EDMD...
                WriteLayerItemInstance(baseLine, ref masterItem, ref instanceCount, ref layerCount, ref objLayers[l]);
            }   
            //add to the overall array
            Array.Resize(ref Item5, itemCount);
            Item5[Item5.Length - 1] = masterItem;
            itemCount++;

            // The extra layer-1 assembly is written only for a baseline (MCAD scope).
            if (!baseLine) return;

            //only want to write out extra one for the solid model
            //initial idea was to replace stratum shapes when breaking orbit CAM using an EDMD of layer 1.
            //turned out we did not need that since they were exported properly on the OCAM side. Extra 
            //layers were causing all layers to get loaded in as stratums. This is solely for backwards compatiblity 
            //with the original purpose of the EDMD layer 1 solid..
            EDMDItem layer1Items = new EDMDItem();
            layer1Items.id = "ITEM" + itemCount.ToString();
            // The name carries the layer count, for example "layers_1_span_6" for six layers.
            layer1Items.Name =  "layers_1_span_" + objLayers.Length.ToString();
            layer1Items.Description = "ActivePassivePCB";
            layer1Items.ItemType = "assembly";
            layer1Items.Identifier = new EDMD3X.EDMDIdentifier();
            if (baseLine)
            {
                layer1Items.Identifier.SystemScope = "MCADSYSTEM";
            }
            else
            {
                layer1Items.Identifier.SystemScope = "ECADSYSTEM";
            }
            layer1Items.Identifier.Number = "PCB";
            layer1Items.Identifier.Version = 1;
            layer1Items.Identifier.Revision = 0;
            layer1Items.Identifier.Sequence = 0;
            layer1Items.ReferenceName = layer1Items.Name;

            //now, write out the corresponding ItemInstance with all the appropriate properties.
            instanceCount = masterCount;
            layerCount = 1;
            for (int l = objLayers.Length - 1; l >= 0; l--)
            {
                WriteLayerItemInstance(baseLine, ref layer1Items, ref instanceCount, ref layerCount, ref objLayers[l]);
            }
            //add to the overall array
            Array.Resize(ref Item5, itemCount);
            Item5[Item5.Length - 1] = layer1Items;
            itemCount++;
        }

        /// <summary>
        /// Writes out the basic Item portion for each layer being sent out into the id3 file..
        /// </summary>
        /// <param name="baseLine"></param>
        /// <param name="itemCount"></param>
        /// <param name="layerCount"></param>
        private void WriteLayerItem(bool baseLine, ref int itemCount, ref int layerCount)
        {
            EDMDItem item = new EDMDItem();
            item.id = "ITEM" + itemCount.ToString();
            item.ItemType = "assembly";
            item.ReferenceName = "INNER_LAYER_" + layerCount.ToString();
            item.Name = item.ReferenceName;
            item.Description = "ActivePassivePCB";
            item.Identifier = new EDMDIdentifier();
            if (baseLine)
            {
                item.Identifier.SystemScope = "MCADSYSTEM";
            }
            else
            {
                item.Identifier.SystemScope = "ECADSYSTEM";
            }
            item.Identifier.Number = "PCB";
            item.Identifier.Version = 1;
            item.Identifier.Revision = 0;
            item.Identifier.Sequence = 0;
            Array.Resize(ref Item5, itemCount);
            Item5[Item5.Length-1] = item;
            itemCount++;
            layerCount++;
        }

        /// <summary>
        /// Writes out appropriate properties by layer....
        /// </summary>
        /// <param name="baseLine"></param>
        /// <param name="objMasterItem"></param>
        /// <param name="itemCount"></param>
        /// <param name="layerCount"></param>
        /// <param name="objLayer"></param>
        private void WriteLayerItemInstance(bool baseLine, ref EDMDItem objMasterItem, ref int itemCount, ref int layerCount, ref cwUDTDEF.clsLayer objLayer)
        {
            EDMDItemInstance item = new EDMDItemInstance();            
            // The slots are fixed at three: index 0 is UpperBound, 1 is LowerBound and 2 is
            // LayerType. They are filled at the end of this method.
            Array.Resize(ref item.UserProperty,3); //3 properties per item
            
            //first property for each itemInstance is Upper Boundary
            EDMDUserSimpleProperty10 prop1 = new EDMDUserSimpleProperty10();
                prop1.IsChanged = false;
                prop1.IsNew = false;
                if (baseLine)
                {
                    prop1.Key.SystemScope = "MCADSYSTEM";
                }
                else
                {
                    prop1.Key.SystemScope = "ECADSYSTEM";
                }                
                prop1.Key.ObjectName = "UpperBound";

            //second property for each itemInstance is Lower Boundary
            EDMDUserSimpleProperty10 prop2 = new EDMDUserSimpleProperty10();
                prop2.IsChanged = false;
                prop2.IsNew = false;
                if (baseLine)
                {
                    prop2.Key.SystemScope = "MCADSYSTEM";
                }
                else
                {
                    prop2.Key.SystemScope = "ECADSYSTEM";
                }              
                prop2.Key.ObjectName = "LowerBound";

            //third and final property for each itemInstance is Layer type
            EDMDUserSimpleProperty10 prop3 = new EDMDUserSimpleProperty10();
                prop3.IsChanged = false;
                prop3.IsNew = false;
                if (baseLine)
                {
                    prop3.Key.SystemScope = "MCADSYSTEM";
                }
                else
                {
                    prop3.Key.SystemScope = "ECADSYSTEM";
                }               
                prop3.Key.ObjectName = "LayerType";

            prop1.Value = objLayer.upperBound.ToString();
            prop2.Value = objLayer.lowerBound.ToString();               
            // Any layer type other than DIELECTRIC, including SURFACE, is written as "Signal".
            if (objLayer.type == cwUDTDEF.clsLayer.layerType.Dielectric)
            {
                prop3.Value = "Dielectric";
            }
            else
            {
                prop3.Value = "Signal";
            }

            //set up the itemInstance
            item.InstanceName = new EDMDName();
            if (baseLine)
            {
                item.InstanceName.SystemScope = "MCADSYSTEM";
            }
            else
            {
                item.InstanceName.SystemScope = "ECADSYSTEM";
            }
            // itemCount here is the id number of the layer Item this instance refers to. It and
            // layerCount are advanced for the caller's next call.
            item.Item = "ITEM" + itemCount;
            item.InstanceName.ObjectName = "INNER_LAYER_" + layerCount;
            itemCount++;
            layerCount++;

            //add properties to the itemInstance
            item.UserProperty[0] = prop1;
            item.UserProperty[1] = prop2;
            item.UserProperty[2] = prop3;

            //for boards, the layers have a transformation of 0,0,0.. likely used for path transformations...
            item.Transformation = new EDMDTransformation();

            // Identity rotation with zero offset: layers are placed exactly where their own
            // geometry puts them.
            item.Transformation.xx = "1";
            item.Transformation.xy = "0";
            item.Transformation.xz = "0";

            item.Transformation.yx = "0";
            item.Transformation.yy = "1";
            item.Transformation.yz = "0";

            item.Transformation.zx = "0";
            item.Transformation.zy = "0";
            item.Transformation.zz = "1";

            item.Transformation.dx = new EDMDLengthProperty(0);
            item.Transformation.dy = new EDMDLengthProperty(0);
            item.Transformation.dz = new EDMDLengthProperty(0);

            objMasterItem.nItemInstances.Add(item);
        }

        /// <summary>
        /// Adds the extrusion outline to curveSet, creating the set on first use. curveSet is both
        /// updated by reference and returned. The extrusion z values are treated as metric and
        /// converted to units.
        /// </summary>
        private EDMDCurveSet2d UDTExtrusionToCurveSet(cwUDTDEF.clsExtrusion ext, ref EDMDCurveSet2d curveSet, UnitsEnum units, AngularUnitsEnum angUnits, double xOffset, double yOffset, string prefix, bool useCompositeCurves, bool closeLoop, string objectName, bool zeroPoints = false)
        {
            EDMDCartesianPoint[] points = PointArrayFromUDTLineSegments(ext.LineSegments, units, angUnits, xOffset, yOffset, prefix, zeroPoints);
            EDMDCompositeCurve[] curveArray = null;
            // when no points were created, use a single point at the offset so that
            // previously created points can be looked up and passed in
            if (points == null)
            {                
                // The fallback point is registered under prefix before use, so its id can be
                // referenced by the curve set.
                EDMDCartesianPoint c = new EDMDCartesianPoint(xOffset, yOffset, units);
                EDMDCircleCenter cc = new EDMDCircleCenter(c, 0, units);
                points = new EDMDCartesianPoint[] { c };
                AddPoints(points, prefix);
            }

            // A single point stands for either a circle, whose circle id is used, or a lone point,
            // whose point id is used. Two or more points become curves.
            if (points.Length == 1)
            {                
                if(points [0].GetCircle() != null)
                {
                    // The circle is renamed only when a non-empty objectName is given.
                    if(objectName != "")
                    {
                        points[0].GetCircle().Name= objectName;
                    }
                    if (curveSet == null)
                    {
                        curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", ConvertUnits(ext.zMin, UnitsEnum.Metric, units), ConvertUnits(ext.zMax, UnitsEnum.Metric, units), units, new string[] { points[0].GetCircle().id });
                    }
                    else  
                    {
                        curveSet.AddCompositeCurves( new string[] { points[0].GetCircle().id });
                    }
                }
                else
                {
                    if (curveSet == null)
                        curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", ConvertUnits(ext.zMin, UnitsEnum.Metric, units), ConvertUnits(ext.zMax, UnitsEnum.Metric, units), units, new string[] { points[0].id });
                    else
                        curveSet.AddCompositeCurves(new string[] { points[0].id });
                }

            }

            else
            {
                curveArray = CurvesFromPoints(points, useCompositeCurves, prefix, ext.LineWidth, units, closeLoop, objectName);
                if (curveSet == null)
                    curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", ConvertUnits(ext.zMin, UnitsEnum.Metric, units), ConvertUnits(ext.zMax, UnitsEnum.Metric, units), units, curveArray, useCompositeCurves);
                else
                    curveSet.AddCompositeCurves(curveArray, useCompositeCurves);
            }

            return curveSet;
        }
        
        /// <summary>
        /// Returns the shape for the extrusion. For BOARD extrusions it tries to reuse the shape of
        /// a matching stratum and append to its curve set. In that case shapeCreated is false and
        /// nothing new is registered.
        /// </summary>
        private EDMDShapeElement UDTExtrusionToShape(cwUDTDEF.clsExtrusion ext, UnitsEnum units, AngularUnitsEnum angUnits, double xOffset, double yOffset, string prefix, bool useCompositeCurves, bool closeLoop, string shapeType, out bool shapeCreated, double lBound=0, double uBound=0)
        {
            EDMDCartesianPoint[] points = PointArrayFromUDTLineSegments(ext.LineSegments, units, angUnits, xOffset, yOffset, prefix, false);
            EDMDShapeElement shape = null;
            EDMDCurveSet2d curveSet = null;
            EDMDCompositeCurve[] curveArray = null;
            bool shapeExists = false;
            // shapeCreated stays true on the early null return below, even though no shape exists.
            shapeCreated = true;

            //Try to find the correct stratum for the stackup to create the correct shape element
            EDMDStratum searchStratum = null;
            if (ext.zMinDef != cwUDTDEF.clsExtrusion.enmZdefinition.NONE && shapeType=="BOARD")
            {
                // With zMax of 0 the extrusion has no usable height, so the stratum is looked up
                // by its layer number. Otherwise an exact bounds match is tried first, then a
                // lower-bound-only match.
                if (ext.zMax != 0)//we want to make sure we find all extrusions for the layer...
                {
                    searchStratum = GetStratumByBounds(ext.zMin, ext.zMax);
                    if (searchStratum == null)
                        searchStratum = GetStratumByLowerBound(ext.zMin);
                }
                else
                {
                    searchStratum = GetStratumFromLayerNo(ext.zMinLayer);
                }
            }

            if (searchStratum!=null)
            {
                shape = searchStratum.ShapeElementObj;
                if (shape != null)
                    curveSet = shape.DefiningShapeCurveSetObj;
            }

            if (curveSet != null)
            {
                //We need to append to the existing curve set.
                shapeExists = true;
                shapeCreated = false;
            }

            // This check comes after the stratum lookup, so shapeCreated already reflects whether
            // a stratum shape was found.
            if (points == null) return null;

            if (points.Length == 1)
            {
                if (points[0].GetCircle() != null)
                {
                    if (!shapeExists)
                        curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", ConvertUnits(ext.zMin, UnitsEnum.Metric, units), ConvertUnits(ext.zMax, UnitsEnum.Metric, units), units, new string[] { points[0].GetCircle().id });
                    else
                        curveSet.AddCompositeCurves(new string[] { points[0].GetCircle().id });
                }
                else
                {
                    if (!shapeExists)
                        curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", ConvertUnits(ext.zMin, UnitsEnum.Metric, units), ConvertUnits(ext.zMax, UnitsEnum.Metric, units), units, new string[] { points[0].id });
                    else
                        curveSet.AddCompositeCurves(new string[] { points[0].id });
                }
            }
            else
            {
                // Multi-point outlines are built with an empty prefix and an empty name, unlike
                // UDTExtrusionToCurveSet.
                curveArray = CurvesFromPoints(points, useCompositeCurves, "", ext.LineWidth, units, closeLoop, "");
                if (!shapeExists)
                {
                    // We want to get the bounding boxes exactly right and not be at the mercy of the offset epsilon.
                    if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project && shapeType == "BOARD")
                        curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", lBound, uBound, units, curveArray, useCompositeCurves);
                    else if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project && shapeType == "COMPONENT") 
                    {
                        // Overwriting prefix matters: the AddItem calls and the shape id below use
                        // it, giving ids such as "CMPCURVESET" and "CMPSHAPE".
                        prefix = "CMP";
                        curveSet = new EDMDCurveSet2d5("CMP" + "CURVESET", "GeometricModel", lBound, uBound, units, curveArray, useCompositeCurves);
                    }
                    else if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project && shapeType == "PlacementGroupArea")
                    {
                        prefix = "PGA";
                        curveSet = new EDMDCurveSet2d5("PGA" + "CURVESET", "GeometricModel", lBound, uBound, units, curveArray, useCompositeCurves);
                    }
                    else
                        curveSet = new EDMDCurveSet2d5(prefix + "CURVESET", "GeometricModel", ConvertUnits(ext.zMin, UnitsEnum.Metric, units), ConvertUnits(ext.zMax, UnitsEnum.Metric, units), units, curveArray, useCompositeCurves);
                }
                else
                    curveSet.AddCompositeCurves(curveArray, useCompositeCurves);
            }
            if (!shapeExists)
            {
                // New curve sets and shapes are registered only here. An appended stratum shape is
                // already registered.
                EDMD.Common.AddItem<EDMDCurveSet2d>(ref CurveSet2d5, curveSet, prefix + "CURVESET", true);
                shape = new EDMDShapeElement(prefix + "SHAPE", "FeatureShapeElement", curveSet.id);
                EDMD.Common.AddItem<EDMDShapeElement>(ref ShapeElement, shape, prefix + "SHAPE", true);
            }
            // A RING board extrusion marks its shape as inverted. This also applies to a reused
            // stratum shape.
            if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project && shapeType == "BOARD" && ext.ExtrudeType == cwUDTDEF.clsExtrusion.enmExtrudeType.RING){
                shape.Inverted = true;
            }
            return shape;
        }

        /// <summary>
        /// Returns false for a null or empty array, and when every instance is filtered out.
        /// </summary>
        private bool HasUnfilteredInstances(cwUDTDEF.clsInstance[] instances)
        {
            if (instances != null)
                foreach (cwUDTDEF.clsInstance inst in instances)
                    if (!inst.IsFilteredOut())
                        return true;
            return false;
        }

    }
}
