/*
 * Converts copper features between the internal board model (pads, filled areas, vias and traces
 * under clsUDTDEF) and the EDMD records held in this partial class's arrays. The FromUDT methods
 * take the first Conductive extrusion of each unfiltered pad or filled area. Each one becomes a
 * curve set, a shape element, a stratum or functional item shape, a "single" geometry item and an
 * "assembly" item that instances it, all linked by id strings and appended through Common.AddItem.
 * The ToUDT methods reverse this by following the same id chains through Items, Stratums,
 * ShapeElements, CurveSet2ds and InterStratumFeatures. They rebuild extrusions with
 * ShapeFromCompositeCurves_New, match z bounds to layer indexes by tolerance, and add results to
 * Boards[0] and the matched layers. ToUDTVias links each via only to traces already on the layers
 * when it runs, so traces must be imported first for those links to form.
 */
using System;
using System.Xml.Serialization;
using System.Xml.Schema;
using cwUDTDEF;
using EDMD;
using static LORRELIO.Namespaces;
using System.Linq;
using Microsoft.Win32;

namespace LORRELIO
{
    public partial class EDMDDataSetBody: EDMDBase
    {
        /// <summary>
        /// Exports each unfiltered filled area with extrusions as one conductive shape and its item
        /// pair. Only the first Conductive extrusion of an area is used. objRev supplies the layer
        /// table whose bounds replace the curve set's z range, and the records built here carry the
        /// text and type values that ToUDTFilledAreas searches for on import.
        /// </summary>
        public void FromUDTPadsFilledAreas_New(ref clsRevision objRev, clsFilledArea[] udtFilledAreas,
            EDMDItem brdAssemblyItem, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, bool baseline, string scope,
            Namespaces.EDMDSchemaVersion version, ref EDMDChanges changes)
        {
            // idx counts exported areas, not input entries, so skipped areas consume no number.
            // The first exported area gets base ids SHAPEFilledArea0 and SW::FILLEDAREA::1, the
            // second SHAPEFilledArea1 and SW::FILLEDAREA::2, and so on.
            int idx = 0;
            foreach (clsFilledArea objFilledArea in udtFilledAreas)
            {
                if (false == objFilledArea.IsFilteredOut() && null != objFilledArea.Shape.Extrusions)
                {
                    foreach (clsExtrusion objExtrusion in objFilledArea.Shape.Extrusions)
                    {
                        if (objExtrusion.ExtrudeType == clsExtrusion.enmExtrudeType.Conductive)
                        {
                            cwUDTDEF.clsExtrusion origExtrusion = objExtrusion.Copy();

                            EDMDShapeElement objShapeElement = new EDMDShapeElement();
                            objShapeElement.id = "SHAPEFilledArea" + idx.ToString();
                            objShapeElement.ShapeElementType = "FeatureShapeElement";
                            objShapeElement.Inverted = false;
                            objShapeElement.DefiningShapeCurveSetObj = new EDMDCurveSet2d();
                            objShapeElement.Description = objFilledArea.Name;

                            // An outline counts as closed only when the first segment's start
                            // equals the last segment's end exactly, with no tolerance. Segments
                            // (0,0)-(5,0), (5,0)-(5,5), (5,5)-(0,0) give true. With zero or one
                            // segment the flag stays false here, whereas pads default to true.
                            bool isClosed = false;
                            if (origExtrusion.LineSegments != null && origExtrusion.nLineSegments > 1)
                            {
                                isClosed = (origExtrusion.LineSegments[0].x1 == origExtrusion.LineSegments[origExtrusion.nLineSegments - 1].x2) &&
                                        (origExtrusion.LineSegments[0].y1 == origExtrusion.LineSegments[origExtrusion.nLineSegments - 1].y2);
                            }

                            // The bounds written below are set after this call, so they replace
                            // whatever z range the conversion produced.
                            UDTExtrusionToCurveSet(origExtrusion,
                                    ref objShapeElement.DefiningShapeCurveSetObj, units, angUnits, 
                                    objFilledArea.Xpos, objFilledArea.Ypos, "FilledAreaPOLYLN_", false, isClosed, objFilledArea.Name, false);
                            

                            // Update lowers and uppers because UDTExtrusionToCurveSet only looks at the top-level
                            // definition in layer 1

                            objShapeElement.DefiningShapeCurveSetObj.LowerBound = new EDMDLengthProperty(objRev.objECAD.Layers[objExtrusion.zMinLayer].lowerBound, units);
                            // Bounds come from the revision's layer table, not from the extrusion.
                            // An area on zMinLayer 2 and zMaxLayer 3 spans from layer 2's
                            // lowerBound to layer 3's upperBound. Both indexes must be valid
                            // positions in objRev.objECAD.Layers.
                            objShapeElement.DefiningShapeCurveSetObj.UpperBound = new EDMDLengthProperty(objRev.objECAD.Layers[objExtrusion.zMaxLayer].upperBound, units);

                            objShapeElement.DefiningShapeCurveSetObj.ShapeDescriptionType = "GeometricModel";

                            // Add it to our arrays

                            Common.AddItem(ref CurveSet2d5, objShapeElement.DefiningShapeCurveSetObj, "CURVESETFilledArea", true);
                            objShapeElement.DefiningShape = objShapeElement.DefiningShapeCurveSetObj.id;
                            Common.AddItem(ref ShapeElement, objShapeElement, "SHAPEFilledArea", true);

                            // FunctionalItemShape required for EDMD3 to make it conductive
                            EDMDFunctionalItemShape functionalItemShape = new EDMDFunctionalItemShape();
                            // ToUDTFilledAreas keeps only functional item shapes whose type
                            // contains "condshape" in any case, so this value and that test must
                            // stay in step.
                            functionalItemShape.FunctionalItemShapeType = "CondShape";
                            functionalItemShape.ShapeElement = objShapeElement.id;
                            Common.AddItem(ref FunctionalItemShape5, functionalItemShape, "FilledAreaFuncItemShape", true);

                            // Item and Assembly

                            EDMDItem objItem = new EDMDItem("ITEM", "CONDUCTIVE SHAPE", "CONDUCTIVE SHAPE GEOMETRY", "single",
                                    new EDMDIdentifier("ECADSYSTEM", "FunctionalOutline", 1, 0, 1), "", true);
                            objItem.Shape = functionalItemShape.id;
                            objItem.BaseLine = null;
                            Common.AddItem(ref Item5, objItem, "FILLEDAREAITEM", true);

                            // Create Filled Area Item
                
                            EDMDItem objItemFA = new EDMDItem("ITEM", "PCB", "CONDUCTIVE SHAPE", "assembly",
                                    new EDMDIdentifier("ECADSYSTEM", "SW::FILLEDAREA::" + (idx + 1).ToString(), 1, 0, 1), "", true);
                            objItemFA.BaseLine = new EDMDLogicProperty();
                            objItemFA.BaseLine.Value = "true";
                            objItemFA.ItemInstance = new EDMDItemInstance(objItem.id, new EDMDName("ECADSYSTEM", "SW::FILLEDAREA::" + (idx + 1).ToString()));
                            objItemFA.ItemInstance.Item = objItem.id;
                            // The transformation is the identity rotation with zero translation,
                            // so the instance adds no offset of its own to the curve set geometry.
                            objItemFA.ItemInstance.Transformation = new EDMDTransformation("1", "0", "0", "0", "1", "0", "0", "0", "1",
                                new EDMDLengthProperty(0.0), new EDMDLengthProperty(0.0), new EDMDLengthProperty(0.0));
                            objItemFA.ItemInstance.Transformation.TransformationType = "d3";
                            // The attach name uses the copy's upper layer index, so zMaxLayer 3
                            // gives "INNER_LAYER_3".
                            objItemFA.AssembleToName = "INNER_LAYER_" + origExtrusion.zMaxLayer.ToString();
                            // This replaces the BaseLine object built just above; only this later
                            // value stays on the item.
                            objItemFA.BaseLine = new EDMDLogicProperty(true);

                            Common.AddItem(ref Item5, objItemFA, "ITEM", true);


                            // Increment our pad count
                            idx++;

                            // Break out our loop as we've served our potential extrusion type we wanted
                            break;
                        }
                    }
                }
            }


        }

        // Pads
        public void FromUDTPads_New(cwUDTDEF.clsPad[] udtPads, EDMDItem brdAssemblyItem, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, bool baseline, string scope, Namespaces.EDMDSchemaVersion version, ref EDMDChanges changes)
        {
            // Exports each unfiltered pad's first Conductive extrusion, following the same shape
            // chain as filled areas but attaching it through a stratum instead of a functional
            // item shape. A null array returns at once with nothing added.
            if (null == udtPads) return;

            // idx counts exported pads only, giving base ids SHAPEPAD0, SHAPEPAD1 and so on in
            // export order.
            int idx = 0;

            foreach (clsPad objPad in udtPads)
            {
                if (false == objPad.IsFilteredOut() && null != objPad.Shape.Extrusions)
                {
                    foreach (clsExtrusion objExtrusion in objPad.Shape.Extrusions)
                    {
                        if (objExtrusion.ExtrudeType == clsExtrusion.enmExtrudeType.Conductive)
                        {
                            cwUDTDEF.clsExtrusion origExtrusion = objExtrusion.Copy();

                            EDMDShapeElement objShapeElement = new EDMDShapeElement();
                            objShapeElement.id = "SHAPEPAD" + idx.ToString();
                            objShapeElement.ShapeElementType = "FeatureShapeElement";
                            objShapeElement.Inverted = false;
                            objShapeElement.DefiningShapeCurveSetObj = new EDMDCurveSet2d();
                            // This description is overwritten later in the block with the pin
                            // number form that DefineNewPAD parses.
                            objShapeElement.Description = objPad.ID;
                            // The identity transformation with zero dx and dy is what ToUDTPADS
                            // passes to DefineNewPAD on the stratum route. A pad reimported that
                            // way therefore reads its position from these zero offsets.
                            objShapeElement.ShapeDescriptionTransformation = new EDMDTransformation("1", "0", "0", "0", "1", "0", "0", "0", "1",
                                new EDMDLengthProperty(0.0), new EDMDLengthProperty(0.0), new EDMDLengthProperty(0.0));
                            objShapeElement.ShapeDescriptionTransformation.TransformationType = "d3";

                            // Pads default to closed when there are zero or one segments, for
                            // example a single-segment round pad; with more segments the exact
                            // end-to-start test decides.
                            bool isClosed = true;
                            if (origExtrusion.LineSegments != null && origExtrusion.nLineSegments > 1)
                            {
                                isClosed = (origExtrusion.LineSegments[0].x1 == origExtrusion.LineSegments[origExtrusion.nLineSegments - 1].x2) &&
                                        (origExtrusion.LineSegments[0].y1 == origExtrusion.LineSegments[origExtrusion.nLineSegments - 1].y2);
                            }

                            UDTExtrusionToCurveSet(origExtrusion, 
                                    ref objShapeElement.DefiningShapeCurveSetObj, units, angUnits, objPad.Xpos, objPad.Ypos, "PADPOLYLN_", false, 
                                    isClosed, objPad.Name, false);

                            // Update lowers and uppers because UDTExtrusionToCurveSet only looks at the top-level
                            // definition in layer 1
                            objShapeElement.DefiningShapeCurveSetObj.LowerBound = new EDMDLengthProperty(origExtrusion.zMin, units);
                            objShapeElement.DefiningShapeCurveSetObj.UpperBound = new EDMDLengthProperty(origExtrusion.zMax, units);

                            objShapeElement.DefiningShapeCurveSetObj.ShapeDescriptionType = "GeometricModel";

                            // DefineNewPAD takes the text after the last '=', so a pad named A1 is
                            // stored as "PIN_NUMBER=A1" and reimported with the name A1.
                            objShapeElement.Description = "PIN_NUMBER=" + objPad.Name;
                            // Add it to our arrays

                            Common.AddItem(ref CurveSet2d5, objShapeElement.DefiningShapeCurveSetObj, "CURVESETPAD", true);
                            objShapeElement.DefiningShape = objShapeElement.DefiningShapeCurveSetObj.id;
                            Common.AddItem(ref ShapeElement, objShapeElement, "SHAPEPAD", true);

                            // Stratum
                            EDMDStratumTechnology objStmTech = new EDMDStratumTechnology();
                            objStmTech.TechnologyType = "Design";
                            objStmTech.LayerPurpose = "LandsOnly";
                            objStmTech.LayerPositionType = "Primary";
                            Common.AddItem(ref StratumTechnology, objStmTech, "PADSTMTECH", true);

                            // ToUDTPADS reaches the shape through this stratum: the geometry
                            // item's Shape equals the stratum id, and the stratum's first
                            // ShapeElement entry names this shape element.
                            EDMDStratum objStm = new EDMDStratum("PADSTM", objShapeElement.id, "DesignLayerStratum", "PrimarySurface");
                            objStm.StratumTechnologyObj = objStmTech;
                            // Both the object and its id are stored, so code that resolves by
                            // either form finds the same technology record.
                            objStm.StratumTechnology = objStmTech.id; // Make it symmetrical
                            Common.AddItem(ref Stratum5, objStm, "PADSTM", true);


                            // Item and Assembly

                            EDMDItem objItem = new EDMDItem("ITEM", "PCB", "NEW PAD GEOMETRY", "single", 
                                    new EDMDIdentifier("ECADSYSTEM", "BGEOM", 1, 0, 1), objShapeElement.id, true);
                            objItem.BaseLine = null;

                            // Shape is repointed from the shape element id passed to the
                            // constructor to the stratum id, which is the link the import follows.
                            objItem.Shape = objStm.id;
                            objItem.BaseLine = null;
                            Common.AddItem(ref Item5, objItem, "PADITEM", true);

                            // Create Pad Item
                
                            EDMDItem objItemPad = new EDMDItem("ITEM", "PCB", "NEW BOARD ASSEMBLY", "assembly", 
                                    new EDMDIdentifier("ECADSYSTEM", objPad.Name, 1, 0, 1), "", true);
                            objItemPad.BaseLine = new EDMDLogicProperty();
                            objItemPad.BaseLine.Value = "true";
                            objItemPad.ItemInstance = new EDMDItemInstance(objItem.id, new EDMDName("ECADSYSTEM", objPad.Name));
                            objItemPad.ItemInstance.Item = objItem.id;
                            objItemPad.ItemInstance.UserProperty = new EDMDUserProperty[1];
                            // The single user property has key PADSTACK, which contains "pad" in
                            // lower case. That is what makes ToUDTPADS select this assembly item.
                            objItemPad.ItemInstance.UserProperty[0] = new EDMDUserSimpleProperty10(false, false, new EDMDName("ECADSYSTEM", "PADSTACK"), "Pad Oblong 24x74,");
                            objItemPad.AssembleToName = "INNER_LAYER_" + origExtrusion.zMaxLayer.ToString();

                            Common.AddItem(ref Item5, objItemPad, "ITEM", true);

                            // Increment our pad count
                            idx++;

                            // Break out our loop as we've served our potential extrusion type we wanted
                            break;
                        }
                    }
                }
            }
        }

        //
        // Helper routines - get from various arrays
        //

        private EDMDStratumTechnology GetStratumTech(string id)
        {
            // Linear search by id. Returns null when the array is null or nothing matches, and the
            // first match when ids repeat.
            if (null != StratumTechnology)
            {
                foreach (EDMDStratumTechnology objStratumTech in StratumTechnology)
                {
                    if (objStratumTech.id == id)
                    {
                        return objStratumTech;
                    }
                }
            }

            return null;
        }

        private void SetXYPosAndZeroCentre(clsBaseComponent comp)
        {
            // When a component's position is exactly (0,0) and one extrusion is a single
            // LSEG_CENTRE segment, that segment's start becomes the position and every segment is
            // shifted to be relative to it. A centre at (10,5) and a segment (12,5)-(8,5) give
            // Xpos 10, Ypos 5 and a segment (2,0)-(-2,0).
            double xPos = 0, yPos = 0;
            bool bSet = false;

            if (null == comp)
            {
                return;
            }

            // Components that already have a nonzero position are left as they are, so a second
            // call changes nothing once a centre has been applied.
            if (comp.Xpos == 0 && comp.Ypos == 0)
            {
                if (null == comp.Shape || null == comp.Shape.Extrusions)
                {
                    return;
                }

                foreach (clsExtrusion extrusion in comp.Shape.Extrusions)
                {
                    // Only an extrusion made of exactly one segment of centre type supplies the
                    // position, and the first such extrusion wins.
                    if (extrusion.nLineSegments == 1 && extrusion.LineSegments[0].segType == clsLineSegment.enumsegType.LSEG_CENTRE)
                    {
                        xPos = extrusion.LineSegments[0].x1;
                        yPos = extrusion.LineSegments[0].y1;
                        bSet = true;
                        break;
                    }
                }

                if (bSet)
                {
                    comp.Xpos = xPos;
                    comp.Ypos = yPos;

                    // Every extrusion is shifted, including the centre one, whose start becomes
                    // (0,0).
                    foreach (clsExtrusion extrusion in comp.Shape.Extrusions)
                    {
                        if (null != extrusion.LineSegments)
                        {
                            foreach (clsLineSegment seg in extrusion.LineSegments)
                            {
                                seg.x1 -= xPos;
                                seg.y1 -= yPos;

                                // For centre segments only the start point is shifted; their x2
                                // and y2 keep their values.
                                if (seg.segType != clsLineSegment.enumsegType.LSEG_CENTRE)
                                {
                                    seg.x2 -= xPos;
                                    seg.y2 -= yPos;
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Links a via to traces on its top and bottom layers whose geometry touches the via
        /// position. The layers are taken from the via's first extrusion, and the option
        /// UseNewIDX3Project chooses between two matching rules.
        /// </summary>
        public void AddViaToTraces(clsLayer[] layers, clsVia via)
        {
            clsLayer[] layersToCheck = null;
            clsLayer maxLayer = null;
            clsLayer minLayer = null;

            clsLineSegment firstSeg = null;
            clsLineSegment lastSeg = null;

            // Find all layers
            if (null != via && null != layers && null != via.Shape.Extrusions)
            {
                // zMaxLayer and zMinLayer are used directly as indexes into layers, so they must
                // be valid positions in that array.
                maxLayer = layers[via.Shape.Extrusions[0].zMaxLayer];
                minLayer = layers[via.Shape.Extrusions[0].zMinLayer];

                Common.AddItem(ref layersToCheck, maxLayer, "", false);

                // When both indexes give the same layer object, it is checked only once.
                if (maxLayer != minLayer)
                {
                    Common.AddItem(ref layersToCheck, minLayer, "", false);
                }
            }


            // layersToCheck stays null when the via, the layer array or the via's extrusions are
            // null, and then nothing is linked.
            if (null != layersToCheck)
            {
                foreach (clsLayer layer in layersToCheck)
                {
                    if (layer.Traces != null)
                    {
                        foreach (clsTrace trc in layer.Traces)
                        {
                            // Only each trace's first extrusion is examined, and traces with no
                            // segments are skipped. This also guarantees that the last segment
                            // index used in the other branch is not negative.
                            if (null != trc.Shape.Extrusions && trc.Shape.Extrusions[0].nLineSegments > 0)
                            {
                                if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                                {
                                    // The tolerance is absolute and applies to x and y separately.
                                    // A via at (10,5) matches an endpoint at (10.005,4.995) but
                                    // not one at (10.02,5).
                                    double fuzz = 0.01;

                                    // Both endpoints of every segment are tested, so a via at an
                                    // inner vertex also matches. The break stops after the first
                                    // hit, so each trace gets the via at most once.
                                    for (int j=0; j<trc.Shape.Extrusions[0].nLineSegments; j++)
                                    {
                                        if (Math.Abs(trc.Shape.Extrusions[0].LineSegments[j].x1 - via.Xpos) < fuzz &&
                                           Math.Abs(trc.Shape.Extrusions[0].LineSegments[j].y1 - via.Ypos) < fuzz)
                                        {
                                            trc.AddVia(via, false, 4);
                                            break;
                                        }

                                        if (Math.Abs(trc.Shape.Extrusions[0].LineSegments[j].x2 - via.Xpos) < fuzz &&
                                            Math.Abs(trc.Shape.Extrusions[0].LineSegments[j].y2 - via.Ypos) < fuzz)
                                        {

                                            trc.AddVia(via, false, 4);
                                            break;
                                        }

                                    }
                                }
                                else
                                {
                                    // This path tests only the start of the first segment and the
                                    // end of the last segment.
                                    // Coordinates are rounded to 4 places, so 1.00004 and 0.99996
                                    // both compare as 1.0000.
                                    firstSeg = trc.Shape.Extrusions[0].LineSegments[0];
                                    lastSeg = trc.Shape.Extrusions[0].LineSegments[trc.Shape.Extrusions[0].nLineSegments - 1];

                                    if (Math.Round(firstSeg.x1, 4) == Math.Round(via.Xpos, 4) &&
                                        Math.Round(firstSeg.y1, 4) == Math.Round(via.Ypos, 4))
                                    {
                                        trc.AddVia(via, false, 4);
                                        // This moves on to the next trace, so the remaining
                                        // traces on this layer are still checked.
                                        continue;
                                    }

                                    // With a single segment, first and last are the same, and
                                    // its end is tested here.
                                    if ((Math.Round(lastSeg.x2, 4) == Math.Round(via.Xpos, 4)) &&
                                        (Math.Round(lastSeg.y2, 4) == Math.Round(via.Ypos, 4)))
                                    {
                                        trc.AddVia(via, false, 4);
                                        continue;
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Rebuilds a via on Boards[0] for every Via or FilledVia inter-stratum feature. The
        /// feature's shape element leads to a curve set, each composite curve becomes one
        /// extrusion, and the first extrusion is the via body while the rest become holes. The via
        /// is then positioned and linked to traces.
        /// </summary>
        public void ToUDTVias(clsUDTDEF udtObj)
        {
            EDMDCurveSet2d dcs = null;
            EDMDCompositeCurve[] ccs = null;
            EDMDStratum upperStratum = null;
            EDMDStratum lowerStratum = null;
            clsVia objVia = null;
            clsExtrusion udtExt = null;

            bool bBaseExtrusion = true;

            // A null feature list means no vias are created.
            if (null != InterStratumFeatures())
            {
                foreach (EDMDInterStratumFeature objInterStratum in InterStratumFeatures())
                {
                    // The flag is reset per feature, so each via's first extrusion stays the body
                    // and only the later ones become holes.
                    bBaseExtrusion = true;

                    if (objInterStratum.InterStratumFeatureType == StringEnum.GetStringValue(EDMDInterStratumFeature.EDMDInterStratumFeatureTypeEnum.Via) ||
                        objInterStratum.InterStratumFeatureType == StringEnum.GetStringValue(EDMDInterStratumFeature.EDMDInterStratumFeatureTypeEnum.FilledVia))
                    {
                        // Get our curveset from our InterStratumFeature via its ShapeElement
                        dcs = GetShapeById(objInterStratum.ShapeElement).GetDefiningShapeCurveSet(CurveSet2ds());

                        if (null != dcs)
                        {
                            // The first stratum is treated as upper and the second as lower, so
                            // each feature needs at least two stratum entries.
                            upperStratum = GetStratum(objInterStratum.Stratum[0]);
                            lowerStratum = GetStratum(objInterStratum.Stratum[1]);

                            ccs = GetCompositeCurves(dcs);

                            if (null != ccs)
                            {
                                objVia = udtObj.Boards[0].AddVia();

                                foreach (EDMDCompositeCurve cc in ccs)
                                {
                                    udtExt = objVia.Shape.AddExtrusion();

                                    ShapeFromCompositeCurve(cc, udtExt, null);
                                    udtExt.zMaxDef = clsExtrusion.enmZdefinition.eLayer_Upper;
                                    udtExt.zMinDef = clsExtrusion.enmZdefinition.eLayer_Lower;
                                    // zMaxLayer takes the layer number of the second stratum and
                                    // zMinLayer that of the first. AddViaToTraces later indexes
                                    // udtObj.Layers with these values from the first extrusion, so
                                    // GetLayerNo must return valid indexes.
                                    udtExt.zMaxLayer = lowerStratum.GetLayerNo();
                                    udtExt.zMinLayer = upperStratum.GetLayerNo();

                                    if (false == bBaseExtrusion)
                                    {
                                        // Represents a hole in the base via
                                        udtExt.ExtrudeType = clsExtrusion.enmExtrudeType.Hole;
                                    }

                                    bBaseExtrusion = false;
                                }

                                objVia.OnTop = true;
                                objVia.Shape.OnTop = true;

                                // The position must be set before linking, because AddViaToTraces
                                // compares trace endpoints with Xpos and Ypos. A via without a
                                // centre segment keeps (0,0) and only links to traces that touch
                                // the origin.
                                SetXYPosAndZeroCentre(objVia);
                                AddViaToTraces(udtObj.Layers, objVia);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Imports copper traces. Each "single" item whose description contains "copper" in any
        /// case is followed through its DesignLayerStratum, the stratum's first shape element and
        /// that element's curve set. The curve set's bounds are matched to layer indexes, and a
        /// trace is built on Boards[0] and registered with its lower and upper layers.
        /// </summary>
        public void ToUDTTraces(clsUDTDEF udtObj)
        {
            // These indexes are declared outside the item loop. When no layer bound lies within
            // 0.01, an index keeps the value from the previous matched item, or 0 before any
            // match.
            int originalLowerLayerIdx = 0;
            int originalUpperLayerIdx = 0;

            foreach (EDMDItem objItem in Items())
            {
                string sDesc = "";

                if (objItem.Description != null)
                {
                    sDesc = objItem.Description;
                }

                // A null description was replaced by an empty string above, so ToLower is always
                // called on a string.
                if (objItem.ItemType == "single" && sDesc.ToLower().Contains("copper"))
                {
                    foreach (EDMDStratum objStratum in Stratums())
                    {
                        // Only the first stratum matching the item's Shape and of type
                        // DesignLayerStratum is used, and the break at the end of this block ends
                        // the search even when no shape element or curve set is found.
                        if (objStratum.id == objItem.Shape && objStratum.StratumType == "DesignLayerStratum")
                        {
                            foreach (EDMDShapeElement objShapeElement in ShapeElements())
                            {
                                if (objStratum.ShapeElement[0] == objShapeElement.id)
                                {
                                    foreach (EDMDCurveSet2d objCrvSet2D in CurveSet2ds())
                                    {
                                        if (objCrvSet2D.id == objShapeElement.DefiningShape)
                                        {
                                            double precision = 0.01;
                                            // The bounds are text values parsed with the current
                                            // culture's number format.
                                            double lower = double.Parse(objCrvSet2D.LowerBound.Value);
                                            double upper = double.Parse(objCrvSet2D.UpperBound.Value);
                                           
                                            // Find our layers
                                            for (int i = 0; i < udtObj.Layers.Length; i++)
                                            {
                                                // The first layer in array order whose lowerBound
                                                // lies within 0.01 wins. A lower bound of 1.605
                                                // against layer lowerBounds 0 and 1.6 gives index 1,
                                                // since the difference is 0.005.
                                                if (Math.Abs(udtObj.Layers[i].lowerBound - lower) < precision)
                                                {
                                                    originalLowerLayerIdx = i;
                                                    break;
                                                }
                                            }

                                            for (int i = 0; i < udtObj.Layers.Length; i++)
                                            {
                                                if (Math.Abs(udtObj.Layers[i].upperBound - upper) < precision)
                                                {
                                                    originalUpperLayerIdx = i;
                                                    break;
                                                }
                                            }

                                            EDMDCompositeCurve[] comp = GetCompositeCurves(objCrvSet2D);

                                            if (null != comp)
                                            {
                                                // The trace is created on the board first, and the
                                                // layers then receive the same object through
                                                // AddExistingTrace.
                                                clsTrace trc = udtObj.Boards[0].AddTrace();
                                                trc.Name = objShapeElement.Description;
                                                trc.OnTop = true;
                                                trc.Shape.OnTop = true;

                                                clsExtrusion extrusion = trc.Shape.AddExtrusion();
                                                EDMDTransformation xForm = null;

                                                ShapeFromCompositeCurves_New(comp, extrusion, xForm);

                                                extrusion.zMaxLayer = originalUpperLayerIdx;
                                                extrusion.zMinLayer = originalLowerLayerIdx;
                                                extrusion.LineWidth = 0.01;
                                                // z values are snapped to the matched layers' bounds
                                                // rather than the parsed curve set values, with
                                                // LineWidth fixed at 0.01.
                                                extrusion.zMin = udtObj.Layers[originalLowerLayerIdx].lowerBound;
                                                extrusion.zMax = udtObj.Layers[originalUpperLayerIdx].upperBound;
                                                extrusion.zMaxDef = clsExtrusion.enmZdefinition.eLayer_Upper;
                                                extrusion.zMinDef = clsExtrusion.enmZdefinition.eLayer_Lower;

                                                udtObj.Layers[originalLowerLayerIdx].AddExistingTrace(trc);

                                                // A trace spanning two different layers is
                                                // registered with both; a single-layer trace is
                                                // registered once.
                                                if (originalLowerLayerIdx != originalUpperLayerIdx)
                                                {
                                                    udtObj.Layers[originalUpperLayerIdx].AddExistingTrace(trc);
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
            }
        }

        /// <summary>
        /// Imports the conductive shapes written by FromUDTPadsFilledAreas_New. Each "single" item
        /// whose description contains "conductive shape" is matched to a FunctionalItemShape5 entry
        /// by Shape id, then to its shape element and curve set. The result is rebuilt as a filled
        /// area with z bounds snapped to layer bounds found within 0.01.
        /// </summary>
        public void ToUDTFilledAreas(clsUDTDEF udtObj)
        {
            // NOTE

            // WE ARE ASSUMING THAT THIS IS SIMILAR TO PAD SHAPES
            // WITH ONLY A LOWER AND UPPER BOUND (point) NOT MORE
            // THAN ONE COMPOSITE CURVE etc.

            int originalLowerLayerIdx = 0;
            // As in ToUDTTraces, both indexes carry over between items when no layer matches.
            int originalUpperLayerIdx = 0;

            foreach (EDMDItem objItem in Items())
            {
                string sDesc = "";

                if (objItem.Description != null)
                {
                    sDesc = objItem.Description;
                }

                if (objItem.ItemType == "single" && sDesc.ToLower().Contains("conductive shape"))
                {
                    foreach (EDMDFunctionalItemShape funcItemShape in this.FunctionalItemShape5)
                    {
                        if (funcItemShape.id == objItem.Shape)
                        {
                            // A matching functional item shape whose type lacks "condshape" ends
                            // the search for this item, so the item is not imported.
                            if (false == funcItemShape.FunctionalItemShapeType.ToLower().Contains("condshape"))
                            {
                                break;
                            }

                            foreach (EDMDShapeElement objShapeElement in ShapeElements())
                            {
                                if (funcItemShape.ShapeElement == objShapeElement.id)
                                {
                                    foreach (EDMDCurveSet2d objCrvSet2D in CurveSet2ds())
                                    {
                                        if (objCrvSet2D.id == objShapeElement.DefiningShape)
                                        {
                                            double precision = 0.01;

                                            double lower = double.Parse(objCrvSet2D.LowerBound.Value);
                                            double upper = double.Parse(objCrvSet2D.UpperBound.Value);




                                            // Find our layers
                                            for (int i = 0; i < udtObj.Layers.Length; i++)
                                            {
                                                if (Math.Abs(udtObj.Layers[i].lowerBound - lower) < precision)
                                                {
                                                    originalLowerLayerIdx = i;
                                                    break;
                                                }
                                            }

                                            for (int i = 0; i < udtObj.Layers.Length; i++)
                                            {
                                                if (Math.Abs(udtObj.Layers[i].upperBound - upper) < precision)
                                                {
                                                    originalUpperLayerIdx = i;
                                                    break;
                                                }
                                            }
                                            



                                            EDMDCompositeCurve[] comp = GetCompositeCurves(objCrvSet2D);

                                            if (null != comp)
                                            {
                                                // The new area is built standalone and then handed
                                                // to the board through AddExistingFilledArea.
                                                clsFilledArea teardrop = new clsFilledArea();
                                                teardrop.Name = objShapeElement.Description ;
                                                teardrop.OnTop = true;
                                                teardrop.Shape.OnTop = true;

                                                clsExtrusion extrusion = teardrop.Shape.AddExtrusion();
                                                EDMDTransformation xForm = null;

                                                ShapeFromCompositeCurves_New(comp, extrusion, xForm);

                                                extrusion.zMaxLayer = originalUpperLayerIdx;
                                                extrusion.zMinLayer = originalLowerLayerIdx;
                                                extrusion.LineWidth = 0.01;

                                                extrusion.zMin = udtObj.Layers[originalLowerLayerIdx].lowerBound;
                                                extrusion.zMax = udtObj.Layers[originalUpperLayerIdx].upperBound;
                                                extrusion.zMaxDef = clsExtrusion.enmZdefinition.eLayer_Upper;
                                                extrusion.zMinDef = clsExtrusion.enmZdefinition.eLayer_Lower;

                                                udtObj.Boards[0].AddExistingFilledArea(ref teardrop);

                                                // Only areas whose lower and upper indexes are equal
                                                // are also registered with a layer; an area spanning
                                                // several layers is added to the board alone.
                                                if (originalLowerLayerIdx == originalUpperLayerIdx)
                                                {
                                                    udtObj.Layers[originalLowerLayerIdx].AddExistingFilledArea(teardrop);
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
            }
        }

        /// <summary>
        /// Imports pads from assembly items that have user properties. The first property whose key
        /// or value contains "pad" selects the item. The instanced "single" geometry item must also
        /// mention "pad", and its Shape is then resolved either as a stratum or as an inter-stratum
        /// feature before DefineNewPAD builds the pad.
        /// </summary>
        public void ToUDTPADS(clsUDTDEF udtObj)
        {
            // NOTE

            // WE ARE ASSUMING THAT THIS IS SIMILAR TO VIA SHAPES
            // WITH AN UPPER BOUND AND A LOWER BOUND (point) NOT MORE
            // THAN ONE COMPOSITE CURVE etc.
            foreach (EDMDItem objItem in Items())
            {
                // SMTDoubleCoatSymT does not get imported at the moment
                if (objItem.ItemType == "assembly" && objItem.ItemInstance != null && objItem.ItemInstance.UserProperty != null)
                {
                    foreach (EDMDUserProperty objUserProp in objItem.ItemInstance.UserProperty)
                    {
                        string key = objUserProp.Key.ObjectName;
                        string val = objUserProp.GetValue();

                        // The PADSTACK key written by FromUDTPads_New satisfies this test.
                        if (key.ToLower().Contains("pad") ||
                            val.ToLower().Contains("pad"))
                        {
                            foreach (EDMDItem objItemGeometry in Items())
                            {
                                if (objItemGeometry.ItemType == "single" && objItemGeometry.id == objItem.ItemInstance.Item)
                                {
                                    // A geometry item without "pad" in its description ends
                                    // processing of this assembly item.
                                    if (null == objItemGeometry.Description || !objItemGeometry.Description.ToLower().Contains("pad"))
                                    {
                                        break;
                                    }
                                    bool handledItemAsStratum = false;

                                    foreach (EDMDStratum objStratum in Stratums())
                                    {
                                        if (objStratum.id == objItemGeometry.Shape)
                                        {
                                            handledItemAsStratum = true;

                                            foreach (EDMDShapeElement objShapeElement in ShapeElements())
                                            {
                                                if (objShapeElement.id == objStratum.ShapeElement[0])
                                                {
                                                    foreach (EDMDCurveSet2d objCurveSet in CurveSet2ds())
                                                    {
                                                        if (objShapeElement.DefiningShape == objCurveSet.id)
                                                        {
                                                            DefineNewPAD(udtObj, objCurveSet, objShapeElement, objShapeElement.ShapeDescriptionTransformation, "");
                                                            // The goto leaves the nested stratum loops as soon
                                                            // as a pad is defined, using the shape element's own
                                                            // transformation and an empty name, so DefineNewPAD
                                                            // falls back to the description.
                                                            goto doneUsingOldStratumChecks;
                                                        }
                                                    }

                                                    break;
                                                }

                                            }

                                            break;
                                        }
                                    }

                                    // handledItemAsStratum is set whenever a stratum id matches,
                                    // even if no shape element or curve set follows. The
                                    // inter-stratum route is therefore tried only when no stratum
                                    // has the item's Shape id.
                                    doneUsingOldStratumChecks:

                                    if (handledItemAsStratum)
                                    {
                                        break;
                                    }
                                    
                                    // Same methodology as used in InterStratumFeatures
                                    foreach (EDMDInterStratumFeature objInterStratumFeature in InterStratumFeatures())
                                    {
                                        if (objInterStratumFeature.id == objItemGeometry.Shape)
                                        {
                                            // Next we look for the ShapeElement used in this InterStratumFeature
                                            foreach (EDMDShapeElement objShapeElement in ShapeElements())
                                            {
                                                // Found
                                                if (objShapeElement.id == objInterStratumFeature.ShapeElement)
                                                {
                                                    // Loop through CurveSets and match with our Shape Element
                                                    foreach (EDMDCurveSet2d objCurveSet in CurveSet2ds())
                                                    {
                                                        if (objShapeElement.DefiningShape == objCurveSet.id)
                                                        {
                                                            if (null == this.CurveSet2d5)
                                                            {
                                                                break;
                                                            }

                                                            // Shape IS AN INTERNAL SHAPE - as oppose to a temporary external source 
                                                            foreach (EDMDCurveSet2d csSearch in CurveSet2d5)
                                                            {
                                                                // The curve set's id must also appear in CurveSet2d5
                                                                // before a pad is defined.
                                                                if (csSearch.id == objCurveSet.id)
                                                                {
                                                                    // On this route the assembly instance's
                                                                    // transformation gives the position, and the
                                                                    // geometry item's Identifier.Number gives the name.
                                                                    DefineNewPAD(udtObj, objCurveSet, objShapeElement, objItem.ItemInstance.Transformation, objItemGeometry.Identifier.Number);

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


                                    break;
                                }
                            }

                            // Only the first pad-like user property is acted on, so each assembly
                            // item yields at most one pad.
                            break;
                        }
                    }
                }

            }
        }

        /// <summary>
        /// Builds one pad on Boards[0] from a curve set unless a hole already sits at the same
        /// place. The pad position is the dx and dy of padXForm, so padXForm must carry both. The
        /// name is derived from padName or the shape element description, and the curve set bounds
        /// are matched to layers within 0.0001, falling back to the raw values when no layer
        /// matches.
        /// </summary>
        public void DefineNewPAD(clsUDTDEF udtObj, EDMDCurveSet2d objCurveSet, EDMDShapeElement objShapeElement, EDMDTransformation padXForm, string padName)
        {
            clsPad pad = null;
            // This extrusion serves only to count segments for the hole comparison; the pad's own
            // shape is built separately further down.
            clsExtrusion extrusion = new clsExtrusion();

            EDMDCompositeCurve[] comp = GetCompositeCurves(objCurveSet);

            if (null != comp)
            {
                ShapeFromCompositeCurves_New(comp, extrusion, padXForm);
            }



          
            double xPos = double.Parse(padXForm.dx.Value);
            double yPos = double.Parse(padXForm.dy.Value);
            // The 0.0001 tolerance is used both for the hole comparison and for the layer matching
            // below, tighter than the 0.01 used for traces and filled areas.
            double precision = 0.0001;


            // FOR SOME REASON CONVERYING v28 -> v34.2 Ugrid causes multiple holes for vertices and power/ground islands
            // Quick fix - unknown cause

            if (udtObj.Boards[0].nNonPlatedHoles > 0)
            {
                foreach (clsHole theHole in udtObj.Boards[0].NonPlatedHoles)
                {
                    // A hole suppresses the pad when its first extrusion has the same segment
                    // count and its position is within 0.0001 in both axes. A 4-segment pad at
                    // (2.5,3.0) against a 4-segment hole at (2.50005,3.0) returns here.
                    if (extrusion.nLineSegments == theHole.Shape.Extrusions[0].nLineSegments &&
                        Math.Abs(xPos - theHole.Xpos) < precision  &&
                        Math.Abs(yPos - theHole.Ypos) < precision)
                    {
                        return;
                    }
                }
            }

            if (udtObj.Boards[0].nPlatedHoles > 0)
            {
                foreach (clsHole theHole in udtObj.Boards[0].PlatedHoles)
                {
                    if (extrusion.nLineSegments == theHole.Shape.Extrusions[0].nLineSegments &&
                        Math.Abs(xPos - theHole.Xpos) < precision  &&
                        Math.Abs(yPos - theHole.Ypos) < precision)
                    {
                        return;
                    }
                }
            }

            // The pad is added only after both hole checks pass, so a suppressed pad leaves
            // nothing on the board.
            pad = udtObj.Boards[0].AddPad();

            if (padName.Length == 0)
            {
                padName = objShapeElement.Description;
            }

            // The name is taken after the last '=', so "PIN_NUMBER=A1" gives A1. Otherwise it is
            // taken after "PIN_NUMBER", whose 10 characters are skipped, so "PIN_NUMBER7" gives 7.
            // Failing both, the whole text is used.
            int splitTest = padName.LastIndexOf("=");

            if (-1 != splitTest)
            {
                pad.Name = padName.Substring(splitTest + 1);
            }
            else
            {
                splitTest = padName.IndexOf("PIN_NUMBER");

                if (-1 != splitTest)
                {
                    pad.Name = padName.Substring(splitTest + 10);
                }
                else
                {
                    pad.Name = padName;
                }
            }

            pad.AssPinID = pad.Name;

            clsExtrusion padExtrusion = pad.Shape.AddExtrusion();

            // The composite curves are fetched again and converted into the pad's own extrusion
            // with the same transformation used for the count above.
            EDMDCompositeCurve[] ccs = GetCompositeCurves(objCurveSet);

            if (null != ccs)
            {
                ShapeFromCompositeCurves_New(ccs, padExtrusion, padXForm);
            }

            // -1 means no layer bound lies within 0.0001. Both indices are guarded below.
            int originalLowerLayerIdx = -1;
            int originalUpperLayerIdx = -1;
            double lower = double.Parse(objCurveSet.LowerBound.Value);
            double upper = double.Parse(objCurveSet.UpperBound.Value);

            // Find our layers
            for (int i = 0; i < udtObj.Layers.Length; i++)
            {
                if (Math.Abs(udtObj.Layers[i].lowerBound - lower) < precision)
                {
                    originalLowerLayerIdx = i;
                    break;
                }
            }

            for (int i = 0; i < udtObj.Layers.Length; i++)
            {
                if (Math.Abs(udtObj.Layers[i].upperBound - upper) < precision)
                {
                    originalUpperLayerIdx = i;
                    break;
                }
            }

            // The pad goes to the lower layer when one matched, and also to the upper layer when
            // that matched and differs. With no match on either side the pad exists only on the
            // board.
            if (-1 != originalLowerLayerIdx)
            {
                udtObj.Layers[originalLowerLayerIdx].AddExistingPad(pad);
            }

            if (originalLowerLayerIdx != originalUpperLayerIdx && -1 != originalUpperLayerIdx)
            {
                udtObj.Layers[originalUpperLayerIdx].AddExistingPad(pad);
            }

            // With no matching layer the raw parsed bound is kept, so zMin and zMax are always set
            // even when the layer indexes below are -1.
            padExtrusion.zMin = (-1 != originalLowerLayerIdx) ? udtObj.Layers[originalLowerLayerIdx].lowerBound : lower;
            if (-1 != originalUpperLayerIdx)
            {
                padExtrusion.zMax = udtObj.Layers[originalUpperLayerIdx].upperBound;
            }
            else
            {
                padExtrusion.zMax = upper;
            }
            padExtrusion.zMaxDef = clsExtrusion.enmZdefinition.eLayer_Upper;
            padExtrusion.zMinDef = clsExtrusion.enmZdefinition.eAbsolute;
            // These layer indexes can be -1, so code that indexes layers with a pad's zMinLayer or
            // zMaxLayer must allow for that value.
            padExtrusion.zMaxLayer = originalUpperLayerIdx;
            padExtrusion.zMinLayer = originalLowerLayerIdx;

            // Imported pads are marked not on top, unlike the traces and vias imported above,
            // which are set on top.
            pad.OnTop = false;
            pad.Shape.OnTop = false;

            return;
        }
    }
}
