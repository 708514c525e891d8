/*
 * Holds XML-serializable classes for geometry, measured values, process instructions, user
 * properties and history, plus attributes that bind them to XML namespaces. In XML, points, arcs
 * and circles refer to each other by id strings. In memory, a point also keeps links to the arc
 * and circle that use it, so SetId renames every linked reference. Geometry converts to and from
 * cwUDTDEF line segments: coordinates are read in their own units, shifted by offsets, then
 * converted to Metric. The namespaced subclasses differ only in the namespace that their EDMDType
 * attribute resolves.
 */
using System;
using System.Xml;
using System.Xml.Serialization;
using EDMD;

namespace EDMD3X
{
    /// <summary>
    /// An arc from a start point to an end point with an included angle. XmlInclude lets the
    /// serializer write or read the three subclasses wherever this base type is declared.
    /// </summary>
    [XmlInclude(typeof(EDMDAngleProperty6))]
    [XmlInclude(typeof(EDMDAngleProperty10))]
    [XmlInclude(typeof(EDMDArc))]
    [XmlType(IncludeInSchema = false, AnonymousType = true)]
    public class EDMDAngleProperty : EDMDObject
    {
        [EDMDElement("d2")]
        public EDMDLengthProperty Thickness;

        public void SetThickness(double thickness, EDMDLengthProperty.UnitsEnum units)
        {
            this.Thickness = new EDMDLengthProperty(thickness, units);
        }

        /// <summary>
        /// Returns 0 when Thickness is unset or its text does not parse, since TryParse writes 0 on
        /// failure.
        /// </summary>
        public double GetThickness()
        {
            double thick = 0;
            if (this.Thickness != null)
            {
                double.TryParse(this.Thickness.Value, out thick);
            }
            return thick;
        }


        /// <summary>
        /// Written to XML as an id string. Once a point object is linked, its current id wins over
        /// the stored string, so later SetId calls on the point show up here. The setter only
        /// stores the string and never clears the link.
        /// </summary>
        [EDMDElement("d2")]
        public string StartPoint
        {
            get
            {
                if (this.moStartPoint != null)
                {
                    return this.moStartPoint.id;
                }
                else
                {
                    return this.mStartPoint;
                }
            }
            set { this.mStartPoint = value; }
        }

        [EDMDElement("d2")]
        public string EndPoint
        {
            get
            {
                if (this.moEndPoint != null)
                {
                    return this.moEndPoint.id;
                }
                else
                {
                    return this.mEndPoint;
                }
            }
            set { this.mEndPoint = value; }
        }

        [EDMDElement("d2")]
        public EDMDArcProperty IncludeAngle
        {
            get { return mIncludeAngle; }
            set { mIncludeAngle = value; }
        }
        EDMDArcProperty mIncludeAngle;

        /// <summary>
        /// Private fields, so XmlSerializer skips them; after reading XML only the id strings are
        /// filled and these stay null.
        /// </summary>
        EDMDCartesianPoint moStartPoint;
        EDMDCartesianPoint moEndPoint;

        /// <summary>
        /// Starting at "" makes the getters return an empty string rather than null when nothing
        /// was set.
        /// </summary>
        private string mStartPoint = "";
        private string mEndPoint = "";

        public EDMDCartesianPoint GetStartPoint()
        {
            return this.moStartPoint;
        }

        public EDMDCartesianPoint GetEndPoint()
        {
            return this.moEndPoint;
        }

        /// <summary>
        /// Links both ways, so the point's SetId later updates EndPoint. A null endpt throws, since
        /// it is used at once.
        /// </summary>
        public void SetEndPoint(EDMDCartesianPoint endpt)
        {
            this.moEndPoint = endpt;

            moEndPoint.SetEndArc(this);
        }

        public void SetStartPoint(EDMDCartesianPoint startpt)
        {
            this.moStartPoint = startpt;
            moStartPoint.SetStartArc(this);
        }

        public EDMDAngleProperty()
        {
        }

        /// <summary>
        /// True only when both arcs have linked point objects and start matches start and end
        /// matches end. Matching uses the points' rounded coordinate test. An arc with the points
        /// reversed does not match. IncludeAngle is not compared. An arc read from XML, which has
        /// only id strings, is never equal to anything, including itself.
        /// </summary>
        public bool Equals(EDMDAngleProperty arc)
        {
            if (arc.moStartPoint == null || arc.moEndPoint == null )    return false;
            if(this.moStartPoint == null || this.moEndPoint == null )    return false;

            if(this.moStartPoint.Equals(arc.moStartPoint) && this.moEndPoint.Equals(arc.moEndPoint))
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Stores the angle in angUnits and registers this arc with both points. Neither point may
        /// be null.
        /// </summary>
        public EDMDAngleProperty(EDMDCartesianPoint startPoint, EDMDCartesianPoint endPoint, double includeAngle, EDMDArcProperty.AngularUnitsEnum angUnits)
        {

            this.IncludeAngle = new EDMDArcProperty(includeAngle, angUnits);
            this.moStartPoint = startPoint;
           this.moEndPoint = endPoint;
            startPoint.SetStartArc(this);
            endPoint.SetEndArc(this);

        }
    }

    /// <summary>
    /// These subclasses carry no members; each only selects a namespace and type name for
    /// serialization.
    /// </summary>
    [EDMDType("d2", "EDMDAngleProperty")]
    public class EDMDAngleProperty6 : EDMDAngleProperty
    {

    }

    [EDMDType("prop", "EDMDAngleProperty")]
    public class EDMDAngleProperty10 : EDMDAngleProperty
    {

    }

    [EDMDType("d2", "EDMDArc")]
    public class EDMDArc : EDMDAngleProperty
    {

    }


    /// <summary>
    /// A circle given by a center point id and a Diameter.
    /// </summary>
    [XmlInclude(typeof(EDMDCircleCenter5))]
    [XmlInclude(typeof(EDMDCircleCenter6))]
    [XmlType(IncludeInSchema = false, AnonymousType = true)]
    public class EDMDCircleCenter : EDMDExtensibleObject
    {

        /// <summary>
        /// Finds the center among pts by the Center id. When it is missing, returns null and adds
        /// nothing to ext. Otherwise the point's circle overload appends the segment.
        /// </summary>
        public cwUDTDEF.clsLineSegment ToLineSegment(cwUDTDEF.clsExtrusion ext, EDMDCartesianPoint[] pts, double offsetX, double offsetY, EDMDLengthProperty.UnitsEnum units)
        {
            EDMDCartesianPoint pt = EDMDDataSetBody.GetPointById(this.Center, pts);
            if (pt != null)
            {
                // A non-empty Name is copied onto the owning component only when the whole parent
                // chain exists.
                if (!string.IsNullOrEmpty(this.Name) && ext.parentGeometry != null && ext.parentGeometry.parentComponent != null)
                {         
                    ext.parentGeometry.parentComponent.Name = this.Name;
                }
              return pt.ToLineSegment(ext, this, offsetX, offsetY, units);
            }
            else
            {
                return null;
            }
 
      
        }


        [EDMDElement("d2")]
        public EDMDLengthProperty Thickness;
        public void SetThickness(double thickness, EDMDLengthProperty.UnitsEnum units)
        {
            this.Thickness = new EDMDLengthProperty(thickness, units);
        }

        public double GetThickness()
        {
            double thick = 0;
            if (this.Thickness != null)
            {
                double.TryParse(this.Thickness.Value, out thick);
            }
            return thick;
        }
  


        /// <summary>
        /// Same rule as the arc's point ids: a linked center point's id overrides the stored
        /// string.
        /// </summary>
        [EDMDElement("d2")]
        public string Center
        {
            get
            {
                if (this.moCenter != null)
                {
                    return this.moCenter.id;
                }
                else
                {
                    return this.mCenter;
                }
            }
            set { this.mCenter = value; }
        }

        [EDMDElement("d2")]
        public EDMDLengthProperty Diameter
        {
            get { return this.mDiameter; }
            set { this.mDiameter = value; }
        }

        EDMDCartesianPoint moCenter;
        EDMDLengthProperty mDiameter;

        string mCenter = "";

        public EDMDCircleCenter()
        {

        }
        /// <summary>
        /// Registers the circle with the point, so renaming the point updates Center.
        /// </summary>
        public EDMDCircleCenter(EDMDCartesianPoint centrePoint, double diameter, EDMDLengthProperty.UnitsEnum units)
        {

            this.moCenter = centrePoint;
            this.Diameter = new EDMDLengthProperty(diameter, units);
            centrePoint.SetCircle(this);
         
        }

    }
    [EDMDType("foundation", "EDMDCircleCenter")]
    public class EDMDCircleCenter5 : EDMDCircleCenter
    {

    }

    [EDMDType("d2", "EDMDCircleCenter")]
    public class EDMDCircleCenter6 : EDMDCircleCenter
    {

    }
    /// <summary>
    /// A 2D point with back-links to at most one arc starting here, one arc ending here and one
    /// circle. Setting a link of the same role again replaces the earlier one.
    /// </summary>
    [XmlInclude(typeof(EDMDCartesianPoint5))]
    [XmlInclude(typeof(EDMDCartesianPoint6))]
    [XmlType(IncludeInSchema = false, AnonymousType = true)]
    public class EDMDCartesianPoint : EDMDExtensibleObject
    {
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
        /// Updates the stored id strings of the linked arcs and circle before its own id. Their
        /// getters also prefer this object's id, so both paths give the new value.
        /// </summary>
        public void SetId(string id)
        {
            if (this.mStartArc != null) this.mStartArc.StartPoint = id;
            if (this.mEndArc != null) this.mEndArc.EndPoint = id;
            if (this.mCirc != null) this.mCirc.Center = id;
            this.id = id;
        }

        [EDMDElement("d2")]
        public EDMDLengthProperty X;

        [EDMDElement("d2")]
        public EDMDLengthProperty Y;
        public EDMDCartesianPoint()
        {

        }


        public void SetStartArc(EDMDAngleProperty arc)
        {
            mStartArc = arc;
        }
        public void SetEndArc(EDMDAngleProperty arc)
        {
            mEndArc = arc;
        }

        public void SetCircle(EDMDCircleCenter cir)
        {
            mCirc = cir;
        }

        /// <summary>
        /// The links are one-way: the point records the arc as its end arc and records the circle,
        /// but neither object is told about the point.
        /// </summary>
        public EDMDCartesianPoint(double x, double y, EDMDAngleProperty arc, EDMDCircleCenter cir, EDMDLengthProperty.UnitsEnum units)
        {
            this.X = new EDMDLengthProperty(x, units);
            this.Y = new EDMDLengthProperty(y, units);
            this.mEndArc = arc;
            this.mCirc = cir;
        }

        public EDMDCartesianPoint(double x, double y, EDMDLengthProperty.UnitsEnum units)
        {
            this.X = new EDMDLengthProperty(x, units);
            this.Y = new EDMDLengthProperty(y, units);
      
        }

        /// <summary>
        /// Compares X and Y after rounding each to EDMDMain.RoundAccuracy decimal places. With 3
        /// places, 1.0004 and 1.0001 both become 1.000 and match, while 1.0004 and 1.0006 do not,
        /// though they are closer. Units are ignored. Null points or missing coordinates give
        /// false. Text that does not parse throws.
        /// </summary>
        public bool Equals(EDMDCartesianPoint p)
        {
            if(p==null)
            {
                return false;
            }

            if(this.X == null || this.Y == null || p.X ==null || p.Y == null )
            {
                return false;
            }

            double xval = double.Parse(this.X.Value);
            double yval = double.Parse(this.Y.Value);
            double pxval = double.Parse(p.X.Value);
            double pyval = double.Parse(p.Y.Value);

            if( System.Math.Round(xval,EDMDMain.RoundAccuracy) == System.Math.Round(pxval, EDMDMain.RoundAccuracy) && System.Math.Round(yval, EDMDMain.RoundAccuracy) == System.Math.Round(pyval, EDMDMain.RoundAccuracy))
            {
                return true;
            }

            return false;

        }


        /// <summary>
        /// Writes the circle as one stCirle segment in Metric. A null cir returns null without
        /// adding a segment.
        /// </summary>
        public cwUDTDEF.clsLineSegment ToLineSegment(cwUDTDEF.clsExtrusion ext, EDMDCircleCenter cir, double offsetx,double offsety, EDMDLengthProperty.UnitsEnum units)
        {
            double x = 0;
            double y = 0;

            // The units argument is the fallback when a value carries no Unit text, for example
            // when EDMDLengthProperty was built for a schema other than v30.
            EDMDLengthProperty.UnitsEnum pointUnitType = units;
            EDMDLengthProperty.UnitsEnum CircleUnitType = units;
            if (cir == null)
            {
                return null;
            }
            // Y is assumed to share X's unit. The diameter's unit is read on its own.
            if (this.X.Unit != null)
            {
                pointUnitType = EDMDLengthProperty.UnitsFromString(this.X.Unit);
            }
            if (cir.Diameter.Unit != null)
            {
                CircleUnitType = EDMDLengthProperty.UnitsFromString(cir.Diameter.Unit);
            }
            // Coordinates that do not parse count as 0.
            double.TryParse(this.X.Value, out x);
            double.TryParse(this.Y.Value, out y);
            // Offsets are added before conversion, so they are in the point's own unit: X "10"
            // with offsetx 2.5 gives 12.5, and then it is converted to Metric.
            x += offsetx;
            y += offsety;
           
            cwUDTDEF.clsLineSegment seg2 = ext.AddLineSegment(0);
            seg2.segType = cwUDTDEF.clsLineSegment.enumsegType.stCirle;
            seg2.x1 = EDMDLengthProperty.ConvertUnits(x, pointUnitType, EDMDLengthProperty.UnitsEnum.Metric); 
            seg2.y1 = EDMDLengthProperty.ConvertUnits(y, pointUnitType, EDMDLengthProperty.UnitsEnum.Metric); 
            seg2.Diameter = EDMDLengthProperty.ConvertUnits(this.StringToDouble(cir.Diameter.Value), CircleUnitType, EDMDLengthProperty.UnitsEnum.Metric);

            return seg2;

        }

        /// <summary>
        /// Builds one point for a circle segment and two for any other, converting from Metric into
        /// units. The circle or arc made in the switch is not returned but stays reachable through
        /// the first point's GetCircle or GetStartArc and the second point's GetEndArc.
        /// </summary>
        public static EDMDCartesianPoint[] FromLineSegment(cwUDTDEF.clsLineSegment seg, EDMDLengthProperty.UnitsEnum units, EDMDArcProperty.AngularUnitsEnum angunits)
        {
            EDMDCartesianPoint[] pts = new EDMDCartesianPoint[1];
            pts[0] = new EDMDCartesianPoint(EDMDLengthProperty.ConvertUnits(seg.x1, EDMDLengthProperty.UnitsEnum.Metric, units), EDMDLengthProperty.ConvertUnits(seg.y1, EDMDLengthProperty.UnitsEnum.Metric, units), units);
            if (!seg.IsCircle)
            {
                Array.Resize(ref pts, 2);
                pts[1] = new EDMDCartesianPoint(EDMDLengthProperty.ConvertUnits(seg.x2, EDMDLengthProperty.UnitsEnum.Metric, units), EDMDLengthProperty.ConvertUnits(seg.y2, EDMDLengthProperty.UnitsEnum.Metric, units), units);
            }
            // IsCircle overrides segType, so a circle flag always yields the one-point circle
            // branch. A plain line gets its points and no links.
            switch (seg.IsCircle ? cwUDTDEF.clsLineSegment.enumsegType.stCirle : seg.segType)
            {
                case cwUDTDEF.clsLineSegment.enumsegType.stCirle:
                    EDMDCircleCenter circle = new EDMDCircleCenter(pts[0], EDMDLengthProperty.ConvertUnits(seg.Diameter, EDMDLengthProperty.UnitsEnum.Metric, units), units);
                    break;
                case cwUDTDEF.clsLineSegment.enumsegType.stArc:
                    // The segment's include angle is taken as degrees and converted into angunits.
                    EDMDAngleProperty angle = new EDMDAngleProperty(pts[0], pts[1], EDMDArcProperty.ConvertAngularUnits(seg.IncludeAngle, EDMDArcProperty.AngularUnitsEnum.Degs, angunits),angunits);
                    break;


            }
            return pts;
        }

        /// <summary>
        /// Called once per point along a path. With startSeg, this point closes that segment: its
        /// x2 and y2 are set, the same segment is returned, arc is ignored and nothing is added.
        /// Without startSeg, a new segment starting at this point is added, and its type depends on
        /// arc.
        /// </summary>
        public cwUDTDEF.clsLineSegment ToLineSegment(cwUDTDEF.clsExtrusion ext, cwUDTDEF.clsLineSegment startSeg, EDMDAngleProperty arc, double offsetx, double offsety, EDMDLengthProperty.UnitsEnum units)
        {
            cwUDTDEF.clsLineSegment seg;

            double x = 0;
            double y = 0;
            double angle = 0;
            EDMDLengthProperty.UnitsEnum pointUnitType = units;
            // Empty text leaves 0. Other text that does not parse throws here, unlike the circle
            // overload, which uses TryParse.
            if (this.X.Value != "") x = double.Parse(this.X.Value);
            if (this.Y.Value != "") y = double.Parse(this.Y.Value);
            // Offsets are applied in the point's own unit before the Metric conversion, as in the
            // circle overload.
            x += offsetx;
            y += offsety;
            if (this.X.Unit != null)
            {
                pointUnitType = EDMDLengthProperty.UnitsFromString(this.X.Unit);
            }

            if (startSeg == null)
            {
                seg = ext.AddLineSegment(0);
            }
            else
            {
                startSeg.x2 = EDMDLengthProperty.ConvertUnits(x, pointUnitType, EDMDLengthProperty.UnitsEnum.Metric); 
                startSeg.y2 = EDMDLengthProperty.ConvertUnits(y, pointUnitType, EDMDLengthProperty.UnitsEnum.Metric);
                return startSeg;
          }

            // If arc is present but has no IncludeAngle, the new segment is returned without a
            // type or coordinates set here.
            if (arc != null)
            {
                if (arc.IncludeAngle != null )
                {
                    double.TryParse(arc.IncludeAngle.Value, out angle);
                    // The angle is normalised to degrees, so the ±359.5 band below is always in
                    // degrees.
                    angle = EDMDArcProperty.ConvertAngularUnits(angle, EDMDArcProperty.AngularUnitsFromString(arc.IncludeAngle.Unit), EDMDArcProperty.AngularUnitsEnum.Degs);
                    // Anything short of a full turn is an arc: 359.4 or -200 gives stArc with the
                    // angle kept in degrees.
                    if (angle > -359.5 && angle < 359.5)
                    {
                        seg.segType = cwUDTDEF.clsLineSegment.enumsegType.stArc;
                        seg.x1 = EDMDLengthProperty.ConvertUnits(x, pointUnitType, EDMDLengthProperty.UnitsEnum.Metric);
                        seg.y1 = EDMDLengthProperty.ConvertUnits(y, pointUnitType, EDMDLengthProperty.UnitsEnum.Metric);
           

                        seg.IncludeAngle = angle;
                
                    }
                    else if (angle >= 359.5 || angle <= -359.5)
                    {
                        // At 359.5 degrees or more in either direction, the arc is treated as a
                        // full circle. Diameter is set to 0 because only the point is known here.
                        seg.segType = cwUDTDEF.clsLineSegment.enumsegType.stCirle;
                        seg.x1 = EDMDLengthProperty.ConvertUnits(x, pointUnitType, EDMDLengthProperty.UnitsEnum.Metric);
                        seg.y1 = EDMDLengthProperty.ConvertUnits(y, pointUnitType, EDMDLengthProperty.UnitsEnum.Metric);
           
                        seg.Diameter = 0;
                    }

                }
                

            }
            else
            {
                // No arc means a straight line that starts at this point. Its end is filled in by
                // the next call that receives this segment as startSeg.
                seg.segType = cwUDTDEF.clsLineSegment.enumsegType.stLine;
                seg.x1 = EDMDLengthProperty.ConvertUnits(x, pointUnitType, EDMDLengthProperty.UnitsEnum.Metric);
                seg.y1 = EDMDLengthProperty.ConvertUnits(y, pointUnitType, EDMDLengthProperty.UnitsEnum.Metric);
            }


            return seg;

        }

    }
    [EDMDType("foundation", "EDMDCartesianPoint")]
    public class EDMDCartesianPoint5 : EDMDCartesianPoint
    {
        public EDMDCartesianPoint5()
        {
        }
    }

    /// <summary>
    /// Derives from the foundation variant, so it is also an EDMDCartesianPoint5.
    /// </summary>
    [EDMDType("d2", "EDMDCartesianPoint")]
    public class EDMDCartesianPoint6 : EDMDCartesianPoint5
    {
        public EDMDCartesianPoint6()
        {
        }
    }


    /// <summary>
    /// An angle stored as text. value.ToString and the later double.TryParse both use the current
    /// culture.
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

        public EDMDArcProperty(double value, AngularUnitsEnum units)
        {
            this.Value = value.ToString();
            // When the UseNewIDX3Project option is on, Unit stays null.
            if (!cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
            {
                this.Unit = EDMDArcProperty.AngularUnitsToString(units);
            }
        }

    }

    /// <summary>
    /// A length stored as a number string plus an optional unit string.
    /// </summary>
    [XmlInclude(typeof(EDMDLengthProperty5))]
    [XmlInclude(typeof(EDMDLengthProperty10))]
    [XmlType(IncludeInSchema = false, AnonymousType = true)]
    public class EDMDLengthProperty : EDMDObject
    {
        [EDMDElement("prop")]
        public string Value;

        [EDMDElement("prop")]
        public string Unit;

        public EDMDLengthProperty()
        {
        }

        public EDMDLengthProperty(double value, UnitsEnum units)
        {
            this.Value = value.ToString();
            // Unit is written only for schema v30. Otherwise it is null, and readers fall back to
            // their own units argument.
            if (EDMDMain.Version == Namespaces.EDMDSchemaVersion.v30)
            {
                this.Unit = UnitsToSmallString(units);
            }
            else
            {
                this.Unit = null;
            }

        }
        /// <summary>
        /// Never carries a unit.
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
        public EDMDLengthProperty5()
        {
        }
    }

    [EDMDType("prop", "EDMDLengthProperty")]
    public class EDMDLengthProperty10 : EDMDLengthProperty
    {
        public EDMDLengthProperty10()
        {
        }
    }

    [XmlInclude(typeof(EDMDProcessInstructionSendInformation))]
    [XmlInclude(typeof(EDMDProcessInstructionSendChanges))]
    [XmlType(IncludeInSchema = false, AnonymousType = true)]
    public class EDMDProcessInstruction : EDMDExtensibleObject
    {

        public EDMDProcessInstruction()
        {
        }
    }

    [EDMDType("computational", "EDMDProcessInstructionSendInformation")]
    public class EDMDProcessInstructionSendInformation : EDMDProcessInstruction
    {
        public EDMDProcessInstructionSendInformation()
        {
        }

    }

    [EDMDType("computational", "EDMDProcessInstructionSendChanges")]
    public class EDMDProcessInstructionSendChanges : EDMDProcessInstruction
    {

        [EDMDElement("Actor", "computational")]
        public string Actor;

        [EDMDElement("Changes", "computational")]
        public EDMDTransaction[] Changes;

        public EDMDProcessInstructionSendChanges()
        {
        }
        /// <summary>
        /// Prefixes each transaction id as prefix + "::" + id unless it already starts with prefix.
        /// With prefix "A", id "t1" becomes "A::t1", and a second call leaves it unchanged. An id
        /// such as "AB" also counts as already prefixed.
        /// </summary>
        public void SetTransactionPrefix(string prefix)
        {
            if (this.Changes != null)
            {
                foreach (EDMDTransaction trans in this.Changes)
                {
                    if (!trans.id.StartsWith(prefix))
                    {
                        trans.id = prefix + "::" + trans.id;
                    }
                }
            }
        }
        public EDMDProcessInstructionSendChanges(string actor, EDMDTransaction[] changes)
        {
            this.Actor = actor;
            this.Changes = changes;
        }

        /// <summary>
        /// Returns null when Changes is null. Otherwise the wrapper holds the same array reference,
        /// so edits through either one are shared.
        /// </summary>
        public EDMDChanges GetEDMDChanges()
        {
            EDMDChanges chgs = new EDMDChanges();
            chgs.AbstractChanges = this.Changes;
            if (this.Changes != null) return chgs;
            return null;
        }
    }

    [XmlInclude(typeof(EDMDUserSimpleProperty5))]
    [XmlInclude(typeof(EDMDUserSimpleProperty10))]
    [XmlInclude(typeof(EDMDUserAnyProperty))]
    [XmlType(IncludeInSchema = false, AnonymousType = true)]
    public class EDMDUserProperty : EDMDBase
    {
        [XmlAttribute]
        public bool IsChanged;

        [XmlAttribute]
        public bool IsNew;


        /// <summary>
        /// For an any-property, only the first node's Value is read. Returns "" when the object is
        /// neither kind or the any-property has no nodes.
        /// </summary>
        public string GetValue()
        {
            EDMDUserAnyProperty uap = null;
            if (EDMD.Common.ObjectIsOfType(this, typeof(EDMDUserAnyProperty), true))
            {
                uap = (EDMDUserAnyProperty)this;
                if (uap.Value != null)
                {
                    return uap.Value[0].Value;
                }
            }
            else if (EDMD.Common.ObjectIsOfType(this, typeof(EDMDUserSimpleProperty), true))
            {
                return ((EDMDUserSimpleProperty)this).Value;
            }
            return "";
        }

        /// <summary>
        /// A string on an any-property only overwrites the first existing node's Value and never
        /// creates one. An EDMDHistory replaces all nodes. A simple property accepts only strings,
        /// and any other value is ignored without error.
        /// </summary>
        public void SetValue(object value)
        {
            EDMDUserAnyProperty uap = null;
            EDMDUserSimpleProperty usp = null;

            if (EDMD.Common.ObjectIsOfType(this, typeof(EDMDUserAnyProperty), true))
            {
                uap = (EDMDUserAnyProperty)this;
                if (EDMD.Common.ObjectIsOfType(value, typeof(string), false))
                {
                    if (uap.Value != null)
                    {
                        uap.Value[0].Value = (string)value;
                    }
                }
                else if (EDMD.Common.ObjectIsOfType(value, typeof(EDMDHistory), false))
                {
                    uap.SetHistoryValue((EDMDHistory)value);
                }

            }
            else if (EDMD.Common.ObjectIsOfType(this, typeof(EDMDUserSimpleProperty), true))
            {
                usp = (EDMDUserSimpleProperty)this;
                if (EDMD.Common.ObjectIsOfType(value, typeof(string), true))
                {
                    usp.Value = (string)value;
                }
            }
        }

        /// <summary>
        /// Created up front, so Key is not null unless it is assigned null.
        /// </summary>
        [EDMDElement("Key", "prop")]
        public EDMDName Key = new EDMDName();
    }

    [EDMDType("foundation", "EDMDUserSimplePropertyBase")]
    public abstract class EDMDUserSimpleProperty : EDMDUserProperty
    {
        [EDMDElement("Value", "prop")]
        public string Value = "";

        public EDMDUserSimpleProperty()
        {
        }

        /// <summary>
        /// Shares the source's Key object rather than copying it, and takes only the first node's
        /// Value.
        /// </summary>
        public EDMDUserSimpleProperty(EDMDUserAnyProperty prop)
        {
            this.IsChanged = prop.IsChanged;
            this.IsNew = prop.IsNew;
            this.Key = prop.Key;
            if (prop.Value != null)
            {
                this.Value = prop.Value[0].Value;
            }
        }

        public EDMDUserSimpleProperty(bool isChanged, bool isNew, EDMDName key, string value)
        {
            this.IsChanged = isChanged;
            this.IsNew = isNew;
            this.Key = key;
            this.Value = value;
        }
    }
    [EDMDType("foundation", "EDMDUserSimpleProperty")]
    public class EDMDUserSimpleProperty5 : EDMDUserSimpleProperty
    {
        public EDMDUserSimpleProperty5(bool isChanged, bool isNew, EDMDName key, string value) : base(isChanged, isNew, key, value)
        {
        }

        public EDMDUserSimpleProperty5()
        {
        }
    }

    [EDMDType("prop", "EDMDUserSimpleProperty")]
    public class EDMDUserSimpleProperty10 : EDMDUserSimpleProperty5
    {
        public EDMDUserSimpleProperty10(bool isChanged, bool isNew, EDMDName key, string value) : base(isChanged, isNew, key, value)
        {
        }

        public EDMDUserSimpleProperty10()
        {
        }
    }


    /// <summary>
    /// One entry in an edit history.
    /// </summary>
    public class EDMDHistoryRecord : EDMDBase
    {
        [XmlAttribute]
        public int index;

        [XmlElement]
        public string Login;

        [XmlElement]
        public string Date;

        [XmlElement]
        public string ToolName;

        [XmlElement]
        public string ToolRevision;

        [XmlElement]
        public string TransactionState;

        [XmlElement]
        public string Comments;

        public EDMDHistoryRecord()
        {
        }

        public EDMDHistoryRecord(int index, string login, string date, string toolName, string toolRevision, string transactionState)
        {
            this.index = index;
            this.Date = date;
            this.ToolName = toolName;
            this.ToolRevision = toolRevision;
            this.Login = login;
            // An empty transactionState leaves the field null, so XmlSerializer omits the element.
            if (transactionState != "")
            {
                this.TransactionState = transactionState;
            }
        }

    }
    public class EDMDHistory : EDMDBase
    {
        [XmlElement("HistoryRecord")]
        public EDMDHistoryRecord[] HistoryRecords;
        public EDMDHistory()
        {
        }

        public EDMDHistory(EDMDHistoryRecord[] historyRecords)
        {
            this.HistoryRecords = historyRecords;
        }
    }

    [XmlInclude(typeof(EDMDUnitLength))]
    [XmlType(IncludeInSchema = false, AnonymousType = true)]
    public class EDMDUnit : EDMDExtensibleObject
    {
        [EDMDElement("prop")]
        public string UnitName;

    }
    [EDMDType("prop", "EDMDUnitLength")]
    public class EDMDUnitLength : EDMDUnit
    {
        [EDMDElement("prop")]
        public string Fundamental;


        public EDMDUnitLength()
        {
        }

        /// <summary>
        /// UnitName is dropped when the UseNewIDX3Project option is on. Fundamental is always set.
        /// </summary>
        public EDMDUnitLength(string id, string unitName, string fundamental)
        {
            this.id = id;
            if (!cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
            {
                this.UnitName = unitName;
            }
            this.Fundamental = fundamental;
        }
    }

     /// <summary>
     /// Keeps its value as raw XmlNode objects, so structured content such as a serialized history
     /// can be stored in a user property.
     /// </summary>
     [EDMDType("prop", "EDMDUserAnyProperty")]
    public class EDMDUserAnyProperty : EDMDUserProperty
    {
        [EDMDElement("Value", "prop")]
            public XmlNode[] Value;

        #region constructrs;
        public EDMDUserAnyProperty()
        {
        }

        public XmlNode SetNodePrefix(XmlNode node, string nameSpaceURI, string prefix)
        {
            return node;
        }
        /// <summary>
        /// Recursively copies a node into the given namespace and prefix. Any prefix in nodeName is
        /// dropped, so "idx:History" becomes "History". Children are copied under their local names
        /// into the same namespace, which moves the whole subtree. The copy is created in the
        /// source node's document, and it is attached only when parentNode is given.
        /// </summary>
        public XmlNode CopyNodeTo(XmlNode node, string nodeName, string nameSpaceURI , string prefix,XmlNode parentNode)
        {
            if(nodeName.Contains(":")){nodeName = nodeName.Substring(nodeName.IndexOf(":") + 1);}
                XmlNode clone =  node.OwnerDocument.CreateNode(node.NodeType,prefix,nodeName,nameSpaceURI);
                // Attributes are copied only for nodes that have a parent in the copy, so the
                // root's attributes are dropped. Any attribute whose name contains "xmlns" is
                // skipped, so old namespace declarations do not come along.
                if (node.Attributes != null && parentNode !=null)
                {
                    foreach(XmlAttribute attr in node.Attributes)
                    {
                        if (!attr.Name.Contains("xmlns"))
                        {
                            clone.Attributes.Append((XmlAttribute)attr.Clone());
                        }
                    }
                }
                // Carries text for text-like nodes; elements have no Value of their own.
                if (node.Value != null)
                {
                    clone.Value = node.Value;
                }
                if (parentNode != null)
                {
                    parentNode.AppendChild(clone);
                }
                if (node.ChildNodes != null)
                {
                    foreach (XmlNode cNode in node.ChildNodes)
                    {
                        CopyNodeTo(cNode,cNode.LocalName, nameSpaceURI, prefix, clone);
                    }
                }
               return clone;
        }
        /// <summary>
        /// Turns the history into an XML node, renames its root to History under the fixed
        /// namespace and idx prefix, and makes it the only node in Value.
        /// </summary>
        public void SetHistoryValue(EDMDHistory histValue)
        {
            XmlNode node = EDMD.Common.DeserializeObject(histValue);
            node = CopyNodeTo(node, "History","http://www.ptc.com/edmd/1.0/idx", "idx",null);
            this.Value = new XmlNode[] { node };
        }
                
        /// <summary>
        /// Does the reverse of SetHistoryValue: it renames the first node to EDMDHistory with no
        /// namespace or prefix, then converts that copy. Returns null when there are no nodes.
        /// </summary>
        public EDMDHistory GetValueAsEDMDHistory()
        {
            if (this.Value != null)
            {
                return EDMD.Common.ConvertNode<EDMDHistory>(CopyNodeTo(this.Value[0], "EDMDHistory", "", "", null));

            }
            return null;
        }

        public EDMDUserAnyProperty(bool isChanged, bool isNew, EDMDName key, EDMDHistory value)
        {
            this.IsChanged = isChanged;
            this.IsNew = isNew;
            this.Key = key;
            this.SetHistoryValue(value);
        }


        #endregion
    }

    [XmlInclude(typeof(EDMDName5))]
    [XmlType(IncludeInSchema = false, AnonymousType = true)]
    public class EDMDName : EDMDDesignator
    {
        [EDMDElement("foundation")]
        public string ObjectName;

        #region constructors

        public EDMDName()
        {
        }

        /// <summary>
        /// SystemScope is a member inherited from the base class.
        /// </summary>
        public EDMDName(string systemScope, string objectName)
        {
            this.SystemScope = systemScope;
            this.ObjectName = objectName;
        }
        #endregion
    }
    [EDMDType("foundation", "EDMDName")]
    public class EDMDName5 : EDMDName
    {
        public EDMDName5()
        {
        }
    }
    /// <summary>
    /// An XmlType whose Namespace is looked up by name: "d2" reads the string from the Namespaces
    /// property named d2. A name with no such property throws when the attribute is constructed.
    /// </summary>
    public class EDMDTypeAttribute : XmlTypeAttribute
    {
        /// <summary>
        /// One shared instance per attribute class, used only to read namespace strings.
        /// </summary>
        static Namespaces nSpace = new Namespaces();
        
        public EDMDTypeAttribute() : base()
        {
        }

        public EDMDTypeAttribute(string NamespaceProperty, string TypeName) 
        {
            this.TypeName = TypeName;
            this.Namespace = (string)nSpace
                                    .GetType()
                                    .GetProperty(NamespaceProperty)
                                        .GetValue(nSpace, null);

        }
    }


    /// <summary>
    /// The root-element counterpart, resolving its namespace the same way.
    /// </summary>
    public class EDMDRootAttribute : XmlRootAttribute
    {

        static Namespaces nSpace = new Namespaces();

        public EDMDRootAttribute():base()
        {
        }


        public EDMDRootAttribute(string NamespaceProperty)
        {
            this.Namespace = (string)nSpace
                                    .GetType()
                                    .GetProperty(NamespaceProperty)
                                        .GetValue(nSpace, null);
           
        }
    }

    /// <summary>
    /// With one argument the element keeps the member's name. The two-argument form also sets the
    /// element name.
    /// </summary>
    public class EDMDElementAttribute : XmlElementAttribute
    {

        static Namespaces nSpace = new Namespaces();

        public EDMDElementAttribute() : base()
        {
        }

        public EDMDElementAttribute(string NamespaceProperty)
        {
            this.Namespace = (string)nSpace
                                    .GetType()
                                    .GetProperty(NamespaceProperty)
                                        .GetValue(nSpace, null);

        }

        public EDMDElementAttribute(string elementName, string NamespaceProperty)
        {
            this.Namespace = (string)nSpace
                                    .GetType()
                                    .GetProperty(NamespaceProperty)
                                        .GetValue(nSpace, null);
            this.ElementName = elementName;
        }
    }
}
