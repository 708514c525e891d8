/*
 * Models a two-dimensional point and converts between it and the line segments stored in an
 * extrusion. A point can know the arc that starts or ends at it and the circle centered on it;
 * SetId pushes a new id into those objects so their id strings stay in step. FromLineSegment
 * builds points, with any arc or circle attached, from a segment, and the two ToLineSegment
 * overloads go the other way. Segment coordinates are metric on both sides; the point's own
 * X.Unit, or the caller's units when that is null, sets the other side.
 */
using System;

namespace LORRELIO {
    
    
    /// <remarks/>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDCartesianPoint5))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDCartesianPoint6))]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, IncludeInSchema=false)]
    public class EDMDCartesianPoint : EDMDExtensibleObject {
        [EDMDElement("d2")]
        public EDMDLengthProperty X;
        
        [EDMDElement("d2")]
        public EDMDLengthProperty Y;

        private EDMDAngleProperty mStartArc;
        
        private EDMDAngleProperty mEndArc;
        
        private EDMDCircleCenter mCirc;
        
        public EDMDAngleProperty GetStartArc() {
            return this.mStartArc;
        }
        
        public EDMDAngleProperty GetEndArc() {
            return this.mEndArc;
        }
        
        public EDMDCircleCenter GetCircle() {
            return this.mCirc;
        }
        
        /// <summary>
        /// Updates the StartPoint, EndPoint or Center string of each linked object before storing
        /// the id, so serialized references match the new id.
        /// </summary>
        public new void SetId(string id) {
            if ((this.mStartArc != null)) {
                this.mStartArc.StartPoint = id;
            }
            if ((this.mEndArc != null)) {
                this.mEndArc.EndPoint = id;
            }
            if ((this.mCirc != null)) {
                this.mCirc.Center = id;
            }
            base.id = id;
        }
        
        public EDMDCartesianPoint() {
        }

        public void SetStartArc(EDMDAngleProperty arc) {
            this.mStartArc = arc;
        }
        
        public void SetEndArc(EDMDAngleProperty arc) {
            this.mEndArc = arc;
        }
        
        public void SetCircle(EDMDCircleCenter cir) {
            this.mCirc = cir;
        }
        
        /// <summary>
        /// Records arc as this point's end arc and cir as its circle, but neither object is told
        /// about this point, unlike the linking done by the arc and circle constructors.
        /// </summary>
        public EDMDCartesianPoint(double x, double y, EDMDAngleProperty arc, EDMDCircleCenter cir, EDMDBase.UnitsEnum units) {
            this.X = new EDMDLengthProperty(x, units);
            this.Y = new EDMDLengthProperty(y, units);
            this.mEndArc = arc;
            this.mCirc = cir;
        }
        
        public EDMDCartesianPoint(double x, double y, EDMDBase.UnitsEnum units) {
            this.X = new EDMDLengthProperty(x, units);
            this.Y = new EDMDLengthProperty(y, units);
        }
        
        /// <summary>
        /// False for a null argument or when any coordinate on either side is missing. The text is
        /// parsed with double.Parse, so unparseable text throws. Values are compared after rounding
        /// to EDMDMain.RoundAccuracy places: with 3 places, 1.0004 and 0.9996 both round to 1 and
        /// count as equal. Units are not compared.
        /// </summary>
        public bool Equals(EDMDCartesianPoint p) {
            if (p == null)
            {
                return false;
            }

            if (this.X == null || this.Y == null || p.X == null || p.Y == null)
            {
                return false;
            }

            double orX = double.Parse(X.Value);
            double orY = double.Parse(Y.Value);

            double coX = double.Parse(p.X.Value);
            double coY = double.Parse(p.Y.Value);


            return Math.Round(orX, EDMDMain.RoundAccuracy) == Math.Round(coX, EDMDMain.RoundAccuracy) && Math.Round(orY, EDMDMain.RoundAccuracy) == Math.Round(coY, EDMDMain.RoundAccuracy);
        }

        /// <summary>
        /// Turns this point into a ball segment centered here, with the circle's diameter, and
        /// appends it to ext. Returns null and adds nothing when cir is null.
        /// </summary>
        public cwUDTDEF.clsLineSegment ToLineSegment(cwUDTDEF.clsExtrusion ext, EDMDCircleCenter cir, double offsetx, double offsety, EDMDBase.UnitsEnum units)
        {
            double xResult = 0;
            double yResult = 0;

            EDMDBase.UnitsEnum xUnit = units;
            EDMDBase.UnitsEnum dUnit = units;

            if(cir == null)
            {
                return null;
            }

            // Y has no unit check of its own; both coordinates are converted with X's unit.
            if(X.Unit != null)
            {
                xUnit = EDMDBase.UnitsFromString(X.Unit);
            }

            if (cir.Diameter.Unit != null)
            {
                dUnit = EDMDBase.UnitsFromString(cir.Diameter.Unit);
            }

            _ = double.TryParse(X.Value, out xResult);
            _ = double.TryParse(Y.Value, out yResult);

            // Offsets are added before conversion, so they are taken in the point's units, not in
            // metric.
            xResult += offsetx;
            yResult += offsety;

            cwUDTDEF.clsLineSegment seg = ext.AddLineSegment(0);
            seg.segType = cwUDTDEF.clsLineSegment.enumsegType.senBall;
            seg.x1 = EDMDBase.ConvertUnits(xResult, xUnit, EDMDBase.UnitsEnum.Metric);
            seg.y1 = EDMDBase.ConvertUnits(yResult, xUnit, EDMDBase.UnitsEnum.Metric);

            seg.Diameter = EDMDBase.ConvertUnits(StringToDouble(cir.Diameter.Value), dUnit, EDMDBase.UnitsEnum.Metric);
            return seg;
        }

        /// <summary>
        /// Return array using split at top for cartesian points structure
        /// </summary>
        public static EDMDCartesianPoint[] FromLineSegment(cwUDTDEF.clsLineSegment seg, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angunits)
        {
            // Circles yield one point, the center; other segments yield a start and an end point.
            // Coordinates are converted from metric into units.
            EDMDCartesianPoint[] result = new EDMDCartesianPoint[1];

            result[0] = new EDMDCartesianPoint(EDMDBase.ConvertUnits(seg.x1, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertUnits(seg.y1, EDMDBase.UnitsEnum.Metric, units), units); //startpoint
            
            if(!seg.IsCircle) //endpoint
            {
                Array.Resize(ref result, 2);
                result[1] = new EDMDCartesianPoint(EDMDBase.ConvertUnits(seg.x2, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertUnits(seg.y2, EDMDBase.UnitsEnum.Metric, units), units);
            }

            // Circle segments are handled as balls whatever their segType. The circle or arc built
            // here is not returned, but its constructor links it to the points, so callers reach
            // it through GetCircle or GetStartArc on the returned points. Line segments get no
            // extra object.
            switch (seg.IsCircle ? cwUDTDEF.clsLineSegment.enumsegType.senBall : seg.segType)
            {
                case cwUDTDEF.clsLineSegment.enumsegType.senBall:
                    EDMDCircleCenter circle = new EDMDCircleCenter(result[0], EDMDBase.ConvertUnits(seg.Diameter, EDMDBase.UnitsEnum.Metric, units), units);
                    break;
                case cwUDTDEF.clsLineSegment.enumsegType.senArc:
                    // The segment's IncludeAngle is in degrees and is converted to angunits.
                    EDMDAngleProperty arc = new EDMDAngleProperty(result[0], result[1], EDMDBase.ConvertAngularUnits(seg.IncludeAngle, EDMDBase.AngularUnitsEnum.Degs, angunits), angunits);
                    break;
                default:
                    break;
            }
            return result;
        }

        /// <summary>
        /// Has two roles. With startSeg given, this point is the end of that segment: x2 and y2 are
        /// filled in and startSeg is returned, with no new segment added. With startSeg null, a new
        /// segment starting here is appended to ext, and arc decides its type.
        /// </summary>
        public cwUDTDEF.clsLineSegment ToLineSegment(cwUDTDEF.clsExtrusion ext, cwUDTDEF.clsLineSegment startSeg, EDMDAngleProperty arc, double offsetx, double offsety, EDMDBase.UnitsEnum units)
        {
            cwUDTDEF.clsLineSegment thisSeg = null;

            double xResult = 0;
            double yResult = 0;
            double angle = 0;

            EDMDBase.UnitsEnum xUnit = units;
            double xResultTmp = 0;

            // Empty text leaves the coordinate at 0, as does text that does not parse.
            if (this.X.Value != "")
            {
                _ = double.TryParse(this.X.Value, out xResultTmp);
                xResult = xResultTmp;
            }
            if (this.Y.Value != "")
            {
                xResultTmp = 0;

                _ = double.TryParse(this.Y.Value, out xResultTmp);
                yResult = xResultTmp;
            }
            
            xResult += offsetx;
            yResult += offsety;

            if (this.X.Unit != null)
            {
                xUnit = EDMDBase.UnitsFromString(this.X.Unit);
            }         

            
            if(startSeg ==  null)
            {
                thisSeg = ext.AddLineSegment(0);
            }
            else
            {
                startSeg.x2 = EDMDBase.ConvertUnits(xResult, xUnit, EDMDBase.UnitsEnum.Metric);
                startSeg.y2 = EDMDBase.ConvertUnits(yResult, xUnit, EDMDBase.UnitsEnum.Metric);
                return startSeg;
            }

            // The angle is turned into degrees. Below a full turn either way the segment is an
            // arc, e.g. 90 or -270. At 359.5 or more in size it is a full circle, stored as a ball
            // with diameter 0, e.g. 360.
            if (arc != null)
            {
                // When the arc has no IncludeAngle, the segment is still appended but is returned
                // with the type and coordinates that AddLineSegment gave it.
                if (arc.IncludeAngle != null)
                {
                    _ = double.TryParse(arc.IncludeAngle.Value, out angle);
                    angle = EDMDBase.ConvertAngularUnits(angle, EDMDBase.AngularUnitsFromString(arc.IncludeAngle.Unit), EDMDBase.AngularUnitsEnum.Degs);
                                        
                    if (angle > -359.5 && angle < 359.5)
                    {
                        thisSeg.segType = cwUDTDEF.clsLineSegment.enumsegType.senArc;
                        thisSeg.x1 = EDMDBase.ConvertUnits(xResult, xUnit, EDMDBase.UnitsEnum.Metric);
                        thisSeg.y1 = EDMDBase.ConvertUnits(yResult, xUnit, EDMDBase.UnitsEnum.Metric);
                        thisSeg.IncludeAngle = angle;
                    }
                    else if (angle >= 359.5 || angle <= -359.5)
                    {
                        thisSeg.segType = cwUDTDEF.clsLineSegment.enumsegType.senBall;
                        thisSeg.x1 = EDMDBase.ConvertUnits(xResult, xUnit, EDMDBase.UnitsEnum.Metric);
                        thisSeg.y1 = EDMDBase.ConvertUnits(yResult, xUnit, EDMDBase.UnitsEnum.Metric);
                        thisSeg.Diameter = 0;                        
                    }
                }
            }
            else
            {
                // With no arc the segment is a straight line starting here; its end is set by a
                // call that passes this segment as startSeg.
                thisSeg.segType = cwUDTDEF.clsLineSegment.enumsegType.senLine;
                thisSeg.x1 = EDMDBase.ConvertUnits(xResult, xUnit, EDMDBase.UnitsEnum.Metric);
                thisSeg.y1 = EDMDBase.ConvertUnits(yResult, xUnit, EDMDBase.UnitsEnum.Metric);
            }

            return thisSeg;
        }
    }
    
    /// <remarks/>
    [EDMDType("foundation", "EDMDCartesianPoint")]
    public class EDMDCartesianPoint5 : EDMDCartesianPoint {
        public EDMDCartesianPoint5() {
        }
    }
    
    /// <remarks/>
    [EDMDType("d2", "EDMDCartesianPoint")]
    public class EDMDCartesianPoint6 : EDMDCartesianPoint5 {
        public EDMDCartesianPoint6() {
        }
    }
}
