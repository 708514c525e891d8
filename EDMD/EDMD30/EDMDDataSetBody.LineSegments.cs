/*
 * Resolves id strings to objects in the data set's collections (keep-outs, keep-ins, inter-stratum
 * features, curve sets, polylines, points, arcs, circle centres), always by linear search with the
 * first match winning, and converts between EDMD point lists and cwUDTDEF extrusion line segments
 * in both directions. On the way in, GetPoints and GetCompositeCurves follow references from
 * polylines and curve sets, PointArrayToUDTLineSegments chains points into segments on an
 * extrusion, and GetKeepoutFromPolyLine and GetKeepoutFromCurves wrap the result in a flat
 * keepout. On the way out, the PointArrayFromUDTLineSegments methods flatten segments into one
 * point list, merge shared endpoints, shift coordinates and then register points, arcs and circles
 * through AddPoints into the CartesianPoint5, Arc and CircleCentre5 arrays. The Add methods append
 * keep-ins, keep-outs, strata and functional item shapes to the body's arrays, and the switch
 * helpers map component types to label strings.
 */
using System;
using System.Windows.Forms;
using System.Collections;
using System.Xml.Serialization;
using System.Xml.Schema;
using Xceed.Zip;
using Xceed.FileSystem;
using Assembly = System.Reflection.Assembly;
namespace EDMD30
{
    public partial class EDMDDataSetBody : EDMDBase
    {
        /// <summary>
        /// Scans KeepOuts() in order and returns the first keep-out whose id equals the given
        /// string; a null collection or no match gives null.
        /// </summary>
        private EDMDKeepOut GetKeepOutById(string id)
        {
            if (KeepOuts() == null)
                return null;
            foreach (EDMDKeepOut keepOut in KeepOuts())
            {
                if (keepOut.id == id)
                    return keepOut;
            }
            return null;
        }
        /// <summary>
        /// Same first-match scan as GetKeepOutById, over KeepIns(); a null collection or no match
        /// gives null.
        /// </summary>
        private EDMDKeepIn GetKeepInById(string id)
        {
            if (KeepIns() == null)
                return null;
            foreach (EDMDKeepIn keepIn in KeepIns())
            {
                if (keepIn.id == id)
                    return keepIn;
            }
            return null;
        }
        /// <summary>
        /// Same first-match scan over InterStratumFeatures(); a null collection or no match gives
        /// null.
        /// </summary>
        private EDMDInterStratumFeature GetInterStratumFeatureById(string id)
        {
            if (InterStratumFeatures() == null)
                return null;
            foreach (EDMDInterStratumFeature isf in InterStratumFeatures())
            {
                if (isf.id == id)
                    return isf;
            }
            return null;
        }
        /// <summary>
        /// Follows the shape's DefiningShape reference to the curve set whose id equals it; a null
        /// shape, a null collection or no match gives null.
        /// </summary>
        private EDMDCurveSet2d GetDefiningShape(EDMDShapeElement shape)
        {
            if (shape == null)
                return null;
            if (CurveSet2ds() == null)
                return null;
            foreach (EDMDCurveSet2d cs in CurveSet2ds())
            {
                if (cs.id == shape.DefiningShape)
                    return cs;
            }
            return null;
        }

	    /// <summary>
	    /// Static, so it works on any caller-supplied array rather than the body's own points; the
	    /// break makes the first point with a matching id win, and a null array or no match returns
	    /// null.
	    /// </summary>
	    public static EDMDCartesianPoint GetPointById(string id, EDMDCartesianPoint[] pts)
	    {
	        EDMDCartesianPoint retVal = null;
	        if (pts != null)
	        {
	            foreach (EDMDCartesianPoint cp in pts)
	            {
	                if (cp.id == id)
	                {
	                    retVal = cp;
	                    break;
	                }
	            }
	        }
	        return retVal;
	    }

	    /// <summary>
	    /// Resolves each id in pl.Point, in that order, to the first point in CartesianPoints()
	    /// with that id. Ids with no match are skipped, so the result can be shorter than pl.Point,
	    /// and it stays null if none match. For ids {"P1","PX","P2"} where only P1 and P2 exist,
	    /// the result is [P1, P2].
	    /// </summary>
	    private EDMDCartesianPoint[] GetPoints(EDMDPolyLine pl)
        {
            EDMDCartesianPoint[] eCp = null;
            int numPts = 0;
            if (pl == null)
                return null;
            foreach (string s in pl.Point)
            {
                foreach (EDMDCartesianPoint cp in CartesianPoints())
                {
                    if (cp.id == s)
                    {
                        // The array grows by one slot per found point, so numPts always equals its
                        // length and numPts - 1 is the newly added slot.
                        numPts++;
                        Array.Resize(ref eCp, numPts);
                        eCp[numPts - 1] = cp;
                        break;
                    }
                }
            }
            return eCp;
        }
        /// <summary>
        /// Always returns a two-slot array when both inputs are present: slot 0 holds the point
        /// matching StartPoint and slot 1 the point matching EndPoint. Either slot stays null when
        /// its id is not found, and one point fills both slots when the two ids are equal.
        /// </summary>
        private EDMDCartesianPoint[] GetPoints(EDMDAngleProperty a)
        {
            if (a == null)
                return null;
            if (CartesianPoints() == null)
                return null;
            EDMDCartesianPoint[] pt = new EDMDCartesianPoint[2];
            foreach (EDMDCartesianPoint cp in CartesianPoints())
            {
                if (cp.id == a.StartPoint)
                    pt[0] = cp;
                if (cp.id == a.EndPoint)
                    pt[1] = cp;
                // Stops scanning as soon as both ends are found; otherwise the whole point list is
                // walked.
                if (pt[0] != null && pt[1] != null)
                    break;
            }
            return pt;
        }
        /// <summary>
        /// Searches the CurveSet2d5 field directly, returning the first curve set with the given id
        /// or null.
        /// </summary>
        private EDMDCurveSet2d GetCurveSet(string id)
        {
            if (CurveSet2d5 == null)
                return null;
            foreach (EDMDCurveSet2d cs in CurveSet2d5)
            {
                if (cs.id == id)
                    return cs;
            }
            return null;
        }
        /// <summary>
        /// First-match scan of PolyLines() by id; null collection or no match gives null.
        /// </summary>
        private EDMDPolyLine GetPolyLine(string id)
        {
            if (PolyLines() == null)
                return null;
            foreach (EDMDPolyLine p in PolyLines())
            {
                if (p.id == id)
                    return p;
            }
            return null;
        }
        /// <summary>
        /// Returns the first polyline, in PolyLines() order rather than the curve's own order,
        /// whose id the curve reports through ContainsId with the flag set to true.
        /// </summary>
        private EDMDPolyLine GetPolyLine(EDMDCompositeCurve curve)
        {
            if (curve == null || PolyLines() == null) return null;
            foreach (EDMDPolyLine p in PolyLines())
            {
                if (curve.ContainsId(p.id, true))
                    return p;
            }
            return null;
        }
        /// <summary>
        /// Same pattern as the polyline overload, over the Arc field: the first arc whose id the
        /// curve contains wins.
        /// </summary>
        private EDMDAngleProperty GetArc(EDMDCompositeCurve curve)
        {
            if (curve == null || Arc == null) return null;
            foreach (EDMDAngleProperty p in Arc)
            {
                if (curve.ContainsId(p.id, true))
                    return p;
            }
            return null;
        }
        /// <summary>
        /// Same pattern over CircleCentres(): the first circle centre whose id the curve contains
        /// wins.
        /// </summary>
        private EDMDCircleCenter GetCircle(EDMDCompositeCurve curve)
        {
            if (curve == null || CircleCentres() == null) return null;
            foreach (EDMDCircleCenter c in CircleCentres())
            {
                if (curve.ContainsId(c.id, true))
                    return c;
            }
            return null;
        }
        /// <summary>
        /// Produces one new composite curve per id in curve.Curve, each built around that single id
        /// and appended through AddItem with the "CCURVE" prefix. For Curve = {"A","B"} the result
        /// holds two curves. A null curve or null Curve list returns null.
        /// </summary>
        private EDMDCompositeCurve[] SplitCompositeCurve(EDMDCompositeCurve curve)
        {
            EDMDCompositeCurve[] retVal = null;
            EDMDCompositeCurve cc = null;
            if (curve != null)
            {
                if (curve.Curve != null)
                {
                    foreach (string str in curve.Curve)
                    {
                        cc = new EDMDCompositeCurve("", str, "");
                        EDMD.Common.AddItem<EDMDCompositeCurve>(ref retVal, cc, "CCURVE", true);
                    }
                }
            }
            return retVal;
        }
        /// <summary>
        /// Turns each id in cs.DetailedGeometricModelElement into composite curves, trying
        /// composite curves first, then polylines, arcs and circle centres; bFound makes the first
        /// category with a match win, so a later category is never consulted for an id already
        /// found. Matched composite curves are expanded through SplitCompositeCurve, while
        /// polylines, arcs and circles are each wrapped as one new composite curve. Ids matching
        /// nothing add nothing.
        /// </summary>
        private EDMDCompositeCurve[] GetCompositeCurves(EDMDCurveSet2d cs)
        {
            EDMDCompositeCurve[] cComps = null;
            int numCurve = 0;
            bool bFound = false;
            if (cs == null) return null;
            if (cs.DetailedGeometricModelElement == null) return null;
            foreach (string str in cs.DetailedGeometricModelElement)
            {
                bFound = false;
                if (CompositeCurves() != null)
                {
                    foreach (EDMDCompositeCurve c in CompositeCurves())
                    {
                        if (c.id == str)
                        {
                            bFound = true;
                            // Example: elements {"CC1","PL1"} where CC1 lists two curves give
                            // three entries, the two split parts of CC1 followed by the wrapped
                            // PL1.
                            if (cComps != null)
                            {
                                // num is the length before this expansion and equals numCurve at
                                // this point, so it serves as the copy offset that places the
                                // split parts after the entries already collected.
                                int num=cComps.GetLength(0);

                                EDMDCompositeCurve[] cComps2=SplitCompositeCurve(c);


                                numCurve += cComps2.GetLength(0);
                                Array.Resize(ref cComps, numCurve);
                                cComps2.CopyTo(cComps, num);
                            }
                            else
                            {
                                cComps = SplitCompositeCurve(c);
                                numCurve += cComps.GetLength(0);
                            }

                            // Only the first composite curve with this id is expanded, even if
                            // several share it.
                            break;
                        }
                    }
                }
                if (PolyLines() != null && !bFound)
                {
                    foreach (EDMDPolyLine p in PolyLines())
                    {
                        if (p.id == str)
                        {
                            bFound = true;
                            // numCurve is kept equal to the array length so that numCurve - 1
                            // always addresses the slot just added.
                            numCurve++;
                            Array.Resize(ref cComps, numCurve);
                            cComps[numCurve - 1] = new EDMDCompositeCurve(p);
                            break;
                        }
                    }
                }
                if (Arc != null && !bFound)
                {
                    foreach (EDMDAngleProperty p in Arc)
                    {
                        if (p.id == str)
                        {
                            bFound = true;
                            numCurve++;
                            Array.Resize(ref cComps, numCurve);
                            cComps[numCurve - 1] = new EDMDCompositeCurve(p);
                            break;
                        }
                    }
                }
                if (CircleCentres() != null && !bFound)
                {
                    foreach (EDMDCircleCenter c in CircleCentres())
                    {
                        if (c.id == str)
                        {
                            bFound = true;
                            numCurve++;
                            Array.Resize(ref cComps, numCurve);
                            cComps[numCurve - 1] = new EDMDCompositeCurve(c);
                            break;
                        }
                    }
                }
            }
            return cComps;
        }
        /// <summary>
        /// Walks the curve set's element ids in order and returns the first circle centre matching
        /// any of them, so element order decides which centre wins when several are referenced.
        /// </summary>
        private EDMDCircleCenter GetCircleCentre(EDMDCurveSet2d cs)
        {
            if (cs == null)
                return null;
            if (CircleCentres() == null)
                return null;
            foreach (string str in cs.DetailedGeometricModelElement)
            {
                foreach (EDMDCircleCenter cc in CircleCentres())
                {
                    if (cc.id == str)
                    {
                        return cc;
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// First-match scan of CircleCentres() by id; null collection or no match gives null.
        /// </summary>
        private EDMDCircleCenter GetCircleCentreById(string id)
        {
            if (CircleCentres() == null)
                return null;
            foreach (EDMDCircleCenter cc in CircleCentres())
            {
                if (cc.id == id)
                {
                    return cc;
                }
            }
            return null;
        }
        /// <summary>
        /// Gets all the circle centres of a curveset2d object.
        /// </summary>
        /// <param name="cs"></param>
        /// <returns></returns>
        public EDMDCircleCenter[] GetCircleCentres(EDMDCurveSet2d cs)
        {
            // Results follow the order of the curve set's element ids, and the inner loop has no
            // break, so every centre whose id matches an element is passed to AddItem, not just
            // the first.
            EDMDCircleCenter[] retVal=null;
            if (cs == null)
                return null;
            if (CircleCentres() == null)
                return null;
            foreach (string str in cs.DetailedGeometricModelElement)
            {
                foreach (EDMDCircleCenter cc in CircleCentres())
                {
                    if (cc.id == str)
                    {
                        EDMD.Common.AddItem<EDMDCircleCenter>(ref retVal, cc, "", false);
                    }
                }
            }
            return retVal;
        }



        /// <summary>
        /// Chains consecutive points into line segments on the given extrusion. ToLineSegment with
        /// a null segment opens a segment at the point; with an existing segment it completes that
        /// segment at the point. Each interior point completes the previous segment and then opens
        /// the next, while the last point only completes. For P1, P2, P3 this yields P1-P2 and
        /// P2-P3; a single point leaves one opened segment. The same arc, offsets and mUnits are
        /// passed for every point.
        /// </summary>
        private cwUDTDEF.clsLineSegment[] PointArrayToUDTLineSegments(EDMDCartesianPoint[] points, cwUDTDEF.clsExtrusion Extrusion, EDMDAngleProperty arc, double offsetX, double offsetY)
        {
            int count=0;
            int numPts=0;
            cwUDTDEF.clsLineSegment ls= null;
            
            if (points == null || Extrusion == null)
                return null;
            numPts = points.Length;
            foreach (EDMDCartesianPoint pt in points)
            {
                count++;
                if (ls == null)
                {
                    
                    ls = pt.ToLineSegment(Extrusion, null, arc, offsetX, offsetY, mUnits);
                }
                else
                {
                    pt.ToLineSegment(Extrusion, ls, arc, offsetX, offsetY, mUnits);
                    // count is compared with the total so no new segment is opened after the last
                    // point; ls is reset to null instead.
                    if (count < numPts)
                    {
                        ls = pt.ToLineSegment(Extrusion, null, arc, offsetX, offsetY, mUnits);
                    }
                    else
                    {
                        ls = null;
                    }
                }
            }
            // The segments are not collected here; the result is read back from
            // Extrusion.LineSegments, so the caller only sees what ToLineSegment recorded on the
            // extrusion.
            return Extrusion.LineSegments;
        }
        /// <summary>
        /// Membership test using EDMDCartesianPoint.Equals; a null list or null point gives false.
        /// </summary>
        private bool ContainsPoint(EDMDCartesianPoint point, ArrayList points)
        {
            if (points != null && point != null)
            {
                foreach (EDMDCartesianPoint pt in points)
                {
                    if (point.Equals(pt))
                        return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Membership test using the arcs' own Equals; a null array gives false.
        /// </summary>
        private bool ContainsArc(EDMDAngleProperty arc, EDMDAngleProperty[] arcs)
        {
            if (arcs != null)
            {
                foreach (EDMDAngleProperty a in arcs)
                {
                    if (a.Equals(arc)) return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Registers each point in CartesianPoint5 under the prefix + "POINT" prefix, the point's
        /// end arc in Arc under prefix + "ARC", and any circle as a new EDMDCircleCenter6 in
        /// CircleCentre5 under prefix + "CIRCLECENTER". Only end arcs are registered, never start
        /// arcs.
        /// </summary>
        private void AddPoints(EDMDCartesianPoint[]points, string prefix)
        {
            // Local list of arcs already added during this call, so an arc that ends more than one
            // point reaches the Arc field only once per call; arcs added by earlier calls are not
            // checked.
            EDMDAngleProperty[] arcs=null;

            if (points != null)
            {
                foreach (EDMDCartesianPoint point in points)
                {
                    EDMD.Common.AddItem<EDMDCartesianPoint>(ref CartesianPoint5, point, prefix + "POINT", true);
                    if (point.GetEndArc() != null)
                    {
                        if (!ContainsArc(point.GetEndArc(), arcs))
                        {
                            EDMD.Common.AddItem<EDMDAngleProperty>(ref arcs, point.GetEndArc(), "", false);
                            EDMD.Common.AddItem<EDMDAngleProperty>(ref Arc, point.GetEndArc(), prefix + "ARC", true);
                        }
                    }
                    if (point.GetCircle() != null)
                    {
                        // The circle is copied into a new EDMDCircleCenter6 whose centre point is
                        // the current point, while the Center reference string, id, thickness,
                        // description and diameter come from the point's own circle.
                        EDMDCircleCenter6 circ = new EDMDCircleCenter6();
                        circ.Thickness = point.GetCircle().Thickness;
                        circ.Description = point.GetCircle().Description;
                        circ.setCenterPoint(point);
                        circ.Center = point.GetCircle().Center;
                        circ.id = point.GetCircle().id;
                        circ.Diameter = point.GetCircle().Diameter;
                        EDMD.Common.AddItem<EDMDCircleCenter>(ref CircleCentre5, circ, prefix + "CIRCLECENTER", true);
                    }
                }
            }
        }
        /// <summary>
        /// True as soon as any item from Items() has a non-null Accept; no items or a null array
        /// gives false.
        /// </summary>
        public bool HasAcceptItem()
        {
            EDMDItem[] items = Items();
            if (items != null)
            {
                foreach (EDMDItem item in items)
                {
                    if (item.Accept != null)
                        return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Flattens line segments into one ordered point list, shifts it and registers it. Points
        /// from the first non-null segment are taken as they are. Each later point that equals
        /// neither the current last point nor the first point is appended; one that equals either
        /// is dropped, because it is a shared endpoint or closes the outline. Only the first and
        /// last points are compared, never interior ones.
        /// </summary>
        private EDMDCartesianPoint[] PointArrayFromUDTLineSegments(cwUDTDEF.clsLineSegment[] lineSegments, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits,
            double xOffset, double yOffset, string prefix, bool zeroPoints)
        {
            EDMDCartesianPoint[] points=null;
            EDMDAngleProperty arc=null;
            EDMDCartesianPoint[] eC=null;
            EDMDCartesianPoint pt = null;
            double ifXOffset = 0;
            double ifYOffset = 0;
            int count = 0;
            cwUDTDEF.clsLineSegment udt=null;

            if (lineSegments == null) return null;
            for (int l = 0; l < lineSegments.Length; l++)
            {
                udt= lineSegments[l];
                count++;
                if (udt != null)
                {
                    eC = EDMDCartesianPoint.FromLineSegment(udt,units, angUnits);
                    if (points == null)
                    {
                        EDMD.Common.AddToArray<EDMDCartesianPoint>(eC, ref points);
                    }
                    else
                    {
                    
                        // Example: segments A-B, B-C, C-A give [A,B] from the first; B equals the
                        // last point and is dropped while C is appended; then C equals the last
                        // point and A equals the first, so both are dropped, leaving [A,B,C].
                        foreach (EDMDCartesianPoint p in eC )
                        {
                            if (!p.Equals(points[points.Length - 1]) && !p.Equals(points[0]))
                            {
                                Array.Resize<EDMDCartesianPoint>(ref points, points.Length + 1);
                                points[points.Length - 1] = p;
                            }
                            else
                            {                                
                                // A dropped duplicate may still be referenced by its arcs, so both
                                // its end arc and its start arc are repointed to the retained
                                // point (the first point if it matches that, otherwise the last)
                                // so that arcs and the point list share the same object.
                                arc = p.GetEndArc();
                                if (p.Equals(points[0]))
                                    pt = points[0];
                                else
                                    pt = points[points.Length - 1];
                                if (arc != null)
                                {
                                    if (p.Equals(arc.GetStartPoint()))
                                        arc.SetStartPoint(pt);
                                    if (p.Equals(arc.GetEndPoint()))
                                        arc.SetEndPoint(pt);
                                }
                                arc = p.GetStartArc();
                                if (arc != null)
                                {
                                    if (p.Equals(arc.GetStartPoint()))
                                        arc.SetStartPoint(pt);
                                    if (p.Equals(arc.GetEndPoint()))
                                        arc.SetEndPoint(pt);
                                }
                            }
                        }
                    }
                }
            }
            // The offsets are given in metric and converted to the target units before being
            // added. Coordinates are stored as strings, so each one is parsed with double.Parse
            // and written back with ToString, both using the current culture.
            if (xOffset != 0 || yOffset != 0)
            {
                if (points != null)
                {
                    for (int i = 0; i < points.Length; i++)
                    {
                        points[i].X.Value = (double.Parse(points[i].X.Value) + ConvertUnits(xOffset, UnitsEnum.Metric, units)).ToString();
                        points[i].Y.Value = (double.Parse(points[i].Y.Value) + ConvertUnits(yOffset, UnitsEnum.Metric, units)).ToString();
                    }
                }
            }
            // The shift below is applied when either offset taken from the first point is
            // non-zero. A first point at the origin leaves every point unchanged.
            if (zeroPoints)
            {
                if (points != null)
                {
                    // The shift is the negated first point: a first point at (5, -2) gives offsets
                    // (-5, 2), moving a point at (7, 1) to (2, 3). Because this runs after the
                    // offset step, the first point ends at the origin whatever xOffset and yOffset
                    // were.
                    ifXOffset = -double.Parse(points[0].X.Value);
                    ifYOffset = -double.Parse(points[0].Y.Value);
                    if (ifXOffset != 0 || ifYOffset != 0)
                    {
                        for (int i = 0; i < points.Length; i++)
                        {
                            points[i].X.Value = (double.Parse(points[i].X.Value) + ifXOffset).ToString();
                            points[i].Y.Value = (double.Parse(points[i].Y.Value) + ifYOffset).ToString();
                        }
                    }
                }
            }
            // Registration happens after both shifts, so the stored points and their arcs and
            // circles carry the final coordinates.
            AddPoints(points, prefix);
            return points;
        }
        /// <summary>
        /// Does the same flattening, merging, shifting and registration as
        /// PointArrayFromUDTLineSegments, but reads the segments from the extrusion and copies
        /// every point into an EDMDCartesianPoint6, giving each circle new Center and id strings
        /// numbered after the entries already in CartesianPoint5 and CircleCentre5.
        /// </summary>
        private EDMDCartesianPoint6[] PointArrayFromUDTLineSegments30(cwUDTDEF.clsExtrusion ext, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits,
            double xOffset, double yOffset, string prefix, bool zeroPoints)
        {
            EDMDCartesianPoint6[] points = null;
            EDMDAngleProperty arc = null;
            EDMDCartesianPoint6[] eC = null;
            EDMDCartesianPoint6 pt = null;

            double ifXOffset = 0;
            double ifYOffset = 0;

            cwUDTDEF.clsLineSegment[] lineSegments = ext.LineSegments;


            int count = 0;
            cwUDTDEF.clsLineSegment udt = null;

            if (lineSegments == null) return null;
            for (int l = 0; l < lineSegments.Length; l++)
            {
                udt = lineSegments[l];
                count++;
                if (udt != null)
                {
                    EDMDCartesianPoint[] ecCP = EDMDCartesianPoint.FromLineSegment(udt, units, angUnits);
                    // eC is resized to the current segment's point count and every slot is
                    // refilled below, so it holds only this segment's converted points.
                    Array.Resize(ref eC, ecCP.Length);
                    for (int cnt = 0; cnt < ecCP.Length; cnt++)
                    {
                        EDMDCartesianPoint6 xx = new EDMDCartesianPoint6();
                        xx.id = ecCP[cnt].id;
                        xx.Name = ecCP[cnt].Name;
                        if (ecCP[cnt].GetCircle() != null)
                        {
                            xx.SetCircle(ecCP[cnt].GetCircle());
                            // The circle's Center and its centre point id both take the next
                            // position in CartesianPoint5: with 12 points stored, they become
                            // prefix + "POINT13". Neither array grows inside this loop, so every
                            // circle of one segment gets the same numbers.
                            xx.GetCircle().Center = prefix + "POINT" + (CartesianPoint5.Length + 1).ToString();
                            xx.GetCircle().getCenterPoint().id = prefix + "POINT" + (CartesianPoint5.Length + 1).ToString();
                            // With no circle centres stored the id is prefix + "CIRCLECENTER1";
                            // with 4 stored it is prefix + "CIRCLECENTER5".
                            if (CircleCentre5 == null)                           
                                xx.GetCircle().id = prefix + "CIRCLECENTER1";
                            else                            
                                xx.GetCircle().id = prefix + "CIRCLECENTER" + (CircleCentre5.Length + 1).ToString();
                            xx.GetCircle().Description = ecCP[cnt].GetCircle().Description;
                            xx.GetCircle().Diameter = ecCP[cnt].GetCircle().Diameter;
                        }

                        xx.SetStartArc(ecCP[cnt].GetStartArc());
                        xx.SetEndArc(ecCP[cnt].GetEndArc());
                        xx.X = ecCP[cnt].X;
                        xx.Y = ecCP[cnt].Y;
                        eC[cnt] = xx;
                    }
                    // As in the other overload, the first segment's points are taken whole and
                    // later points go through the first/last duplicate check.
                    if (points == null)
                    {
                        EDMD.Common.AddToArray<EDMDCartesianPoint6>(eC, ref points);
                    }
                    else
                    {

                        foreach (EDMDCartesianPoint p in eC)
                        {
                            if (!p.Equals(points[points.Length - 1]) && !p.Equals(points[0]))
                            {
                                Array.Resize<EDMDCartesianPoint6>(ref points, points.Length + 1);
                                // A new EDMDCartesianPoint6 is built for every appended point,
                                // copying id, name, circle, arcs and coordinates from p.
                                points[points.Length - 1] = new EDMDCartesianPoint6();

                                points[points.Length - 1].id = p.id;
                                points[points.Length - 1].Name = p.Name;
                                if (p.GetCircle() != null)
                                {
                                    points[points.Length - 1].SetCircle(p.GetCircle());
                                    // points has already grown to include this point, so with 12
                                    // stored points and a list now 3 long the Center becomes
                                    // prefix + "POINT15".
                                    points[points.Length - 1].GetCircle().Center = prefix + "POINT" + (CartesianPoint5.Length + points.Length).ToString();
                                    // The circle number counts circles already in the list,
                                    // including this one, plus any stored centres: 2 stored
                                    // centres and 1 circle in the list give prefix +
                                    // "CIRCLECENTER3".
                                    if (CircleCentre5 == null)                                    
                                        points[points.Length - 1].GetCircle().id = prefix + "CIRCLECENTER" + Array.FindAll(points, q => q.GetCircle() != null).Length.ToString();
                                    else                                    
                                        points[points.Length - 1].GetCircle().id = prefix + "CIRCLECENTER" + (CircleCentre5.Length + Array.FindAll(points, q => q.GetCircle() != null).Length).ToString();
                                    points[points.Length - 1].GetCircle().Description = p.GetCircle().Description;
                                    points[points.Length - 1].GetCircle().Diameter = p.GetCircle().Diameter;
                                }

                                points[points.Length - 1].SetStartArc(p.GetStartArc());
                                points[points.Length - 1].SetEndArc(p.GetEndArc());
                                points[points.Length - 1].X = p.X;
                                points[points.Length - 1].Y = p.Y;

                            }
                            else
                            {
                                // A dropped duplicate's end and start arcs are repointed to the
                                // retained first or last point, as in the other overload.
                                arc = p.GetEndArc();
                                if (p.Equals(points[0]))
                                    pt = points[0];
                                else
                                    pt = points[points.Length - 1];
                                if (arc != null)
                                {
                                    if (p.Equals(arc.GetStartPoint()))
                                        arc.SetStartPoint(pt);
                                    if (p.Equals(arc.GetEndPoint()))
                                        arc.SetEndPoint(pt);
                                }
                                arc = p.GetStartArc();
                                if (arc != null)
                                {
                                    if (p.Equals(arc.GetStartPoint()))
                                        arc.SetStartPoint(pt);
                                    if (p.Equals(arc.GetEndPoint()))
                                        arc.SetEndPoint(pt);
                                }
                            }
                        }
                    }
                }
            }
            // Metric offsets are converted to the target units and added to the string
            // coordinates, parsed and written with the current culture.
            if (xOffset != 0 || yOffset != 0)
            {
                if (points != null)
                {
                    for (int i = 0; i < points.Length; i++)
                    {
                        points[i].X.Value = (double.Parse(points[i].X.Value) + ConvertUnits(xOffset, UnitsEnum.Metric, units)).ToString();
                        points[i].Y.Value = (double.Parse(points[i].Y.Value) + ConvertUnits(yOffset, UnitsEnum.Metric, units)).ToString();
                    }
                }
            }
            if (zeroPoints)
            {
                if (points != null)
                {
                    // Negating the first point moves it to the origin; the earlier offset step is
                    // cancelled for the same reason as in the other overload.
                    ifXOffset = -double.Parse(points[0].X.Value);
                    ifYOffset = -double.Parse(points[0].Y.Value);
                    if (ifXOffset != 0 || ifYOffset != 0)
                    {
                        for (int i = 0; i < points.Length; i++)
                        {
                            points[i].X.Value = (double.Parse(points[i].X.Value) + ifXOffset).ToString();
                            points[i].Y.Value = (double.Parse(points[i].Y.Value) + ifYOffset).ToString();
                        }
                    }
                }
            }
            // AddPoints registers the shifted EDMDCartesianPoint6 list together with the end arcs
            // and circles it carries.
            AddPoints(points, prefix);
            return points;
        }

        /// <summary>
        /// Builds a flat keepout from a polyline: the points resolved by GetPoints are chained into
        /// one Line extrusion with zMin and zMax both 0. A null polyline, or one whose point ids
        /// resolve to nothing, returns a keepout with no name, type or extrusion set.
        /// </summary>
        private cwUDTDEF.clsKeepout GetKeepoutFromPolyLine(EDMDPolyLine pLine, cwUDTDEF.clsBaseComponent.ComponentType geoType, cwUDTDEF.clsBaseComponent.ComponentType compType, string keepOutName)
        {
            cwUDTDEF.clsKeepout retVal=new cwUDTDEF.clsKeepout();
            
            cwUDTDEF.clsExtrusion ext=null;
            EDMDCartesianPoint[] points = null;

            if (pLine != null)
            {
                points = GetPoints(pLine);
                if (points != null)
                {
                    retVal.Name = keepOutName;

                    retVal.Type = compType;
                    ext = retVal.Shape.AddExtrusion();
                    ext.Name = keepOutName;
                    ext.zMin = 0;
                    ext.zMax = 0;
                    ext.ExtrudeType = cwUDTDEF.clsExtrusion.enmExtrudeType.Line;
                    PointArrayToUDTLineSegments(points, ext, null, 0.0, 0.0);
                }
            }
            return retVal;
        }

        /// <summary>
        /// Builds a flat keepout whose single Line extrusion, with zMin and zMax both 0, is filled
        /// by ShapeFromCompositeCurves. A null curve array returns a keepout with nothing set.
        /// </summary>
        private cwUDTDEF.clsKeepout GetKeepoutFromCurves(EDMDCompositeCurve[] koCurves, cwUDTDEF.clsBaseComponent.ComponentType geoType, 
            cwUDTDEF.clsBaseComponent.ComponentType compType, string keepOutName, Boolean setToZero)
        {
            cwUDTDEF.clsKeepout retVal = new cwUDTDEF.clsKeepout();
            cwUDTDEF.clsExtrusion ext = null;
            double tX = 0;
            double tY = 0;
            if (koCurves != null)
            {
                retVal.Name = keepOutName;

                retVal.Type = compType;
                ext = retVal.Shape.AddExtrusion();
                ext.Name = keepOutName;
                ext.zMin = 0;
                ext.zMax = 0;
                ext.ExtrudeType = cwUDTDEF.clsExtrusion.enmExtrudeType.Line;

                ShapeFromCompositeCurves(koCurves, ext);
                // When setToZero is set, every segment is translated so the first segment's start
                // lies at the origin, and that original start is stored in Shape.Xpos and
                // Shape.Ypos. Example: a first start of (3,4) moves a segment (5,4)-(5,8) to
                // (2,0)-(2,4) and sets Xpos 3, Ypos 4.
                if (setToZero && ext != null)
                {
                    for (int i = 0; i < ext.nLineSegments; i++)
                    {
                        // tX and tY are captured before the first segment is modified, so the same
                        // translation applies to every segment; with no segments, Xpos and Ypos
                        // are set to 0.
                        if (i == 0)
                        {
                            tX = ext.LineSegments[i].x1;
                            tY = ext.LineSegments[i].y1;
                        }
                        ext.LineSegments[i].x1 = ext.LineSegments[i].x1 - tX;
                        ext.LineSegments[i].y1 = ext.LineSegments[i].y1 - tY;

                        ext.LineSegments[i].x2 = ext.LineSegments[i].x2 - tX;
                        ext.LineSegments[i].y2 = ext.LineSegments[i].y2 - tY;
                    }
                    retVal.Shape.Xpos = tX;
                    retVal.Shape.Ypos = tY;
                }
            }
            return retVal;
        }



        /// <summary>
        /// Label text for a component type with an optional suffix. A non-empty suffix is trimmed
        /// and prefixed with one space, so Board with "  TOP " gives "BOARD TOP". Via_padstackdef
        /// ignores the suffix, and types not listed return only the spaced suffix, such as " TOP",
        /// or "" when the suffix is empty.
        /// </summary>
        private string GetItemDescription(cwUDTDEF.clsBaseComponent.ComponentType geoType, string appendStr)
        {
            if (appendStr != "")
                appendStr = " " + appendStr.Trim();
            switch (geoType)
            {
                case cwUDTDEF.clsBaseComponent.ComponentType.Annotation:
                    return "ANNOTATION" + appendStr;                    
                case cwUDTDEF.clsBaseComponent.ComponentType.Board:
                    return "BOARD" + appendStr;                    
                case cwUDTDEF.clsBaseComponent.ComponentType.ComponentPlacement:
                    return "PLACEMENT OUTLINE" + appendStr;                    
                case cwUDTDEF.clsBaseComponent.ComponentType.ComponentPlacementObs:
                    return "PLACEMENT OBSTRUCT" + appendStr;                    
                case cwUDTDEF.clsBaseComponent.ComponentType.ElectricComponent:
                    return "ELECTRIC COMPONENT" + appendStr;                    
                case cwUDTDEF.clsBaseComponent.ComponentType.FilledArea:
                    return "FILLED AREA" + appendStr;                    
                case cwUDTDEF.clsBaseComponent.ComponentType.HoleObstacle:
                    return "HOLE OBSTRUCT" + appendStr;                    
                case cwUDTDEF.clsBaseComponent.ComponentType.MechanicalComponent:
                    return "MECHANICAL COMPONENT" + appendStr;                    
                case cwUDTDEF.clsBaseComponent.ComponentType.pad_padstackDef:
                    return "Reusable Padstack" + appendStr;                    
                case cwUDTDEF.clsBaseComponent.ComponentType.OtherOutline:
                    return "OTHER OUTLINE" + appendStr;                    
                case cwUDTDEF.clsBaseComponent.ComponentType.Pad:
                    return "PAD" + appendStr;                    
                case cwUDTDEF.clsBaseComponent.ComponentType.Panel:
                    return "PANEL" + appendStr;                    
                case cwUDTDEF.clsBaseComponent.ComponentType.Pin:
                    return "PIN" + appendStr;
                case cwUDTDEF.clsBaseComponent.ComponentType.Via_padstackdef:
                    return "Reusable Padstack";
                case cwUDTDEF.clsBaseComponent.ComponentType.RouteOutline:
                    return "ROUTE OUTLINE" + appendStr;
                case cwUDTDEF.clsBaseComponent.ComponentType.RouteObstruct:
                    return "ROUTE OBSTRUCT" + appendStr;
                case cwUDTDEF.clsBaseComponent.ComponentType.SilkObstruct:
                    return "SILK OBSTRUCT" + appendStr;
                case cwUDTDEF.clsBaseComponent.ComponentType.TestpointObstacle:
                    return "TESTPOINT OBSTRUCT" + appendStr;
                case cwUDTDEF.clsBaseComponent.ComponentType.Trace:
                    return "TRACE" + appendStr;
                case cwUDTDEF.clsBaseComponent.ComponentType.TraceObstacle:
                    return "TRACE OBSTRUCT" + appendStr;
                case cwUDTDEF.clsBaseComponent.ComponentType.Unknown:
                    return "UNKNOWN" + appendStr;
                case cwUDTDEF.clsBaseComponent.ComponentType.Via_ObstacleViaKeepout:
                    return "ROUTE OBSTRUCT" + appendStr;
                default:
                    return appendStr == null ? "" : appendStr;
            }
        }

        /// <summary>
        /// Instance-type string for a component type, with no suffix. Several types share strings:
        /// ComponentPlacement gives "ROUTEOUTLINE", and ComponentPlacementObs, RouteObstruct and
        /// Via_ObstacleViaKeepout all give "ROUTE OBSTRUCT". Unlisted types give "".
        /// </summary>
        private string GetInstanceType(cwUDTDEF.clsBaseComponent.ComponentType geoType)
        {
            switch (geoType)
            {
                case cwUDTDEF.clsBaseComponent.ComponentType.Annotation:
                    return "ANNOTATION";                    
                case cwUDTDEF.clsBaseComponent.ComponentType.Board:
                    return "BOARDOUTLINE";                    
                case cwUDTDEF.clsBaseComponent.ComponentType.ComponentPlacement:
                    return "ROUTEOUTLINE";                    
                case cwUDTDEF.clsBaseComponent.ComponentType.ComponentPlacementObs:
                    return "ROUTE OBSTRUCT";                    
                case cwUDTDEF.clsBaseComponent.ComponentType.ElectricComponent:
                    return "ELECTRIC COMPONENT";                    
                case cwUDTDEF.clsBaseComponent.ComponentType.FilledArea:
                    return "FILLED AREA";                    
                case cwUDTDEF.clsBaseComponent.ComponentType.HoleObstacle:
                    return "HOLE OBSTRUCT";                    
                case cwUDTDEF.clsBaseComponent.ComponentType.MechanicalComponent:
                    return "MECHANICAL COMPONENT";                    
                case cwUDTDEF.clsBaseComponent.ComponentType.pad_padstackDef:
                    return "Reusable Padstack";                    
                case cwUDTDEF.clsBaseComponent.ComponentType.OtherOutline:
                    return "OTHER OUTLINE";                    
                case cwUDTDEF.clsBaseComponent.ComponentType.Pad:
                    return "PAD";                    
                case cwUDTDEF.clsBaseComponent.ComponentType.Panel:
                    return "PANEL";                    
                case cwUDTDEF.clsBaseComponent.ComponentType.Pin:
                    return "PIN";                
                case cwUDTDEF.clsBaseComponent.ComponentType.Via_padstackdef:
                    return "Reusable Padstack";
                case cwUDTDEF.clsBaseComponent.ComponentType.RouteOutline:
                    return "ROUTE OUTLINE";
                case cwUDTDEF.clsBaseComponent.ComponentType.RouteObstruct:
                    return "ROUTE OBSTRUCT";
                case cwUDTDEF.clsBaseComponent.ComponentType.SilkObstruct:
                    return "SILK OBSTRUCT";
                case cwUDTDEF.clsBaseComponent.ComponentType.TestpointObstacle:
                    return "TESTPOINT OBSTRUCT";
                case cwUDTDEF.clsBaseComponent.ComponentType.Trace:
                    return "TRACE";
                case cwUDTDEF.clsBaseComponent.ComponentType.TraceObstacle:
                    return "TRACE OBSTRUCT";
                case cwUDTDEF.clsBaseComponent.ComponentType.Unknown:
                    return "UNKNOWN";                    
                case cwUDTDEF.clsBaseComponent.ComponentType.Via_ObstacleViaKeepout:
                    return "ROUTE OBSTRUCT";                    
                default:
                    return "";        
            }
        
        }
        /// <summary>
        /// Purpose string for keep-ins and keep-outs; only the nine types listed have one, and
        /// every other type gives "".
        /// </summary>
        private string GetPurpose(cwUDTDEF.clsBaseComponent.ComponentType geoType)
        {
            switch(geoType)
            {
                case cwUDTDEF.clsBaseComponent.ComponentType.ComponentPlacement:
                    return "ComponentPlacement";                    
                case cwUDTDEF.clsBaseComponent.ComponentType.ComponentPlacementObs:
                    return "ComponentPlacement";                    
                case cwUDTDEF.clsBaseComponent.ComponentType.Via_ObstacleViaKeepout:
                    return "Via";
                case cwUDTDEF.clsBaseComponent.ComponentType.TraceObstacle:
                    return "Trace";
                case cwUDTDEF.clsBaseComponent.ComponentType.RouteOutline:
                    return "Route";
                case cwUDTDEF.clsBaseComponent.ComponentType.RouteObstruct:
                    return "Route";
                case cwUDTDEF.clsBaseComponent.ComponentType.SilkObstruct:
                    return "Silk";
                case cwUDTDEF.clsBaseComponent.ComponentType.TestpointObstacle:
                    return "TestPoint";
                case cwUDTDEF.clsBaseComponent.ComponentType.HoleObstacle:
                    return "Pad";
                default:
                    return "";
            }
        }

        /// <summary>
        /// Creates a keep-in from the geometry's name, the purpose derived from its type and the
        /// shape id, and appends it to KeepIn5 with the "KEEPIN" prefix. kp.id is read after
        /// AddItem, so the caller gets whatever id the keep-in holds once it has been added.
        /// </summary>
        private string AddKeepIn(cwUDTDEF.clsBaseComponent geometry, string shapeId)
		{
			EDMDKeepIn kp = new EDMDKeepIn("KEEPIN", geometry.Name, GetPurpose(geometry.Type), shapeId);
			EDMD.Common.AddItem<EDMDKeepIn>(ref KeepIn5, kp, "KEEPIN", true);
			return kp.id;
		}
        /// <summary>
        /// Picks the board stratum for an extrusion and makes sure it lists the shape. With no
        /// strata yet, a new "BOARDSTM" stratum is created from shapeId and returned at once.
        /// Otherwise it looks for a stratum matching both z bounds, then one matching the lower
        /// bound, and only then creates a new one.
        /// </summary>
        private EDMDStratum AddBoard(cwUDTDEF.clsExtrusion ext, string shapeId)
        {
            EDMDStratum stm = null;
            bool shapeFound = false;

            if (Stratums() == null)
            {
                stm = new EDMDStratum("BOARDSTM", shapeId, "DesignLayerStratum", "PrimarySurface");
                EDMD.Common.AddItem<EDMDStratum>(ref Stratum5, stm, "BOARDSTM", true);
            }
            else
            {
                stm = GetStratumByBounds(ext.zMin, ext.zMax);
                if (stm == null)
                {
                    stm = GetStratumByLowerBound(ext.zMin);
                }
                if (stm == null)
                {
                    stm = new EDMDStratum("BOARDSTM", shapeId, "DesignLayerStratum", "PrimarySurface");
                    EDMD.Common.AddItem<EDMDStratum>(ref Stratum5, stm, "BOARDSTM", true);
                }
                // Appends shapeId to the chosen stratum's ShapeElement unless it is already there:
                // {"S1"} with "S2" becomes {"S1","S2"}, while "S1" leaves it unchanged.
                for (int i = 0; i < stm.ShapeElement.GetLength(0); i++)
                {
                    if (stm.ShapeElement[i] == shapeId)
                    {
                        shapeFound = true;
                        break;
                    }
                }
                if (!shapeFound)
                {
                    Array.Resize(ref stm.ShapeElement, stm.ShapeElement.GetLength(0) + 1);
                    stm.ShapeElement[stm.ShapeElement.GetLength(0) - 1] = shapeId;
                }
            }
            return stm;
        }
        /// <summary>
        /// Mirrors AddKeepIn: builds a keep-out from the geometry's name, purpose and shape id,
        /// appends it to KeepOut5 with the "KEEPOUT" prefix, and returns the id it holds after the
        /// add.
        /// </summary>
        private string AddKeepOut(cwUDTDEF.clsBaseComponent geometry, string shapeId)
        {
            EDMDKeepOut ko = new EDMDKeepOut("KEEPOUT", geometry.Name, GetPurpose(geometry.Type), shapeId);
            EDMD.Common.AddItem<EDMDKeepOut>(ref KeepOut5, ko, "KEEPOUT", true);
            return ko.id;
        }
        /// <summary>
        /// Registers the shape as a placement group area in FunctionalItemShape5. The id is
        /// "PlacementGroupArea_" plus the geometry name, so two geometries with the same name get
        /// the same id. It is added with an empty prefix and the flag false, and the method always
        /// returns true.
        /// </summary>
        private Boolean AddPlacementGroupArea(cwUDTDEF.clsBaseComponent geometry, string shapeId)
        {
            EDMDFunctionalItemShape9 fIS = new EDMDFunctionalItemShape9();
            fIS.Name = geometry.Name;
            fIS.id = "PlacementGroupArea_" + geometry.Name;
            fIS.FunctionalItemShapeType = "PlacementGroupArea";
            fIS.ShapeElement = shapeId;

            EDMD.Common.AddItem<EDMDFunctionalItemShape>(ref FunctionalItemShape5, fIS, "", false);

            return true;
        }
    }


}
