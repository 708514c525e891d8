/*
 * Converts copper geometry from the ECAD model (vias, traces, pads and filled or cut-out areas)
 * into entries of the EDMD dataset body. The older methods look up an existing stratum by layer
 * number with GetStratumFromLayerNo and append each extrusion outline, via UDTExtrusionToCurveSet,
 * to that stratum's or feature's curve set. The _New methods instead build a separate chain for
 * each vertical extrusion: curve set, shape element, a stratum or functional item shape, a part
 * item, and an assembly item that instances the part. Each object is registered with
 * EDMD.Common.AddItem into this body's collections, and its id is read only after registration so
 * later objects can refer to it.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using cwUDTDEF;
using static System.Decimal;
using System.Runtime.InteropServices.ComTypes;
using static EDMD3X.Namespaces;

namespace EDMD3X
{

    //Root Node of the EDMD Dataset.

    public partial class EDMDDataSetBody : EDMDBase
    {
        //Parses Vias from Prototype4
        //To the List of CurveSet2D Objects
        public void FromUDTVias(clsVia[] vias, EDMDItem brdAssemblyItem, UnitsEnum units, AngularUnitsEnum angUnits, bool baseline, string scope, EDMDSchemaVersion version, ref EDMDChanges changes, ref ArrayList doneVias)
        {
            EDMDStratum objEDMDStratumTop = null;
            EDMDStratum objEDMDStratumBottom = null;
            EDMDInterStratumFeature objEDMDISF = null;
            // Reset to null for each via and set by every vertical extrusion that creates a
            // feature, so after the inner loop it holds the last such feature's curve set; the
            // barrel outline is appended to it.
            EDMDCurveSet2d objCurveSet = null;

            // The via hole from GetViaHole(true). When it is null, CreateViaFeature gets true as
            // its first argument and no barrel outline is added.
            clsVia objBarrel;

            // A null array returns before doneVias is touched.
            if ((vias == null)) return;     //nothing to do

            foreach (clsVia objVia in vias)
            {
                //caters for sigrity 1st pass filter out everything but the current net
                if (objVia.IsFilteredOut())
                {
                    // Filtered-out vias are skipped here, before the position check, so they never
                    // claim a position in doneVias.
                    continue; //do all of this for everything not filtered out
                }

                // doneVias is optional and can be shared between calls. Its key is the rounded
                // position, e.g. Xpos 1.23456 and Ypos 2.5 with RoundAccuracy 3 give "1.235:2.5".
                // A second via at the same rounded position is skipped.
                if (doneVias != null)
                {
                    if (doneVias.Contains(Math.Round(objVia.Xpos, EDMDMain.RoundAccuracy).ToString() + ":" + Math.Round(objVia.Ypos, EDMDMain.RoundAccuracy).ToString()) || objVia.IsFilteredOut()) //for sigrity pass we need to skip anything already added
                    {
                        continue;
                    }
                    else
                    {
                        // The position is recorded before the extrusion check, so a via without
                        // extrusions still blocks later vias at the same spot.
                        doneVias.Add(Math.Round(objVia.Xpos, EDMDMain.RoundAccuracy).ToString() + ":" + Math.Round(objVia.Ypos, EDMDMain.RoundAccuracy).ToString());
                    }
                }


                if ((objVia.Shape.Extrusions == null))
                    continue;

                objBarrel = objVia.GetViaHole(true);
                objCurveSet = null;

                foreach (clsExtrusion objEx in objVia.Shape.Extrusions)
                {
                    // Only padstack-vertical extrusions span layers; every other extrusion type is
                    // ignored.
                    if (objEx.ExtrudeType != clsExtrusion.enmExtrudeType.ePadstackVertical)
                        continue;


                    // The top stratum comes from zMinLayer and the bottom stratum from zMaxLayer.
                    objEDMDStratumTop = this.GetStratumFromLayerNo(objEx.zMinLayer);

                    objEDMDStratumBottom = this.GetStratumFromLayerNo(objEx.zMaxLayer);

                    // If both layers map to the same stratum, or both lookups return null, no
                    // inter-stratum feature is made.
                    if (objEDMDStratumTop == objEDMDStratumBottom)
                        continue;

                    if ((objEDMDStratumTop != null) && (objEDMDStratumBottom != null))
                    {

                        // The feature is added to this body before its curve set is filled, so the
                        // outline is written into an object the dataset already holds.
                        objEDMDISF = EDMDInterStratumFeature.CreateViaFeature(objBarrel == null, objEDMDStratumTop, objEDMDStratumBottom, units);
                        this.AddInterStratumFeature(objEDMDISF);

                        objCurveSet = objEDMDISF.ShapeElementObj.DefiningShapeCurveSetObj;
                        // The outline is offset by the via position and named with the "VIACURVE_"
                        // prefix.
                        UDTExtrusionToCurveSet(objEx, ref objCurveSet, units, angUnits, objVia.Xpos, objVia.Ypos, "VIACURVE_", false, true,objVia.Name);
                    }
                }

                if ((objBarrel != null) && (objCurveSet != null))
                {
                    // Only the first extrusion of the barrel is used. It is written into the same
                    // curve set as the pad outline, at the same via position.
                    UDTExtrusionToCurveSet(objBarrel.Shape.Extrusions[0], ref objCurveSet, units, angUnits, objVia.Xpos, objVia.Ypos, "VIACURVE_", false,true,objVia.Name);
                }
            }
        }

        /// <summary>
        /// Builds a standalone via for each vertical extrusion. The chain is curve set, then shape
        /// element, then stratum and inter-stratum feature, then a part item named after the via,
        /// then an assembly item that places that part at the via's X/Y position. Unlike
        /// FromUDTVias, positions are not checked against doneVias.
        /// </summary>
        public void FromUDTVias_New(clsVia[] vias, EDMDItem brdAssemblyItem, UnitsEnum units, AngularUnitsEnum angUnits, bool baseline, string scope, EDMDSchemaVersion version, ref EDMDChanges changes, ref ArrayList doneVias)
        {
            EDMDInterStratumFeature objInterStratum = null;
            
            int viaCounter = 0;
            if ((vias == null)) return;     //nothing to do

            foreach (clsVia objVia in vias)
            {
                if (objVia.IsFilteredOut()) continue; //do all of this for everything not filtered out
                if ((objVia.Shape.Extrusions == null)) continue;

                clsVia objBarrel = objVia.GetViaHole(true);
                foreach (clsExtrusion objEx in objVia.Shape.Extrusions)
                {
                    if (objEx.ExtrudeType != clsExtrusion.enmExtrudeType.ePadstackVertical)
                        continue;

                    //Create ShapeElement
                    EDMDShapeElement objShapeElement = new EDMDShapeElement();
                    objShapeElement.id = "SHAPEVIA" + viaCounter.ToString();
                    objShapeElement.ShapeElementType = "PartMountingFeature";
                    objShapeElement.Inverted = false;
                    objShapeElement.DefiningShapeCurveSetObj = new EDMDCurveSet2d();
                    // The outline is converted with the via position as offset, into the new shape
                    // element's curve set.
                    UDTExtrusionToCurveSet(objEx, ref objShapeElement.DefiningShapeCurveSetObj, units, angUnits, objVia.Xpos, objVia.Ypos, "VIACURVE_", false, true, objVia.Name);

                    //set zmin and z max for curve set
                    objShapeElement.DefiningShapeCurveSetObj.LowerBound = new EDMDLengthProperty(objEx.zMin, units);
                    // The Z extent comes straight from the extrusion's zMin and zMax, expressed in
                    // the requested units.
                    objShapeElement.DefiningShapeCurveSetObj.UpperBound = new EDMDLengthProperty(objEx.zMax, units);

                    // The curve set's id is read only after AddItem, which is given the
                    // "CURVESETVIA" prefix, so DefiningShape refers to the registered curve set.
                    EDMD.Common.AddItem<EDMDCurveSet2d>(ref CurveSet2d5, objShapeElement.DefiningShapeCurveSetObj, "CURVESETVIA", true);
                    objShapeElement.DefiningShape = objShapeElement.DefiningShapeCurveSetObj.id;
                    EDMD.Common.AddItem<EDMDShapeElement>(ref ShapeElement, objShapeElement, "SHAPEVIA", true);
                    


                    //Create Stratum and Set ShapeElemenent
                    EDMDStratum objEDMDStratum = new EDMDStratum("VIASTM", objShapeElement.id, "DesignLayerStratum", "PrimarySurface");

                    // The stratum refers to the shape element by id, so the shape element is
                    // registered first.
                    EDMD.Common.AddItem<EDMDStratum>(ref Stratum5, objEDMDStratum, "VIASTM", true);


                    //Create an InterStratumFeature with a ShapeElement
                    objInterStratum= new EDMDInterStratumFeature();
                    objInterStratum.InterStratumFeatureType = "Via";
                    // The feature refers to exactly one stratum, the one created for this
                    // extrusion.
                    objInterStratum.Stratum =  new string[] { objEDMDStratum.id };
                    objInterStratum.ShapeElement = objShapeElement.id;
                    objInterStratum.ShapeElementObj = objShapeElement;

                    EDMD.Common.AddItem<EDMDInterStratumFeature>(ref InterStratumFeature5, objInterStratum, "ISFVIA", true);


                    //Create an Item Structure
                    EDMDItem objPartItem = new EDMDItem("ITEM", "VIA", "Reusable Padstack", "single", new EDMDIdentifier("ECADSYSTEM", objVia.Name, 1, 0, 1), objShapeElement.id, true);
                    objPartItem.BaseLine = null;
                    objPartItem.PackageName = new EDMDName();
                    objPartItem.PackageName.SystemScope = "ECADSYSTEM";
                    objPartItem.PackageName.ObjectName = objVia.Name;

                    EDMD.Common.AddItem<EDMDItem>(ref Item5, objPartItem, "VIAITEM", true);

                    // The assembly is identified by the via ID, not its name. Its ItemInstance
                    // points to the part item's id, which exists only after the AddItem call
                    // above.
                    EDMDItem objAssemblyItem = new EDMDItem("ITEM", "PCB", "NEW VIA DESCRIPTION", "assembly", new EDMDIdentifier("ECADSYSTEM", objVia.ID, 1, 0, 1), "", true);
                    objAssemblyItem.BaseLine = new EDMDLogicProperty();     
                    objAssemblyItem.BaseLine.Value = "true";

                    objAssemblyItem.ItemInstance = new EDMDItemInstance();
                    objAssemblyItem.ItemInstance.Item = objPartItem.id;
                    objAssemblyItem.ItemInstance.InstanceName = new EDMDName();
                    objAssemblyItem.ItemInstance.InstanceName.SystemScope = "ECADSYSTEM";
                    objAssemblyItem.ItemInstance.InstanceName.ObjectName = objVia.ID;
                    EDMDLengthProperty zxPos = new EDMDLengthProperty();
                    // The position is written as the raw text of Xpos and Ypos. Z is fixed at "0".
                    zxPos.Value = objVia.Xpos.ToString();
                    EDMDLengthProperty zyPos = new EDMDLengthProperty();
                    zyPos.Value = objVia.Ypos.ToString();
                    EDMDLengthProperty zzPos = new EDMDLengthProperty();
                    zzPos.Value = "0";
                    // The nine matrix entries have ones on the diagonal, so the instance is only
                    // translated by the X/Y position, with no scaling or rotation.
                    objAssemblyItem.ItemInstance.Transformation = new EDMDTransformation("1", //xscaling
                                                                                         "0", //xshear
                                                                                         "0", //xshear
                                                                                         "0", //yshear
                                                                                         "1", //yscaling
                                                                                         "0", //yshear
                                                                                         "0", //zshear
                                                                                         "0", //zshear
                                                                                         "1", //zscale
                                                                                         zxPos, //xpos
                                                                                         zyPos,  //ypos
                                                                                         zzPos); //zpos

                    EDMD.Common.AddItem<EDMDItem>(ref Item5, objAssemblyItem, "ITEM", true);
                }
            }
        }


        /// <summary>
        /// Attaches pad and filled-area outlines to the existing layer strata. Pads of equal
        /// envelope size can share one defining shape: htEnv maps a size key to the DefiningShape
        /// id of the first pad written with that size.
        /// </summary>
        public void FromUDTPadsFilledAreas(clsBaseComponent[] udtComps, EDMDItem brdAssemblyItem, UnitsEnum units, AngularUnitsEnum angUnits, bool baseline, string scope, EDMDSchemaVersion version, ref EDMDChanges changes,string prefix)
        {
            EDMDStratum objEDMDStratum = null;

            bool isPad = false;

            int i = 0;
            int j = 0;

            string sSuffix = "";

            // Because this constant is true, filtered-out components are still written; the check
            // below never skips them.
            const bool WRITE_FILTERED = true;

            Hashtable htEnv = null;

            double  xMin = 0;
            double  yMin = 0;
            double  xMax = 0;
            double  yMax = 0;
            int maxLayer = 0;
            string sKey = "";
            string sData = "";

            if ((udtComps is null))
                return;     //nothing to do

            // The cache lives only for this call. Keys are envelope sizes; values are
            // DefiningShape ids.
            htEnv = new Hashtable(udtComps.Length);

            foreach (clsBaseComponent objComp in udtComps)
            {
                j = j + 1;
                sKey = "";
                isPad = false;
                // Tracks strata already given a shape element for this component, so several
                // extrusions on one layer add only one shape element.
                ArrayList compStrata = new ArrayList();

                if (objComp.IsFilteredOut())
                {
                    if (WRITE_FILTERED == false)
                    {
                        continue;
                    }
                }

                if ((objComp.Shape.Extrusions == null))
                {
                    continue;
                }

                // The envelope is moved to the origin so the key depends only on size. E.g. x 2..5
                // and y 1..3 give "0.000,0.000,3.000,2.000", the same key as an equal pad placed
                // elsewhere.
                if (objComp.Shape.GetEnvelopeSize(ref xMin, ref yMin, ref xMax, ref yMax, ref maxLayer))
                {
                    xMax = xMax - xMin;
                    yMax = yMax - yMin;
                    xMin = 0;
                    yMin = 0;

                    sKey = ((double)(xMin)).ToString("F3") + "," + ((double)(yMin)).ToString("F3") + "," + ((double)(xMax)).ToString("F3") + ',' + ((double)(yMax)).ToString("F3"); //format to round accuracy

                    if (htEnv.ContainsKey(sKey))
                    {
                        sData = (string)(htEnv[sKey]);
                    }
                    else
                    {
                        sData = "";
                    }

                }
                else
                {
                    // Without an envelope, the key and the cached shape are cleared, so this
                    // component cannot reuse a cached shape.
                    sKey = "";
                    sData = "";
                }

                foreach (clsExtrusion objEx in objComp.Shape.Extrusions)
                {
                    objEDMDStratum = this.GetStratumFromLayerNo(objEx.zMinLayer);

                    // Extrusions on an unknown layer or on a dielectric stratum are skipped.
                    if (objEDMDStratum == null || objEDMDStratum.IsDielectric())
                        continue;

                    if (objEx.ExtrudeType == clsExtrusion.enmExtrudeType.eFilledArea || objEx.ExtrudeType == clsExtrusion.enmExtrudeType.eCutOut)
                    {
                        if (objEx.ExtrudeType==clsExtrusion.enmExtrudeType.eCutOut)
                        {
                            sSuffix = "_CUTOUT";
                        }
                        else
                        {
                            // For a pad, only the first filled area is used. E.g. extrusions
                            // [filled L1, cutout L1, filled L2] write the L1 fill and the cutout,
                            // then stop at the second fill.
                            if (isPad) break;
                            sSuffix = "";
                        }




                        if (objComp.Type == clsBaseComponent.ComponentType.ePad)
                        {
                            isPad = true;
                        }

                        if ((objEDMDStratum != null) && !compStrata.Contains(objEDMDStratum))
                        {
                            // The last argument is true when no earlier pad of the same size was
                            // found. It is passed to AddShapeElement, which decides whether the
                            // shape element gets its own curve set.
                            objEDMDStratum.AddShapeElement(this, units, objComp, string.IsNullOrEmpty(sData));
                            compStrata.Add(objEDMDStratum);
                        }

                        if (objEDMDStratum.ShapeElementObj is object)
                        {
                            if (objEDMDStratum.ShapeElementObj.DefiningShapeCurveSetObj is object)
                            {
                                try
                                {
                                    objComp.AssignUniqueRef("POLY");


                                    // The offset is the component position plus the shape
                                    // position. Cutouts get the "_CUTOUT" suffix on the caller's
                                    // prefix.
                                    UDTExtrusionToCurveSet(objEx, ref objEDMDStratum.ShapeElementObj.DefiningShapeCurveSetObj, units, angUnits, objComp.Xpos + objComp.Shape.Xpos, objComp.Ypos + objComp.Shape.Ypos, prefix + sSuffix, false, true,objComp.Shape.Ref);

                                    // An exact type test, so subclasses of clsPad are not cached.
                                    // Only the first shape id for each size key is kept.
                                    if(objComp.GetType()==typeof(clsPad))
                                    {
                                        if (!htEnv.ContainsKey(sKey))
                                        {
                                            htEnv.Add(sKey, objEDMDStratum.ShapeElementObj.DefiningShape);
                                        }
                                    }
                                }
                                    catch(Exception ex)  
                                {
                                    // A failed conversion is shown to the user and the loop
                                    // continues with the next extrusion.
                                    MessageBox.Show(ex.ToString());
                                }
                            }
                            else
                            {
                                // With no curve set object, the shape element points at the cached
                                // shape id of an earlier pad of the same size. Its curve set is
                                // then resolved from this body's curve sets.
                                objEDMDStratum.ShapeElementObj.DefiningShape =sData;
                                objEDMDStratum.ShapeElementObj.GetDefiningShapeCurveSet(CurveSet2ds());
                            }
                        }


                        // The placement uses the first extrusion's first segment start, offset by
                        // the component and shape positions, and converts it from metric. The flag
                        // is true when the extrusion does not start on layer 0.
                        if (objEDMDStratum.ShapeElementObj is object)
                            objEDMDStratum.ShapeElementObj.ShapeDescriptionTransformation = new EDMDTransformation(objEx.zMinLayer != 0, ConvertUnits(objComp.Xpos + objComp.Shape.Xpos + objComp.Shape.Extrusions[0].LineSegments[0].x1, UnitsEnum.Metric, units), ConvertUnits(objComp.Ypos + objComp.Shape.Ypos + objComp.Shape.Extrusions[0].LineSegments[0].y1, UnitsEnum.Metric, units));

                    }
                    else
                    {
                       continue;
                    }

                    if (!isPad)
                    { 
                        i++;
                    }
                }
            }
        }

        /// <summary>
        /// Appends every trace extrusion outline to the curve set of the stratum for its zMinLayer.
        /// The shape element is requested for each extrusion, and the outline is written without
        /// the closed-shape flag used for vias and pads.
        /// </summary>
        public void FromUDTTraces(clsTrace[] udtTraces, EDMDItem brdAssemblyItem, UnitsEnum units, AngularUnitsEnum angUnits, bool baseline, string scope, EDMDSchemaVersion version, ref EDMDChanges changes)
        {
            EDMDStratum objEDMDStratum = null;


            if ((udtTraces is null))
                return;     //nothing to do

            foreach (clsTrace objTrace in udtTraces)
            {
                if (objTrace.IsFilteredOut())
                    continue;

                if ((objTrace.Shape.Extrusions == null))
                {
                    continue;
                }

                foreach (clsExtrusion objEx in objTrace.Shape.Extrusions)
                {
                    objEDMDStratum = this.GetStratumFromLayerNo(objEx.zMinLayer);

                    if (objEDMDStratum is object)
                    {
                        objEDMDStratum.AddShapeElement(this, units, objTrace);
                    }

                    // The outline is written only when the stratum, its shape element and its
                    // curve set all exist.
                    if (objEDMDStratum is object && objEDMDStratum.ShapeElementObj is object && objEDMDStratum.ShapeElementObj.DefiningShapeCurveSetObj is object)
                    {
                        UDTExtrusionToCurveSet(objEx, ref objEDMDStratum.ShapeElementObj.DefiningShapeCurveSetObj, units, angUnits, objTrace.Xpos, objTrace.Ypos, "TRACE_", false,false,objTrace.Name);
                    }
                }
            }
          }

        /// <summary>
        /// Builds a separate curve set, shape element, stratum technology, stratum, part item and
        /// assembly item for each vertical extrusion of each trace. The Z bounds come from the
        /// layer table in objRev.
        /// </summary>
        public void FromUDTTraces_New(ref clsRevision objRev, clsTrace[] udtTraces, EDMDItem brdAssemblyItem, UnitsEnum units, AngularUnitsEnum angUnits, bool baseline, string scope, EDMDSchemaVersion version, ref EDMDChanges changes)
        {
            int traceCounter = 0;
            foreach (clsTrace objTrace in udtTraces)
            {
                if (objTrace.IsFilteredOut()) continue;
                if ((objTrace.Shape.Extrusions == null)) continue;

                foreach (clsExtrusion objEx in objTrace.Shape.Extrusions)
                {
                    if (objEx.ExtrudeType != clsExtrusion.enmExtrudeType.ePadstackVertical)
                        continue;

                    // Working on a copy means setting the Z definitions to automatic leaves the
                    // trace's own extrusion unchanged.
                    clsExtrusion objMyEx = objEx.Copy();
                    objMyEx.zMaxDef = clsExtrusion.enmZdefinition.eDefAuto;
                    objMyEx.zMinDef = clsExtrusion.enmZdefinition.eDefAuto;

                    //Create ShapeElement
                    EDMDShapeElement objShapeElement = new EDMDShapeElement();
                    objShapeElement.id = "SHAPETRACE" + traceCounter.ToString();
                    objShapeElement.ShapeElementType = "FeatureShapeElement";
                    objShapeElement.Inverted = false;
                    objShapeElement.DefiningShapeCurveSetObj = new EDMDCurveSet2d();
                    objShapeElement.Description = objTrace.ID;
                    bool polyIsCircle = false;
                    // The outline counts as closed when it has more than one segment and the last
                    // segment ends exactly where the first begins. E.g. (0,0)->(1,0) followed by
                    // (1,0)->(0,0) gives true. The comparison is exact, so rounding differences
                    // leave it false.
                    if (objMyEx.LineSegments != null)
                    {
                        if (objMyEx.nLineSegments > 1)
                        {
                            if (objMyEx.LineSegments[0].x1 == objMyEx.LineSegments[objMyEx.nLineSegments - 1].x2 &&
                                objMyEx.LineSegments[0].y1 == objMyEx.LineSegments[objMyEx.nLineSegments - 1].y2)
                                polyIsCircle = true;
                        }
                    }
                    UDTExtrusionToCurveSet(objMyEx, ref objShapeElement.DefiningShapeCurveSetObj, units, angUnits, objTrace.Xpos, objTrace.Ypos, "TRACEPOLYLN_", false, polyIsCircle, objTrace.Name);
                    // The lower bound is taken from the layer at zMinLayer and the upper bound
                    // from the layer at zMaxLayer, so both indices must be valid in
                    // objRev.objECAD.Layers.
                    objShapeElement.DefiningShapeCurveSetObj.LowerBound = new EDMDLengthProperty(objRev.objECAD.Layers[objEx.zMinLayer].lowerBound, units);
                    objShapeElement.DefiningShapeCurveSetObj.UpperBound = new EDMDLengthProperty(objRev.objECAD.Layers[objEx.zMaxLayer].upperBound, units);
                    objShapeElement.DefiningShapeCurveSetObj.ShapeDescriptionType = "GeometricModel";


                    EDMD.Common.AddItem<EDMDCurveSet2d>(ref CurveSet2d5, objShapeElement.DefiningShapeCurveSetObj, "CURVESETTRACE", true);
                    objShapeElement.DefiningShape = objShapeElement.DefiningShapeCurveSetObj.id;
                    EDMD.Common.AddItem<EDMDShapeElement>(ref ShapeElement, objShapeElement, "SHAPETRACE", true);

                    // A new technology is registered for every extrusion and referred to by the
                    // stratum through its id.
                    EDMDStratumTechnology objStratumTech = new EDMDStratumTechnology();
                    objStratumTech.TechnologyType = "Design";
                    objStratumTech.LayerPurpose = "Other Signal";
                    objStratumTech.LayerPositionType = "Primary";
                    EDMD.Common.AddItem<EDMDStratumTechnology>(ref StratumTechnology, objStratumTech, "TRACESTMTECH", true);

                    //Create Stratum and Set ShapeElemenent
                    EDMDStratum objEDMDStratum = new EDMDStratum("TRACESTM", objShapeElement.id, "DesignLayerStratum", "PrimarySurface");
                    objEDMDStratum.StratumTechnologyObj = objStratumTech;
                    objEDMDStratum.StratumTechnology = objStratumTech.id;
                    EDMD.Common.AddItem<EDMDStratum>(ref Stratum5, objEDMDStratum, "TRACESTM", true);



                    //Create an Item Structure
                    EDMDItem objPartItem = new EDMDItem("ITEM", "PCB", "NEW COPPER GEOMETRY", "single", new EDMDIdentifier("ECADSYSTEM", objTrace.Name, 1, 0, 1), objShapeElement.id, true);
                    objPartItem.BaseLine = null;
                    // After construction, Shape is set to the stratum id.
                    objPartItem.Shape = objEDMDStratum.id;
                    objPartItem.BaseLine = null;

                    EDMD.Common.AddItem<EDMDItem>(ref Item5, objPartItem, "TRACEITEM", true);

                    EDMDItem objAssemblyItem = new EDMDItem("ITEM", "PCB", "NEW BOARD ASSEMBLY", "assembly", new EDMDIdentifier("ECADSYSTEM", "BGEOM", 1, 0, 1), "", true);
                    objAssemblyItem.BaseLine = new EDMDLogicProperty();     
                    objAssemblyItem.BaseLine.Value = "true";
                    // The instance name is the trace ID with "::1" appended. The line width is
                    // stored as text in a THICKNESS user property.
                    objAssemblyItem.ItemInstance = new EDMDItemInstance(objPartItem.id, new EDMDName("ECADSYSTEM", objTrace.ID+"::1"));
                    objAssemblyItem.ItemInstance.Item = objPartItem.id;
                    objAssemblyItem.ItemInstance.UserProperty = new EDMDUserProperty[1];
                    objAssemblyItem.ItemInstance.UserProperty[0] = new EDMDUserSimpleProperty10(false, false, new EDMDName("ECADSYSTEM", "THICKNESS"), objMyEx.LineWidth.ToString());
                    // E.g. zMaxLayer 3 gives "INNER_LAYER_3".
                    objAssemblyItem.AssembleToName = "INNER_LAYER_" + objMyEx.zMaxLayer.ToString();

                    EDMD.Common.AddItem<EDMDItem>(ref Item5, objAssemblyItem, "ITEM", true);

                }
            }
         }

        /// <summary>
        /// Writes each filled area as a conductive functional shape. Only the first vertical
        /// extrusion of each area is used, because the inner loop breaks after it.
        /// </summary>
        public void FromUDTPadsFilledAreas_New(ref clsRevision objRev, clsFilledArea[] udtFilledAreas, EDMDItem brdAssemblyItem, UnitsEnum units, AngularUnitsEnum angUnits, bool baseline, string scope, EDMDSchemaVersion version, ref EDMDChanges changes)
        {

            int filledAreas = 0;
            foreach (clsFilledArea objFilledArea in udtFilledAreas)
            {
                if (objFilledArea.IsFilteredOut()) continue; 
                if ((objFilledArea.Shape.Extrusions == null)) continue;

                foreach (clsExtrusion objEx in objFilledArea.Shape.Extrusions)
                {
                    if (objEx.ExtrudeType != clsExtrusion.enmExtrudeType.ePadstackVertical)
                        continue;

                    // The copy is what gets converted, so later changes to the outline object do
                    // not reach the filled area's own extrusion.
                    clsExtrusion objMyEx = objEx.Copy();
                    
                    //Create ShapeElement
                    EDMDShapeElement objShapeElement = new EDMDShapeElement();
                    objShapeElement.id = "SHAPEFilledArea" + filledAreas.ToString();
                    objShapeElement.ShapeElementType = "FeatureShapeElement";
                    objShapeElement.Inverted = false;
                    objShapeElement.DefiningShapeCurveSetObj = new EDMDCurveSet2d();
                    objShapeElement.Description = objFilledArea.Name;
                    bool polyIsCircle = false;
                    if (objMyEx.LineSegments != null)
                    {
                        if(objMyEx.nLineSegments > 1)
                        {
                            if (objMyEx.LineSegments[0].x1 == objMyEx.LineSegments[objMyEx.nLineSegments-1].x2 && 
                                objMyEx.LineSegments[0].y1 == objMyEx.LineSegments[objMyEx.nLineSegments-1].y2)
                                polyIsCircle = true;
                        }
                    }

                    // The outline is offset by the area position here, which is why the assembly
                    // transformation below is the identity with zero translation.
                    UDTExtrusionToCurveSet(objMyEx, ref objShapeElement.DefiningShapeCurveSetObj, units, angUnits, objFilledArea.Xpos, objFilledArea.Ypos, "FilledAreaPOLYLN_",false,polyIsCircle,objFilledArea.Name);
                    objShapeElement.DefiningShapeCurveSetObj.LowerBound = new EDMDLengthProperty(objRev.objECAD.Layers[objEx.zMinLayer].lowerBound,units);
                    objShapeElement.DefiningShapeCurveSetObj.UpperBound = new EDMDLengthProperty(objRev.objECAD.Layers[objEx.zMaxLayer].upperBound, units);
                    objShapeElement.DefiningShapeCurveSetObj.ShapeDescriptionType = "GeometricModel";


                    EDMD.Common.AddItem<EDMDCurveSet2d>(ref CurveSet2d5, objShapeElement.DefiningShapeCurveSetObj, "CURVESETFilledArea", true);
                    objShapeElement.DefiningShape = objShapeElement.DefiningShapeCurveSetObj.id;
                    EDMD.Common.AddItem<EDMDShapeElement>(ref ShapeElement, objShapeElement, "SHAPEFilledArea", true);

                    // The functional item shape refers to the shape element by id. The part item
                    // then points its Shape at this object.
                    EDMDFunctionalItemShape objFunctionalItemShape = new EDMDFunctionalItemShape();
                    objFunctionalItemShape.FunctionalItemShapeType = "CondShape";
                    objFunctionalItemShape.ShapeElement = objShapeElement.id;
                    EDMD.Common.AddItem<EDMDFunctionalItemShape>(ref FunctionalItemShape5, objFunctionalItemShape, "FilledAreaFuncItemShape", true);

                    //Create dummy part (no shape associated - used by assembly)
                    EDMDItem objPartItem = new EDMDItem("ITEM", "CONDUCTIVE SHAPE", "CONDUCTIVE SHAPE GEOMETRY", "single", new EDMDIdentifier("ECADSYSTEM", "FunctionalOutline", 1, 0, 1), "", true);
                    objPartItem.Shape = objFunctionalItemShape.id;
                    objPartItem.BaseLine = null;

                    EDMD.Common.AddItem<EDMDItem>(ref Item5, objPartItem, "FILLEDAREAITEM", true);

                    //Create an Assembly linking part and shape
                    EDMDItem objAssemblyItem = new EDMDItem("ITEM", "PCB", "CONDUCTIVE SHAPE", "assembly", new EDMDIdentifier("ECADSYSTEM", "SW::FILLEDAREA::" + (filledAreas + 1).ToString(), 1, 0, 1), "", true);
                    objAssemblyItem.BaseLine = new EDMDLogicProperty();     
                    objAssemblyItem.BaseLine.Value = "true";
                    objAssemblyItem.ItemInstance = new EDMDItemInstance(objPartItem.id, new EDMDName("ECADSYSTEM", "SW::FILLEDAREA::" + (filledAreas + 1).ToString()));
                    objAssemblyItem.ItemInstance.Item = objPartItem.id;

                    objAssemblyItem.ItemInstance.Transformation = new EDMDTransformation("1","0","0","0","1","0","0","0","1", new EDMDLengthProperty(0), new EDMDLengthProperty(0), new EDMDLengthProperty(0));
                    objAssemblyItem.ItemInstance.Transformation.TransformationType = "d3";

                    objAssemblyItem.AssembleToName = "INNER_LAYER_" + objMyEx.zMaxLayer.ToString();

                    // This assignment replaces the BaseLine set above.
                    objAssemblyItem.BaseLine = new EDMDLogicProperty(true);

                    EDMD.Common.AddItem<EDMDItem>(ref Item5, objAssemblyItem, "ITEM", true);

                    // The counter grows only for areas actually written, so filtered areas and
                    // areas without a vertical extrusion leave no gaps in the names.
                    filledAreas = filledAreas + 1;

                    break;

                }
            }
        }

        /// <summary>
        /// Builds one chain per pad from the pad's first vertical extrusion. The inner loop breaks
        /// after it, and padCount numbers the shape ids.
        /// </summary>
        public void FromUDTPads_New(clsPad[] udtPads, EDMDItem brdAssemblyItem, UnitsEnum units, AngularUnitsEnum angUnits, bool baseline, string scope, EDMDSchemaVersion version, ref EDMDChanges changes)
        {
            if ((udtPads == null)) return;     //nothing to do
            int padCount = 0;
            foreach (clsPad objPad in udtPads)
            {
                if (objPad.IsFilteredOut()) continue; //do all of this for everything not filtered out
                if ((objPad.Shape.Extrusions == null)) continue;

                foreach (clsExtrusion objEx in objPad.Shape.Extrusions)
                {
                    if (objEx.ExtrudeType != clsExtrusion.enmExtrudeType.ePadstackVertical)
                        continue;

                    clsExtrusion objMyEx = objEx.Copy();

                    //Create ShapeElement
                    EDMDShapeElement objShapeElement = new EDMDShapeElement();
                    objShapeElement.id = "SHAPEPAD" + padCount.ToString();
                    objShapeElement.ShapeElementType = "FeatureShapeElement";
                    objShapeElement.Inverted = false;
                    objShapeElement.DefiningShapeCurveSetObj = new EDMDCurveSet2d();
                    objShapeElement.Description = objPad.ID;
                    // The shape element's own transformation is the identity with zero
                    // translation; the pad position is applied when the outline is converted.
                    objShapeElement.ShapeDescriptionTransformation = new EDMDTransformation("1", "0", "0", "0", "1", "0", "0", "0", "1", new EDMDLengthProperty(0), new EDMDLengthProperty(0), new EDMDLengthProperty(0));
                    objShapeElement.ShapeDescriptionTransformation.TransformationType = "d3";

                    // The closed-shape flag starts true, unlike for traces and areas. It becomes
                    // false only when there are several segments and the last one does not end at
                    // the first one's start, so a single segment or no segments stays true.
                    bool polyIsCircle = true;
                    if (objMyEx.LineSegments != null)
                    {
                        if (objMyEx.nLineSegments > 1)
                        {
                            if (objMyEx.LineSegments[0].x1 == objMyEx.LineSegments[objMyEx.nLineSegments - 1].x2 &&
                                objMyEx.LineSegments[0].y1 == objMyEx.LineSegments[objMyEx.nLineSegments - 1].y2)
                                polyIsCircle = true;
                            else
                                polyIsCircle = false;
                        }
                    }
                    UDTExtrusionToCurveSet(objMyEx, ref objShapeElement.DefiningShapeCurveSetObj, units, angUnits, objPad.Xpos, objPad.Ypos, "PADPOLYLN_", false, polyIsCircle, objPad.Name );
                    // Unlike the trace and area methods, the Z bounds come from the extrusion's
                    // own zMin and zMax, not from the layer table.
                    objShapeElement.DefiningShapeCurveSetObj.LowerBound = new EDMDLengthProperty(objMyEx.zMin, units);
                    objShapeElement.DefiningShapeCurveSetObj.UpperBound = new EDMDLengthProperty(objMyEx.zMax, units);
                    objShapeElement.DefiningShapeCurveSetObj.ShapeDescriptionType = "GeometricModel";
                    // This replaces the description set from the pad ID above.
                    objShapeElement.Description = "PIN_NUMBER=" + objPad.Name;

                    EDMD.Common.AddItem<EDMDCurveSet2d>(ref CurveSet2d5, objShapeElement.DefiningShapeCurveSetObj, "CURVESETPAD", true);
                    objShapeElement.DefiningShape = objShapeElement.DefiningShapeCurveSetObj.id;
                    EDMD.Common.AddItem<EDMDShapeElement>(ref ShapeElement, objShapeElement, "SHAPEPAD", true);

                    EDMDStratumTechnology objStratumTech = new EDMDStratumTechnology();
                    objStratumTech.TechnologyType = "Design";
                    objStratumTech.LayerPurpose = "LandsOnly";
                    objStratumTech.LayerPositionType = "Primary";
                    EDMD.Common.AddItem<EDMDStratumTechnology>(ref StratumTechnology, objStratumTech, "PADSTMTECH", true);

                    //Create Stratum and Set ShapeElemenent
                    EDMDStratum objEDMDStratum = new EDMDStratum("PADSTM", objShapeElement.id, "DesignLayerStratum", "PrimarySurface");
                    objEDMDStratum.StratumTechnologyObj = objStratumTech;
                    objEDMDStratum.StratumTechnology = objStratumTech.id;
                    EDMD.Common.AddItem<EDMDStratum>(ref Stratum5, objEDMDStratum, "PADSTM", true);

                    //Create an Item Structure
                    EDMDItem objPartItem = new EDMDItem("ITEM", "PCB", "NEW PAD GEOMETRY", "single", new EDMDIdentifier("ECADSYSTEM", "BGEOM", 1, 0, 1), objShapeElement.id, true);
                    objPartItem.BaseLine = null;
                    objPartItem.Shape = objEDMDStratum.id;
                    objPartItem.BaseLine = null;

                    EDMD.Common.AddItem<EDMDItem>(ref Item5, objPartItem, "PADITEM", true);

                    EDMDItem objAssemblyItem = new EDMDItem("ITEM", "PCB", "NEW BOARD ASSEMBLY", "assembly", new EDMDIdentifier("ECADSYSTEM", objPad.Name , 1, 0, 1), "", true);
                    objAssemblyItem.BaseLine = new EDMDLogicProperty();     
                    objAssemblyItem.BaseLine.Value = "true";
                    objAssemblyItem.ItemInstance = new EDMDItemInstance(objPartItem.id, new EDMDName("ECADSYSTEM", objPad.Name));
                    objAssemblyItem.ItemInstance.Item = objPartItem.id;
                    objAssemblyItem.ItemInstance.UserProperty = new EDMDUserProperty[1];
                    // Every pad gets the same fixed PADSTACK text regardless of its real shape.
                    objAssemblyItem.ItemInstance.UserProperty[0] = new EDMDUserSimpleProperty10(false, false, new EDMDName("ECADSYSTEM", "PADSTACK"), "Pad Oblong 24x74,");
                    objAssemblyItem.AssembleToName = "INNER_LAYER_" + objMyEx.zMaxLayer.ToString();

                    EDMD.Common.AddItem<EDMDItem>(ref Item5, objAssemblyItem, "ITEM", true);
                    padCount = padCount + 1;
                    break;
                }
            }
        }

        /// <summary>
        /// Linear search of StratumTechnology by id. It returns the first match, or null when the
        /// list is null or has no match.
        /// </summary>
        private EDMDStratumTechnology GetStratumTech(string id )
        {
            if(StratumTechnology != null)
            {
                foreach(EDMDStratumTechnology sTech in StratumTechnology)
                {
                    if (sTech.id == id) return sTech;
                }
            }
            return null;
        }

        /// <summary>
        /// For a component at exactly (0,0), moves its origin to the centre of the first extrusion
        /// made of one circle segment. The component position is set to that centre and all
        /// segments are shifted by minus the centre. E.g. a circle centred at (5,3) and a line from
        /// (4,3) to (6,3) give position (5,3), circle at (0,0) and line from (-1,0) to (1,0).
        /// </summary>
        private void SetXYPosAndZeroCentre(clsBaseComponent comp)
        {
            double dx = 0;
            double dy = 0;
            bool foundCentre = false;

            if (null == comp)
                return;

            // Components that already have a non-zero position are left untouched.
            if (0 == comp.Xpos && 0 == comp.Ypos)
            {
                if ((null == comp.Shape) || (null == comp.Shape.Extrusions))
                    return;

                foreach (clsExtrusion extrusion in comp.Shape.Extrusions)
                {
                    if (1 != extrusion.nLineSegments)
                        continue;

                    // Only an extrusion holding a single circle segment can define the centre; its
                    // x1, y1 is taken as that centre.
                    if (clsLineSegment.enumsegType.eSegTypeCircle != extrusion.LineSegments[0].segType)
                        continue;

                    dx = extrusion.LineSegments[0].x1;
                    dy = extrusion.LineSegments[0].y1;
                    foundCentre = true;
                    break;
                }

                if (true == foundCentre)
                {
                    comp.Xpos = dx;
                    comp.Ypos = dy;
                    foreach (clsExtrusion extrusion in comp.Shape.Extrusions)
                    {
                        if (null == extrusion.LineSegments)
                            continue;

                        foreach (clsLineSegment lineSegment in extrusion.LineSegments)
                        {
                            lineSegment.x1 = lineSegment.x1 - dx;
                            lineSegment.y1 = lineSegment.y1 - dy;

                            // A circle segment keeps its x2 and y2 unchanged; only its centre (x1,
                            // y1) is shifted.
                            if (clsLineSegment.enumsegType.eSegTypeCircle == lineSegment.segType)
                                continue;

                            lineSegment.x2 = lineSegment.x2 - dx;
                            lineSegment.y2 = lineSegment.y2 - dy;
                        }
                    }
                }
            }
        }
    }
}
