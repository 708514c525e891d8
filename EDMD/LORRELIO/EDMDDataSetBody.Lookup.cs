/*
 * Builds board extrusions and converts heights on the clsUDTDEF model, and resolves ids across the
 * EDMD data set's geometry collections. SetBoardExtrusionsForAllLayers gives the board one set of
 * outline extrusions per conductor layer. ArrangeHeightAsPerUnit rescales layer stacks and z
 * ranges from millimetres to inches when mUnits is Metric. The private accessors find strata,
 * shape elements, curve sets, composite curves, polylines, arcs, circle centres and points by
 * linear scan, returning null when a collection is absent or nothing matches.
 * PointArrayToUDTLineSegments and PointArrayFromUDTLineSegments carry outlines between the two
 * models, the latter registering points, arcs and circle centres through AddPoints, while the
 * keepout builders and GetItemDescription produce named clsKeepout objects and type labels.
 */
using System;
using System.Collections.Generic;
using cwUDTDEF;

namespace LORRELIO
{
    public partial class EDMDDataSetBody : EDMDBase
    {
        // set extrusions for each layer
        public void SetBoardExtrusionsForAllLayers( ref clsUDTDEF objECAD )
        {
            //since all layers are the same at this stage need to add new extrusions for all slayers after layer 0
            int nNoExtrude = 0;
            bool first = true;
            // nNoExtrude is read once, before any clones are appended, so the second loop copies
            // only the board's original extrusions and never the ones it adds itself. Example:
            // layers Dielectric, Conductor, Dielectric, Conductor with one original extrusion; the
            // first loop pins it to layer 1, the second loop skips layer 1 as the first conductor
            // and appends one clone for layer 3, leaving two extrusions.
            nNoExtrude = objECAD.Boards[0].Shape.Extrusions.Length;
            for ( int j = 0; j < nNoExtrude; j++ )
            {
                // could have three odr four extrusions initially in test files but since user has specified board only for conductor layers they should all be the same
                objECAD.Boards[0].Shape.Extrusions[j].zMaxDef = clsExtrusion.enmZdefinition.enmZ_Specified;
                objECAD.Boards[0].Shape.Extrusions[j].zMinDef = clsExtrusion.enmZdefinition.enmZ_Specified;
                //extrusion z is only solved for layer 0
                if ( objECAD.Layers[0].type == clsLayer.layerType.enm_DIELECTRIC)
                {
                    objECAD.Boards[0].Shape.Extrusions[j].zMaxLayer = 1;    // for layer 1 assumes that layer 0 is always a dielectric which is a valid assumption
                    objECAD.Boards[0].Shape.Extrusions[j].zMinLayer = 1;
                    objECAD.Boards[0].Shape.Extrusions[j].zMin = objECAD.Layers[1].lowerBound;
                    objECAD.Boards[0].Shape.Extrusions[j].zMax = objECAD.Layers[1].upperBound;                    
                }
                else
                {
                    objECAD.Boards[0].Shape.Extrusions[j].zMaxLayer = 0;
                    objECAD.Boards[0].Shape.Extrusions[j].zMinLayer = 0;
                    objECAD.Boards[0].Shape.Extrusions[j].zMin = objECAD.Layers[0].lowerBound;
                    objECAD.Boards[0].Shape.Extrusions[j].zMax = objECAD.Layers[0].upperBound;
                }
                // Every original extrusion receives this same name, however many there are.
                objECAD.Boards[0].Shape.Extrusions[j].Name = "Board_Outline 1";
            }
            // now add new baord extrusions for all subsequent layers
            first = true;
            // first is reset here so that the first conductor layer found, which the originals
            // above already cover, is skipped; each later conductor layer gets one clone per
            // original extrusion.
            for ( int i = 0; i < objECAD.Layers.Length; i++ )
            {
                //skip dielectric layers
                if ( objECAD.Layers[i].type == clsLayer.layerType.enm_CONDUCTOR)
                {
                    if ( first )
                        first = false;  // skip since this outline was added by default
                    else
                    {
                        for ( int j = 0; j < nNoExtrude; j++ )
                        {
                            // Add new board extrusion - clone existing one for missing layers
                            int nExists = objECAD.Boards[0].Shape.Extrusions.Length;
                            // The source is fetched before AddExtrusion changes the array, and the
                            // new slot is filled from sourceExtrusion.Copy() rather than from the
                            // source reference itself.
                            var sourceExtrusion = objECAD.Boards[0].Shape.Extrusions[j];
                            objECAD.Boards[0].Shape.AddExtrusion();
                            objECAD.Boards[0].Shape.Extrusions[nExists] = sourceExtrusion.Copy();
                            objECAD.Boards[0].Shape.Extrusions[nExists].zMaxLayer = i;
                            objECAD.Boards[0].Shape.Extrusions[nExists].zMinLayer = i;
                            objECAD.Boards[0].Shape.Extrusions[nExists].zMin = objECAD.Layers[i].lowerBound;
                            objECAD.Boards[0].Shape.Extrusions[nExists].zMax = objECAD.Layers[i].upperBound;
                            objECAD.Boards[0].Shape.Extrusions[nExists].zMaxDef = clsExtrusion.enmZdefinition.enmZ_Specified;
                            objECAD.Boards[0].Shape.Extrusions[nExists].zMinDef = clsExtrusion.enmZdefinition.enmZ_Specified;
                            // The suffix comes from nExtrusions read after AddExtrusion, not from
                            // layer i, so names number the outlines in the order they are
                            // appended.
                            objECAD.Boards[0].Shape.Extrusions[nExists].Name = "Board_Outline " + objECAD.Boards[0].Shape.nExtrusions.ToString();
                        }
                    }
                }
            }
        }
        // arrange height in inch
        public void ArrangeHeightAsPerUnit( ref clsRevision newRev )
        {
            double conversionFactor2;
            int nEx;
            // This is the number of millimetres in an inch. Dividing a millimetre value by it gives
            // inches, so 1.6 becomes about 0.063.
            conversionFactor2 = 25.4;
            if ( newRev.objECAD == null )
                return;
            if ( newRev.objECAD.Boards == null )
                return;
            // Only Metric mode converts; any other unit leaves the model untouched. Nothing here
            // records that the conversion happened and mUnits is not changed, so a second call on
            // the same revision divides every value by 25.4 again.
            if ( mUnits == EDMDBase.UnitsEnum.Metric )
            {
                for ( int i = 0; i < newRev.objECAD.nLayers; i++ )
                {
                    // Heights are converted and the bounds are rebuilt by stacking from zero, not
                    // by dividing the old bounds. Example: heights 0.1 and 1.4 mm become about
                    // 0.0039 and 0.0551 in, giving layer 0 the range 0 to 0.0039 and layer 1 the
                    // range 0.0039 to 0.0591.
                    newRev.objECAD.Layers[i].height /= conversionFactor2;
                    if ( i == 0 )
                        newRev.objECAD.Layers[i].lowerBound = 0;
                    else
                        newRev.objECAD.Layers[i].lowerBound = newRev.objECAD.Layers[i - 1].upperBound;
                    newRev.objECAD.Layers[i].upperBound = newRev.objECAD.Layers[i].lowerBound + newRev.objECAD.Layers[i].height;
                }
                // nEx is the integer quotient of extrusions per layer. Example: six extrusions
                // over three layers give nEx 2, so the inner loop covers indices 0 to 2, then k
                // ends at 3 and the next pass covers 3 to 5.
                nEx = newRev.objECAD.Boards[0].Shape.nExtrusions / newRev.objECAD.nLayers;
                for ( int k = 0; k < newRev.objECAD.Boards[0].Shape.nExtrusions; k++ )
                {
                    for ( int m = k; m <= k + nEx && m < newRev.objECAD.Boards[0].Shape.nExtrusions; m++ )
                    {
                        newRev.objECAD.Boards[0].Shape.Extrusions[m].zMin /= conversionFactor2;
                        newRev.objECAD.Boards[0].Shape.Extrusions[m].zMax /= conversionFactor2;
                    }
                    // The loop's own k++ plus nEx moves k ahead by nEx + 1 each pass. The inner
                    // loop converts every index in that span, so all extrusions are scaled once.
                    k = k + nEx;
                }
                // For traces, and for pads below, only entries flagged OnTop are converted, and
                // only their first extrusion; the rest keep their z values.
                for ( int a = 0; a < newRev.objECAD.Boards[0].nTraces; a++ )
                {
                    if ( newRev.objECAD.Boards[0].Traces[a].OnTop == true )
                    {
                        newRev.objECAD.Boards[0].Traces[a].Shape.Extrusions[0].zMin /= conversionFactor2;
                        newRev.objECAD.Boards[0].Traces[a].Shape.Extrusions[0].zMax /= conversionFactor2;
                    }
                }
                for ( int an = 0; an < newRev.objECAD.Boards[0].nPads; an++ )
                {
                    if ( newRev.objECAD.Boards[0].Pads[an].OnTop == true )
                    {
                        newRev.objECAD.Boards[0].Pads[an].Shape.Extrusions[0].zMin /= conversionFactor2;
                        newRev.objECAD.Boards[0].Pads[an].Shape.Extrusions[0].zMax /= conversionFactor2;
                    }
                }
                // Components are converted whenever they have an extrusion array, whatever their
                // side, again only at index 0.
                for ( int ap = 0; ap < newRev.objECAD.Boards[0].nComponents; ap++ )
                {
                    if ( newRev.objECAD.Boards[0].Components[ap].Shape.Extrusions != null )
                    {
                        newRev.objECAD.Boards[0].Components[ap].Shape.Extrusions[0].zMin /= conversionFactor2;
                        newRev.objECAD.Boards[0].Components[ap].Shape.Extrusions[0].zMax /= conversionFactor2;
                    }
                }
            }
        }
        #region data members
        /// <summary>
        /// XmlIgnore keeps the baseline path out of XmlSerializer output; it starts as an empty
        /// string.
        /// </summary>
        [global::System.Xml.Serialization.XmlIgnore]
        public String iBaselineFile = "";
        #endregion
        /// <summary>
        /// Unit system read by ArrangeHeightAsPerUnit and passed to ToLineSegment in
        /// PointArrayToUDTLineSegments; it starts as Metric.
        /// </summary>
        private EDMDBase.UnitsEnum mUnits = EDMDBase.UnitsEnum.Metric;
        private int hasResponses = -1;
        [global::System.Xml.Serialization.XmlIgnore]
        private int BoardOutlineStringLength = 14;
        #region constructors
        /// <summary>
        /// Copies only the system, unit length, version and composite-curve setting from the
        /// template; items and geometry collections are not carried over.
        /// </summary>
        public EDMDDataSetBody( EDMDDataSetBody template )
        {
            this.System = template.System;
            UnitLength = template.UnitLength;
            version = template.version;
            useCompositeCurves = template.useCompositeCurves;
        }
        public EDMDDataSetBody()
        {
        }
        #endregion
        #region private accessors
        private EDMDStratum GetStratum( EDMDItemInstance iteminst )
        {
            EDMDItem item;

            if ( iteminst == null )
                return null;
            // Resolves the item the instance refers to, then returns the first stratum whose id
            // equals that item's Shape reference; a null instance or no matching stratum gives
            // null.
            item = GetItemById( iteminst.Item, Items() );
            foreach ( EDMDStratum stratum in Stratums() )
            {
                if ( item.Shape == stratum.id )
                    return stratum;
            }
            return null;
        }
        private EDMDStratum GetStratum( String id )
        {
            // Linear search by stratum id; the first match wins and null means no stratum has that
            // id.
            foreach ( EDMDStratum stratum in Stratums() )
            {
                if ( id == stratum.id )
                    return stratum;
            }
            return null;
        }
        private EDMDShapeElement[] GetShapes( EDMDStratum stratum )
        {
            EDMDShapeElement[] retVal = null;

            if ( stratum == null )
                return null;
            if ( stratum.ShapeElement == null )
                return null;
            // Keeps the shape elements whose ids appear in the stratum's ShapeElement list.
            // Results follow the order of ShapeElements(), not the stratum's list, and stay null
            // when nothing matches.
            foreach ( EDMDShapeElement shape in ShapeElements() )
            {
                if ( global::System.Array.IndexOf( stratum.ShapeElement, shape.id ) >= 0 )
                    EDMD.Common.AddItem( ref retVal, shape, "", false );
            }
            return retVal;
        }
        private EDMDShapeElement GetShape( EDMDStratum stratum, int elementNo )
        {
            if ( stratum == null )
                return null;
            if ( stratum.ShapeElement == null )
                return null;
            // elementNo is zero-based, so a list of two ids accepts 0 and 1; elementNo 2 fails the
            // check because 2 < 3 and returns null.
            if ( stratum.ShapeElement.Length < elementNo + 1 )
                return null;
            foreach ( EDMDShapeElement shape in ShapeElements() )
            {
                if ( shape.id == stratum.ShapeElement[elementNo] )
                    return shape;
            }
            return null;
        }
        private EDMDShapeElement GetShapeById( String id )
        {
            // This and the other ById accessors scan their whole collection in order, return the
            // first element with an equal id, and return null when the collection is absent or no
            // id matches.
            if ( ShapeElements() == null )
                return null;
            foreach ( EDMDShapeElement shape in ShapeElements() )
            {
                if ( shape.id == id )
                {
                    return shape;
                }
            }
            return null;
        }
        private EDMDAssemblyComponent GetAssemblyComponentById( String id )
        {
            if ( AssemblyComponents() == null )
                return null;
            foreach ( EDMDAssemblyComponent comp in AssemblyComponents() )
            {
                if ( comp.id == id )
                    return comp;
            }
            return null;
        }
        private EDMDKeepOut GetKeepOutById( String id )
        {
            if ( KeepOuts() == null )
                return null;
            foreach ( EDMDKeepOut comp in KeepOuts() )
            {
                if ( comp.id == id )
                    return comp;
            }
            return null;
        }
        private EDMDKeepIn GetKeepInById( String id )
        {
            if ( KeepIns() == null )
                return null;
            foreach ( EDMDKeepIn comp in KeepIns() )
            {
                if ( comp.id == id )
                    return comp;
            }
            return null;
        }
        private EDMDInterStratumFeature GetInterStratumFeatureById( String id )
        {
            if ( InterStratumFeatures() == null )
                return null;
            foreach ( EDMDInterStratumFeature comp in InterStratumFeatures() )
            {
                if ( comp.id == id )
                    return comp;
            }
            return null;
        }
        private EDMDCurveSet2d GetDefiningShape( EDMDShapeElement shape )
        {
            if ( shape == null )
                return null;
            if ( CurveSet2ds() == null )
                return null;
            // Finds the curve set named by the shape's DefiningShape reference; a null shape or
            // absent CurveSet2ds gives null.
            foreach ( EDMDCurveSet2d curve in CurveSet2ds() )
            {
                if ( curve.id == shape.DefiningShape )
                    return curve;
            }
            return null;
        }
        public static EDMDCartesianPoint GetPointById( String id, EDMDCartesianPoint[] pts )
        {
            EDMDCartesianPoint retVal = null;

            // Static, so callers can search any point array and not only this data set's; on
            // repeated ids the earliest wins because the loop breaks at the first hit, and a null
            // array gives null.
            if ( pts != null )
            {
                foreach ( EDMDCartesianPoint pt in pts )
                {
                    if ( pt.id == id )
                    {
                        retVal = pt;
                        break;
                    }
                }
            }
            return retVal;
        }
        private EDMDCartesianPoint[] GetPoints( EDMDPolyLine pl )
        {
            EDMDCartesianPoint[] retVal = null;
            int counter = 0;

            if ( pl == null )
                return null;
            // Points come back in the polyline's own order. An id with no matching point is
            // skipped, so the result can be shorter than pl.Point and is null when none match;
            // each hit grows the array by one.
            foreach ( String id in pl.Point )
            {
                foreach ( EDMDCartesianPoint pt in CartesianPoints() )
                {
                    if ( pt.id == id )
                    {
                        ++counter;
                        global::System.Array.Resize( ref retVal, counter );
                        retVal[counter - 1] = pt;
                        break;
                    }
                }
            }
            return retVal;
        }
        private EDMDCartesianPoint[] GetPoints( EDMDAngleProperty arc )
        {
            // The result is a two-slot array, start point at index 0 and end point at 1, unless
            // arc or CartesianPoints() is null; a slot whose id is not found stays null.
            EDMDCartesianPoint[] pts = new EDMDCartesianPoint[2];

            if ( arc == null )
                return null;
            if ( CartesianPoints() == null )
                return null;
            foreach ( EDMDCartesianPoint pt in CartesianPoints() )
            {
                if ( pt.id == arc.StartPoint )
                    pts[0] = pt;
                if ( pt.id == arc.EndPoint )
                    pts[1] = pt;
                // Scanning stops once both ends are found; if StartPoint and EndPoint name the
                // same id, one point fills both slots.
                if ( pts[0] != null && pts[1] != null )
                    break;
            }
            return pts;
        }
        private EDMDCurveSet2d GetCurveSet( String id )
        {
            // Reads the CurveSet2d5 field directly rather than going through the CurveSet2ds()
            // accessor used by GetDefiningShape.
            if ( CurveSet2d5 == null )
                return null;
            foreach ( EDMDCurveSet2d curve in CurveSet2d5 )
            {
                if ( curve.id == id )
                    return curve;
            }
            return null;
        }
        private EDMDPolyLine GetPolyLine( String id )
        {
            if ( PolyLines() == null )
                return null;
            foreach ( EDMDPolyLine pl in PolyLines() )
            {
                if ( pl.id == id )
                    return pl;
            }
            return null;
        }
        private EDMDPolyLine GetPolyLine( EDMDCompositeCurve curve )
        {
            if ( curve == null || PolyLines() == null )
                return null;
            foreach ( EDMDPolyLine pl in PolyLines() )
            {
                // Returns the first polyline whose id the composite curve contains; GetArc and
                // GetCircle below follow the same pattern over Arc and CircleCentres().
                if ( curve.ContainsId( pl.id, true ) )
                    return pl;
            }
            return null;
        }
        private EDMDAngleProperty GetArc( EDMDCompositeCurve curve )
        {
            if ( curve == null || Arc == null )
                return null;
            foreach ( EDMDAngleProperty arc in Arc )
            {
                if ( curve.ContainsId( arc.id, true ) )
                    return arc;
            }
            return null;
        }
        private EDMDCircleCenter GetCircle( EDMDCompositeCurve curve )
        {
            if ( curve == null || CircleCentres() == null )
                return null;
            foreach ( EDMDCircleCenter circle in CircleCentres() )
            {
                if ( curve.ContainsId( circle.id, true ) )
                    return circle;
            }
            return null;
        }
        private EDMDCompositeCurve[] SplitCompositeCurve( EDMDCompositeCurve curve )
        {
            EDMDCompositeCurve[] retVal = null;
            EDMDCompositeCurve newCurve = null;

            // Each child curve id becomes its own single-member EDMDCompositeCurve, so a curve
            // listing three ids yields three entries in the same order; a null curve or child list
            // gives null.
            if ( curve != null && curve.Curve != null )
            {
                foreach ( String id in curve.Curve )
                {
                    newCurve = new EDMDCompositeCurve( "", id, "" );
                    EDMD.Common.AddItem( ref retVal, newCurve, "CCURVE", true );
                }
            }
            return retVal;
        }
        private EDMDCompositeCurve[] GetCompositeCurves( EDMDCurveSet2d cs )
        {
            EDMDCompositeCurve[] retVal = null;
            int counter = 0;
            bool foundIt = false;

            if ( cs == null )
                return null;
            if ( cs.DetailedGeometricModelElement == null )
                return null;
            // Each id is looked up in a fixed order: composite curves first, then polylines, arcs
            // and circle centres, stopping at the first kind that matches; ids found nowhere add
            // nothing. Example: ids C1 and P1, where C1 holds two child ids, give three entries,
            // two split from C1 and one wrapping P1.
            foreach ( String id in cs.DetailedGeometricModelElement )
            {
                foundIt = false;
                if ( CompositeCurves() != null )
                {
                    foreach ( EDMDCompositeCurve curve in CompositeCurves() )
                    {
                        if ( curve.id == id )
                        {
                            foundIt = true;
                            if ( retVal != null )
                            {
                                // counter tracks the filled length, so the split pieces are
                                // appended after the existing entries, starting at beginIndex.
                                int beginIndex = retVal.GetLength(0);
                                EDMDCompositeCurve[] splitCurve = SplitCompositeCurve( curve );
                                counter += splitCurve.GetLength(0);
                                global::System.Array.Resize( ref retVal, counter);
                                splitCurve.CopyTo( retVal, beginIndex );
                                break;
                            }
                            else
                            {
                                retVal = SplitCompositeCurve( curve );
                                counter += retVal.GetLength(0);
                                break;
                            }
                        }
                    }
                }
                if ( PolyLines() != null && !foundIt )
                {
                    foreach ( EDMDPolyLine curve in PolyLines() )
                    {
                        if ( curve.id == id )
                        {
                            foundIt = true;
                            ++counter;
                            global::System.Array.Resize( ref retVal, counter );
                            // Polylines, arcs and circle centres are each wrapped in a new
                            // EDMDCompositeCurve so callers receive one element type.
                            retVal[counter - 1] = new EDMDCompositeCurve( curve );
                            break;
                        }
                    }
                }
                if ( Arc != null && !foundIt )
                {
                    foreach ( EDMDAngleProperty curve in Arc )
                    {
                        if ( curve.id == id )
                        {
                            foundIt = true;
                            ++counter;
                            global::System.Array.Resize( ref retVal, counter );
                            retVal[counter - 1] = new EDMDCompositeCurve( curve );
                            break;
                        }
                    }
                }
                if ( CircleCentres() != null && !foundIt )
                {
                    foreach ( EDMDCircleCenter curve in CircleCentres() )
                    {
                        if ( curve.id == id )
                        {
                            foundIt = true;
                            ++counter;
                            global::System.Array.Resize( ref retVal, counter );
                            retVal[counter - 1] = new EDMDCompositeCurve( curve );
                            break;
                        }
                    }
                }
            }
            return retVal;
        }
        private EDMDCircleCenter GetCircleCentre( EDMDCurveSet2d cs )
        {
            if ( cs == null )
                return null;
            if ( CircleCentres() == null )
                return null;
            // Returns the first circle centre in the curve set's element order, not in
            // CircleCentres() order.
            foreach ( String id in cs.DetailedGeometricModelElement )
            {
                foreach ( EDMDCircleCenter cc in CircleCentres() )
                {
                    if ( cc.id == id )
                        return cc;
                }
            }
            return null;
        }
        private EDMDCircleCenter GetCircleCentreById( String id )
        {
            if ( CircleCentres() == null )
                return null;
            foreach ( EDMDCircleCenter cc in CircleCentres() )
            {
                if ( cc.id == id )
                    return cc;
            }
            return null;
        }
        public EDMDCircleCenter[] GetCircleCentres( EDMDCurveSet2d cs )
        {
            EDMDCircleCenter[] retVal = null;

            if ( cs == null )
                return null;
            if ( CircleCentres() == null )
                return null;
            // Collects every circle centre named in the curve set, in element order; null when
            // none match.
            foreach ( String id in cs.DetailedGeometricModelElement )
            {
                foreach ( EDMDCircleCenter cc in CircleCentres() )
                {
                    if ( cc.id == id )
                        EDMD.Common.AddItem( ref retVal, cc, "", false );
                }
            }
            return retVal;
        }
        private clsLineSegment[] PointArrayToUDTLineSegments( EDMDCartesianPoint[] points,
            clsExtrusion Extrusion, EDMDAngleProperty arc, double offsetX, double offsetY )
        {
            int arrayLength = 0;
            int counter = 0;
            clsLineSegment lastLineSegment = null;

            if ( points == null || Extrusion == null )
                return null;
            // counter is the point count and arrayLength the 1-based position of the current
            // point. The first point only opens a segment; each later point is passed the open
            // segment and then opens a new one unless it is the last. Example: for p1, p2, p3, p1
            // opens A; p2 is passed A and opens B since 2 < 3; p3 is passed B and, as 3 equals 3,
            // opens nothing.
            counter = points.Length;
            foreach ( EDMDCartesianPoint point in points )
            {
                ++arrayLength;
                if ( lastLineSegment == null )
                {
                    // first point is not joined with a previous line segment
                    lastLineSegment = point.ToLineSegment( Extrusion, null, arc, offsetX, offsetY, mUnits );
                }
                else
                {
                    point.ToLineSegment( Extrusion, lastLineSegment, arc, offsetX, offsetY, mUnits );
                    if ( arrayLength < counter )
                        lastLineSegment = point.ToLineSegment( Extrusion, null, arc, offsetX, offsetY, mUnits );
                    else
                        lastLineSegment = null;
                }
            }
            // The result is read from Extrusion.LineSegments rather than built in this method, so
            // it holds whatever the ToLineSegment calls left on the extrusion.
            return Extrusion.LineSegments;
        }
        private bool ContainsPoint(EDMDCartesianPoint point, global::System.Collections.ArrayList points)
        {
            if (points != null && point != null)
            {
                foreach (EDMDCartesianPoint testPoint in points)
                {
                    // Matching uses EDMDCartesianPoint's Equals; a null point or a null list gives
                    // false.
                    if (point.Equals(testPoint))
                        return true;
                }
            }
            return false;
        }
        private bool ContainsArc(EDMDAngleProperty arc, EDMDAngleProperty[] arcs)
        {
            if (arcs != null)
            {
                foreach (EDMDAngleProperty testArc in arcs)
                {
                    if (testArc.Equals(arc))
                        return true;
                }
            }
            return false;
        }
        private void AddPoints( EDMDCartesianPoint[] points, String prefix )
        {
            // ignoreArcs lives only for this call: an end arc returned by several points is added
            // to Arc once per call, while a later call starts with an empty list.
            EDMDAngleProperty[] ignoreArcs = null;
            if ( points != null )
            {
                foreach (EDMDCartesianPoint point in points)
                {
                    // Every point is added to CartesianPoint5 under the prefix plus POINT; circles
                    // are added for each point that has one, without the duplicate check used for
                    // arcs.
                    EDMD.Common.AddItem(ref CartesianPoint5, point, prefix + "POINT", true);
                    if (point.GetEndArc() != null && !ContainsArc(point.GetEndArc(), ignoreArcs))
                    {
                        EDMD.Common.AddItem(ref ignoreArcs, point.GetEndArc(), "", false);
                        EDMD.Common.AddItem(ref Arc, point.GetEndArc(), prefix + "ARC", true);
                    }
                    if (point.GetCircle() != null)
                        EDMD.Common.AddItem(ref CircleCentre5, point.GetCircle(), prefix + "CIRCLECENTER", true);
                }
            }
        }
        public bool HasAcceptItem()
        {
            // True as soon as any item carries a non-null Accept; a null item list or no such item
            // gives false.
            EDMDItem[] items = Items();
            if ( items != null )
            {
                foreach ( EDMDItem item in items )
                {
                    if ( item.Accept != null )
                        return true;
                }
            }
            return false;
        }
        private EDMDCartesianPoint[] PointArrayFromUDTLineSegments(clsLineSegment[] lineSegments, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, double xOffset, double yOffset, String prefix, bool zeroPoints)
        {
            EDMDCartesianPoint[] pts = null;
            EDMDAngleProperty arc = null;

            EDMDCartesianPoint[] newPts = null;
            EDMDCartesianPoint newPt = null;

            double changeX = 0;
            double changeY = 0;
            int nCount = 0;
            clsLineSegment segment = null;

            if (lineSegments == null)
                return null;
            for (int idx = 0; idx < lineSegments.Length; idx++)
            {
                segment = lineSegments[idx];
                ++nCount;
                if (segment != null)
                {
                    newPts = EDMDCartesianPoint.FromLineSegment(segment, units, angUnits);
                    if (pts == null)
                    {
                        EDMD.Common.AddToArray(newPts, ref pts);
                    }
                    else
                    {
                        for (int ptID = 0; ptID < newPts.Length; ptID++)
                        {
                            EDMDCartesianPoint aPt = newPts[ptID];
                            // A new point equal to the current last point or to the first point is
                            // dropped, so joined segments share their end points and a closed
                            // outline does not repeat its start. Example: segments A to B and B to
                            // C yield A, B, C, and a closing C to A adds nothing.
                            if (!aPt.Equals(pts[pts.Length - 1]) &&
                                !aPt.Equals(pts[0]))
                            {
                                global::System.Array.Resize(ref pts, pts.Length + 1);
                                pts[pts.Length - 1] = aPt;
                            }
                            else
                            {
                                // The dropped duplicate may still be referenced by its arcs, so
                                // their start and end are re-pointed at the kept point newPt; the
                                // first point is used when the duplicate equals it, otherwise the
                                // last.
                                arc = aPt.GetEndArc();
                                if (aPt.Equals(pts[0]))
                                    newPt = pts[0];
                                else
                                    newPt = pts[pts.Length - 1];
                                if (arc != null)
                                {
                                    if (aPt.Equals(arc.GetStartPoint()))
                                        arc.SetStartPoint(newPt);

                                    if (aPt.Equals(arc.GetEndPoint()))
                                        arc.SetEndPoint(newPt);
                                }
                                arc = aPt.GetStartArc();
                                if (arc != null)
                                {
                                    if (aPt.Equals(arc.GetStartPoint()))
                                        arc.SetStartPoint(newPt);
                                    if (aPt.Equals(arc.GetEndPoint()))
                                        arc.SetEndPoint(newPt);
                                }
                            }
                        }
                    }
                }
            }
            // Offsets arrive in metric and are converted to the output units before being added to
            // the coordinates, which are held as strings and parsed back each time.
            if ( xOffset != 0.0 || yOffset != 0.0 )
            {
                if ( pts != null )
                {
                    for ( int ptIdx = 0; ptIdx < pts.Length; ptIdx++ )
                    {
                        pts[ptIdx].X.Value = ( double.Parse(pts[ptIdx].X.Value) + EDMDBase.ConvertUnits(
                            xOffset, EDMDBase.UnitsEnum.Metric, units) ).ToString();
                        pts[ptIdx].Y.Value = ( double.Parse(pts[ptIdx].Y.Value) + EDMDBase.ConvertUnits(
                            yOffset, EDMDBase.UnitsEnum.Metric, units) ).ToString();
                    }
                }
            }
            // Whatever the sign, changeX is minus the first X. So first X = 5 gives -5 and first
            // X = -5 gives 5, moving the first point to the origin.
            if ( zeroPoints )
            {
                if ( pts != null )
                {
                    changeX = -double.Parse( pts[0].X.Value );
                    changeY = -double.Parse( pts[0].Y.Value );
                    // The points are shifted when either change is nonzero. A first point
                    // already at the origin leaves the whole list unshifted.
                    if ( changeX != 0.0 || changeY != 0.0 )
                    {
                        for ( int i = 0; i < pts.Length; i++ )
                        {
                            pts[i].X.Value = ( double.Parse( pts[i].X.Value ) + changeX ).ToString();
                            pts[i].Y.Value = ( double.Parse( pts[i].Y.Value ) + changeY ).ToString();
                        }
                    }
                }
            }
            // AddPoints registers the final coordinates, after offset and zeroing, under the given
            // prefix.
            AddPoints(pts, prefix);
            return pts;
        }
        private clsKeepout GetKeepoutFromPolyLine( EDMDPolyLine pLine, clsBaseComponent.ComponentType geoType, clsBaseComponent.ComponentType compType, String keepOutName )
        {
            clsKeepout retVal = new clsKeepout();
            clsExtrusion CompEx = null;
            EDMDCartesianPoint[] koPoints = null;

            // A clsKeepout is always returned; with a null polyline or no resolvable points it
            // keeps its default values and has no extrusion. Otherwise the outline becomes a flat
            // extrusion with zMin and zMax of 0.
            if ( pLine != null )
            {
                // get points from pline
                koPoints = GetPoints( pLine );
                if ( koPoints != null )
                {
                    retVal.Name = keepOutName;
                    retVal.Type = compType;
                    CompEx = retVal.Shape.AddExtrusion();
                    CompEx.Name = keepOutName;
                    CompEx.zMin = 0;
                    CompEx.zMax = 0;
                    CompEx.ExtrudeType = clsExtrusion.enmExtrudeType.enm_Extrude;
                    // The returned array is discarded, since it is CompEx.LineSegments itself.
                    PointArrayToUDTLineSegments( koPoints, CompEx, null, 0, 0 );
                }
            }
            return retVal;
        }
        private clsKeepout GetKeepoutFromCurves( EDMDCompositeCurve[] koCurves, clsBaseComponent.ComponentType geoType, clsBaseComponent.ComponentType compType, String keepOutName, bool setToZero )
        {
            clsKeepout retVal = new clsKeepout();
            clsExtrusion CompEx = null;
            double changeX = 0;
            double changeY = 0;

            if ( koCurves != null )
            {
                retVal.Name = keepOutName;
                retVal.Type = compType;
                CompEx = retVal.Shape.AddExtrusion();
                CompEx.Name = keepOutName;
                CompEx.zMin = 0;
                CompEx.zMax = 0;
                CompEx.ExtrudeType = clsExtrusion.enmExtrudeType.enm_Extrude;
                ShapeFromCompositeCurves( koCurves, CompEx );
                if ( setToZero && CompEx != null )
                {
                    // With setToZero, the first segment's start becomes the origin and the shift
                    // is stored as the shape position. Example: a first segment from (10, 5) to
                    // (20, 5) becomes (0, 0) to (10, 0) with Xpos 10 and Ypos 5; with no segments
                    // both positions are set to 0.
                    for ( int i = 0; i < CompEx.nLineSegments; i++ )
                    {
                        if ( i == 0 )
                        {
                            changeX = CompEx.LineSegments[i].x1;
                            changeY = CompEx.LineSegments[i].y1;
                        }
                        CompEx.LineSegments[i].x1 = CompEx.LineSegments[i].x1 - changeX;
                        CompEx.LineSegments[i].y1 = CompEx.LineSegments[i].y1 - changeY;
                        CompEx.LineSegments[i].x2 = CompEx.LineSegments[i].x2 - changeX;
                        CompEx.LineSegments[i].y2 = CompEx.LineSegments[i].y2 - changeY;
                    }
                    retVal.Shape.Xpos = changeX;
                    retVal.Shape.Ypos = changeY;
                }
            }
            return retVal;
        }
        private String GetItemDescription( clsBaseComponent.ComponentType geoType, String appendStr )
        {
            // A non-empty suffix is trimmed and joined with one space, so enm_Pad with suffix ' 12
            // ' gives 'PAD 12'; an empty suffix leaves just the label.
            if ( appendStr != "" )
                appendStr = " " + appendStr.Trim();
            switch ( geoType )
            {
                case clsBaseComponent.ComponentType.enm_Annotation:
                    return "ANNOTATION" + appendStr;
                case clsBaseComponent.ComponentType.enm_Board:
                    return "BOARD" + appendStr;
                case clsBaseComponent.ComponentType.enm_ComponentOutline:
                    return "PLACEMENT OUTLINE" + appendStr;
                case clsBaseComponent.ComponentType.enm_ComponentObstruct:
                    return "PLACEMENT OBSTRUCT" + appendStr;
                case clsBaseComponent.ComponentType.enm_ElectricComponent:
                    return "ELECTRIC COMPONENT" + appendStr;
                case clsBaseComponent.ComponentType.enm_FilledArea:
                    return "FILLED AREA" + appendStr;
                case clsBaseComponent.ComponentType.enm_HoleObstruct:
                    return "HOLE OBSTRUCT" + appendStr;
                case clsBaseComponent.ComponentType.enm_MechanicalComponent:
                    return "MECHANICAL COMPONENT" + appendStr;
                case clsBaseComponent.ComponentType.enm_Padstack:
                    return "Reusable Padstack" + appendStr;
                case clsBaseComponent.ComponentType.enm_OtherOutline:
                    return "OTHER OUTLINE" + appendStr;
                case clsBaseComponent.ComponentType.enm_Pad:
                    return "PAD" + appendStr;
                case clsBaseComponent.ComponentType.enm_Panel:
                    return "PANEL" + appendStr;
                case clsBaseComponent.ComponentType.enm_ComponentPin:
                    return "PIN" + appendStr;
                case clsBaseComponent.ComponentType.enm_PadstackInstance:
                    // This case returns the label without the suffix, unlike enm_Padstack above.
                    return "Reusable Padstack";
                case clsBaseComponent.ComponentType.enm_RouteOutline:
                    return "ROUTE OUTLINE" + appendStr;
                case clsBaseComponent.ComponentType.enm_RouteObstruct:
                    return "ROUTE OBSTRUCT" + appendStr;
                case clsBaseComponent.ComponentType.enm_SilkObstruct:
                    return "SILK OBSTRUCT" + appendStr;
                case clsBaseComponent.ComponentType.enm_TestPointObstruct:
                    return "TESTPOINT OBSTRUCT" + appendStr;
                case clsBaseComponent.ComponentType.enm_Trace:
                    return "TRACE" + appendStr;
                case clsBaseComponent.ComponentType.enm_TraceObstruct:
                    return "TRACE OBSTRUCT" + appendStr;
                case clsBaseComponent.ComponentType.enm_Unknown:
                    return "UNKNOWN" + appendStr;
                case clsBaseComponent.ComponentType.enm_ViaObstruct:
                    return "ROUTE OBSTRUCT" + appendStr;
                case clsBaseComponent.ComponentType.enm_PlacementGroupArea:
                    return "Placement Group Area" + appendStr;
                // Unlisted types return only the suffix, which begins with a space when non-empty,
                // or an empty string when it is empty.
                default:
                    return appendStr;
            }
        }
        #endregion
    }
}
