/*
 * Represents 2D points whose X and Y are length properties, and converts them to and from the
 * metric line segments of the cwUDTDEF extrusion model. A point keeps back links to the arc it
 * starts, the arc it ends and the circle it centres. Those objects set the links through their
 * constructors and setters, and SetId pushes a new id into each of them so the id text they
 * serialize stays in step. The same file defines the angle and length value types, which hold
 * numbers as text with an optional unit string, along with the namespace-specific subclasses that
 * give the XML type names.
 */
using System;
using System.Xml.Serialization;
using cwUDTDEF;
namespace EDMD
{
    [XmlInclude(typeof(EDMDCartesianPoint5))]
    [XmlInclude(typeof(EDMDCartesianPoint6))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDCartesianPoint : EDMDExtensibleObject
    {
        [EDMDElement("d2")]
        public EDMDLengthProperty X;

        [EDMDElement("d2")]
        public EDMDLengthProperty Y;

        /// <summary>
        /// Back links set by the arc and circle objects; SetId walks them so their id strings
        /// follow this point's id.
        /// </summary>
        EDMDAngleProperty mStartArc;

        EDMDAngleProperty mEndArc;

        EDMDCircleCenter mCirc;

        public EDMDAngleProperty GetStartArc()
        {
            return mStartArc;
        }
        public EDMDAngleProperty GetEndArc()
        {
            return mEndArc;
        }
        public EDMDCircleCenter GetCircle()
        {
            return mCirc;
        }
        /// <summary>
        /// Updates the linked objects before setting its own id. For example, SetId("P7") on a
        /// point that starts an arc makes that arc's StartPoint read P7 through the link, and also
        /// stores P7 as the arc's fallback text.
        /// </summary>
        public void SetId(string id)
        {
            if (this.mStartArc != null)
                this.mStartArc.StartPoint = id;
            if (this.mEndArc != null)
                this.mEndArc.EndPoint = id;
            if (this.mCirc != null)
                this.mCirc.Center = id;
            this.id = id;
        }
        public EDMDCartesianPoint()
        {
        }

        public void SetStartArc(EDMDAngleProperty arc)
        {
            this.mStartArc = arc;
        }

        public void SetEndArc(EDMDAngleProperty arc)
        {
            this.mEndArc = arc;
        }

        public void SetCircle(EDMDCircleCenter cir)
        {
            this.mCirc = cir;
        }

        /// <summary>
        /// Stores arc as the arc this point ends and cir as the circle it centres, but neither is
        /// linked back to this point. Their EndPoint and Center text therefore do not follow this
        /// point's id.
        /// </summary>
        public EDMDCartesianPoint(double x, double y, EDMDAngleProperty arc,
        EDMDCircleCenter cir, EDMDBase.UnitsEnum units)
        {
            this.X = new EDMDLengthProperty(x, units);
            this.Y = new EDMDLengthProperty(y, units);
            this.mEndArc = arc;
            this.mCirc = cir;
        }
        public EDMDCartesianPoint(double x, double y, EDMDBase.UnitsEnum units)
        {
            this.X = new EDMDLengthProperty(x, units);
            this.Y = new EDMDLengthProperty(y, units);
        }

        /// <summary>
        /// Compares coordinates after rounding both to EDMDMain.RoundAccuracy decimals, ignoring
        /// units; if that is 3, then 1.0004 and 1.0001 both round to 1.000 and match. Returns false
        /// for a null point or a missing coordinate, while double.Parse throws on a Value that is
        /// not numeric text.
        /// </summary>
        public bool Equals(EDMDCartesianPoint p)
        {
            double myX = 0;
            double myY = 0;
            double otX = 0;
            double otY = 0;
            if (p == null)
                return false;
            if (this.X == null || this.Y == null ||
                p.X == null || p.Y == null)
                return false;
            myX = double.Parse(X.Value);
            myY = double.Parse(Y.Value);
            otX = double.Parse(p.X.Value);
            otY = double.Parse(p.Y.Value);
            return (System.Math.Round(myX, EDMDMain.RoundAccuracy) ==
                   System.Math.Round(otX, EDMDMain.RoundAccuracy) &&
                    System.Math.Round(myY, EDMDMain.RoundAccuracy) ==
                    System.Math.Round(otY, EDMDMain.RoundAccuracy));
        }

        /// <summary>
        /// Emits a circle segment centred on this point, adding the offsets before the metric
        /// conversion, so the offsets are in the file's units. Both coordinates use the X unit
        /// string when present, and the diameter uses its own unit, each falling back to the
        /// caller's units. Returns null without adding a segment when no circle is given.
        /// </summary>
        public clsLineSegment ToLineSegment(clsExtrusion ext, EDMDCircleCenter cir,
                            double offsetx, double offsety, EDMDBase.UnitsEnum units)
        {
            double x = 0;
            double y = 0;
            EDMDBase.UnitsEnum xUnits = units;
            EDMDBase.UnitsEnum cirUnits = units;
            if (cir == null)
                return null;
            if (this.X.Unit != null)
                xUnits = EDMDBase.UnitsFromString(this.X.Unit);
            if (cir.Diameter.Unit != null)
                cirUnits = EDMDBase.UnitsFromString(cir.Diameter.Unit);
            // TryParse leaves a coordinate at 0 when its text does not parse, so the centre then
            // sits at the offset.
            double.TryParse(this.X.Value, out x);
            double.TryParse(this.Y.Value, out y);
            x += offsetx;
            y += offsety;
            clsLineSegment seg = ext.AddLineSegment(0);
            seg.segType = clsLineSegment.enumsegType.SEG_CIRCLE;
            seg.x1 = EDMDBase.ConvertUnits(x, xUnits, EDMDBase.UnitsEnum.Metric);
            seg.y1 = EDMDBase.ConvertUnits(y, xUnits, EDMDBase.UnitsEnum.Metric);
            seg.Diameter = EDMDBase.ConvertUnits(StringToDouble(cir.Diameter.Value), cirUnits, EDMDBase.UnitsEnum.Metric);
            return seg;
        }

        /// <summary>
        /// Turns a metric segment into one point for circles, or two points for lines and arcs, in
        /// the requested units. The circle or arc built in the switch is not returned; its
        /// constructor links it onto the points, so callers reach it through GetCircle, GetStartArc
        /// or GetEndArc.
        /// </summary>
        public static EDMDCartesianPoint[] FromLineSegment(clsLineSegment seg,
                                                           EDMDBase.UnitsEnum units,
                                                           EDMDBase.AngularUnitsEnum angunits)
        {
            EDMDCartesianPoint[] pts = new EDMDCartesianPoint[1];
            pts[0] = new EDMDCartesianPoint(EDMDBase.ConvertUnits(seg.x1, EDMDBase.UnitsEnum.Metric, units),
                                            EDMDBase.ConvertUnits(seg.y1, EDMDBase.UnitsEnum.Metric, units), units);
            if (!seg.IsCircle)
            {
                System.Array.Resize(ref pts, 2);
                pts[1] = new EDMDCartesianPoint(EDMDBase.ConvertUnits(seg.x2, EDMDBase.UnitsEnum.Metric, units),
                                                EDMDBase.ConvertUnits(seg.y2, EDMDBase.UnitsEnum.Metric, units), units);
            }

            // IsCircle takes precedence over segType, so a circle-flagged segment takes the circle
            // branch, which matches the single point allocated above.
            switch (seg.IsCircle ? clsLineSegment.enumsegType.SEG_CIRCLE : seg.segType)
            {
                case clsLineSegment.enumsegType.SEG_LINE:
                    break;
                case clsLineSegment.enumsegType.SEG_CIRCLE:
                    EDMDCircleCenter cirLine = new EDMDCircleCenter(pts[0],
                                                                    EDMDBase.ConvertUnits(seg.Diameter,
                                                                                          EDMDBase.UnitsEnum.Metric,
                                                                                          units),
                                                                    units);
                    break;
                case clsLineSegment.enumsegType.SEG_ANGLE:
                    // The segment's angle is taken as degrees and converted to angunits before it
                    // is stored on the arc.
                    EDMDAngleProperty arc = new EDMDAngleProperty(pts[0], pts[1],
                                                                  EDMDBase.ConvertAngularUnits(seg.IncludeAngle,
                                                                  EDMDBase.AngularUnitsEnum.Degs,
                                                                  angunits), angunits);
                    break;
            }
            return pts;
        }

        /// <summary>
        /// Builds segments while walking a curve's points. When startSeg is given, this point
        /// becomes that segment's end and no new segment is added. Otherwise a new segment starts
        /// here, as an arc or circle when arc is given, else as a line. The offsets are added
        /// before the metric conversion.
        /// </summary>
        public clsLineSegment ToLineSegment(clsExtrusion ext, clsLineSegment startSeg,
                            EDMDAngleProperty arc, double offsetx, double offsety, EDMDBase.UnitsEnum units)
        {
            clsLineSegment seg = null;
            double x = 0;
            double y = 0;
            double angle = 0;
            EDMDBase.UnitsEnum xUnits = units;
            // An empty Value leaves the coordinate at 0, but a null or non-numeric Value makes
            // double.Parse throw.
            if (this.X.Value != "") x = double.Parse(this.X.Value);
            if (this.Y.Value != "") y = double.Parse(this.Y.Value);
            x += offsetx;
            y += offsety;
            if (this.X.Unit != null)
                xUnits = EDMDBase.UnitsFromString(this.X.Unit);

            if (startSeg == null)
                seg = ext.AddLineSegment(0);
            else
            {
                startSeg.x2 = EDMDBase.ConvertUnits(x, xUnits, EDMDBase.UnitsEnum.Metric);
                startSeg.y2 = EDMDBase.ConvertUnits(y, xUnits, EDMDBase.UnitsEnum.Metric);
                return startSeg;
            }
            // If arc is given but has no IncludeAngle, the new segment is returned with only what
            // AddLineSegment set.
            if (arc != null)
            {
                if (arc.IncludeAngle != null)
                {
                    double.TryParse(arc.IncludeAngle.Value, out angle);
                    // The unit string is read before converting, so the angle is compared in
                    // degrees whatever unit the file used.
                    angle = EDMDBase.ConvertAngularUnits(angle, EDMDBase.AngularUnitsFromString(arc.IncludeAngle.Unit), EDMDBase.AngularUnitsEnum.Degs);
                    // Angles within half a degree of a full turn become circles. For example, 90
                    // gives an arc segment with IncludeAngle 90, while 359.7 or -360 give a circle
                    // segment whose Diameter is set to 0.
                    if (angle > -359.5 && angle < 359.5)
                    {
                        seg.segType = clsLineSegment.enumsegType.SEG_ANGLE;
                        seg.x1 = EDMDBase.ConvertUnits(x, xUnits, EDMDBase.UnitsEnum.Metric);
                        seg.y1 = EDMDBase.ConvertUnits(y, xUnits, EDMDBase.UnitsEnum.Metric);
                        seg.IncludeAngle = angle;
                    }
                    else if (angle >= 359.5 || angle <= -359.5)
                    {
                        seg.segType = clsLineSegment.enumsegType.SEG_CIRCLE;
                        seg.x1 = EDMDBase.ConvertUnits(x, xUnits, EDMDBase.UnitsEnum.Metric);
                        seg.y1 = EDMDBase.ConvertUnits(y, xUnits, EDMDBase.UnitsEnum.Metric);
                        seg.Diameter = 0;
                    }
                }
            }
            else
            {
                seg.segType = clsLineSegment.enumsegType.SEG_LINE;
                seg.x1 = EDMDBase.ConvertUnits(x, xUnits, EDMDBase.UnitsEnum.Metric);
                seg.y1 = EDMDBase.ConvertUnits(y, xUnits, EDMDBase.UnitsEnum.Metric);
            }
            return seg;
        }
    }
    /// <summary>
    /// EDMDCartesianPoint6 derives from this class, so a d2 point is also a foundation point.
    /// </summary>
    [EDMDType("foundation", "EDMDCartesianPoint")]
    public class EDMDCartesianPoint5 : EDMDCartesianPoint
    {
        public EDMDCartesianPoint5() : base() { }
    }
    [EDMDType("d2", "EDMDCartesianPoint")]
    public class EDMDCartesianPoint6 : EDMDCartesianPoint5
    {
        public EDMDCartesianPoint6() : base() { }
    }
    /// <summary>
    /// Holds an angle as text together with the unit string produced by AngularUnitsToString.
    /// </summary>
    [EDMDType("d2", "EDMDArcProperty")]
    public class EDMDArcProperty : EDMDExtensibleObject
    {
        [EDMDElement("prop")]
        public string Value;

        [EDMDElement("prop")]
        public string Unit;

        public EDMDArcProperty()
        {
        }
        public EDMDArcProperty(double value, EDMDBase.AngularUnitsEnum units)
        {
            this.Value = value.ToString();
            this.Unit = EDMDBase.AngularUnitsToString(units);
        }
    }
    [XmlInclude(typeof(EDMDLengthProperty5))]
    [XmlInclude(typeof(EDMDLengthProperty10))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDLengthProperty : EDMDObject
    {
        [EDMDElement("prop")]
        public string Value;

        [EDMDElement("prop")]
        public string Unit;

        public EDMDLengthProperty()
        {
        }
        /// <summary>
        /// Only version 3.0 writes a unit; other versions omit it, leaving readers to fall back to
        /// the caller's default units.
        /// </summary>
        public EDMDLengthProperty(double value, EDMDBase.UnitsEnum units)
        {
            this.Value = value.ToString();
            if (EDMDMain.Version == Namespaces.EDMDSchemaVersion.v30)
                this.Unit = EDMDBase.UnitsToSmallString(units);
            else
                this.Unit = null;
        }
        /// <summary>
        /// Writes no unit whatever the schema version, so ToLineSegment falls back to the caller's
        /// units for this value.
        /// </summary>
        public EDMDLengthProperty(double value)
        {
            this.Value = value.ToString();
            this.Unit = null;
        }
    }
    [EDMDType("foundation", "EDMDLengthProperty")]
    public class EDMDLengthProperty5 : EDMDLengthProperty
    {
        public EDMDLengthProperty5() : base() { }
    }
    [EDMDType("prop", "EDMDLengthProperty")]
    public class EDMDLengthProperty10 : EDMDLengthProperty
    {
        public EDMDLengthProperty10() : base() { }
    }
}
