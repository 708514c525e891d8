/*
 * Defines the XML-serializable objects of an EDMD geometry and property model, plus the attributes
 * that map them to namespaces. Points, arcs and circles refer to each other in two ways: by id
 * strings that serialize, and by private object links that exist only in memory. The constructors
 * and setters keep the two in step, and SetId updates them when a point is renamed. Conversion to
 * and from cwUDTDEF line segments runs through the point methods, with lengths converted to metric
 * and angles to degrees. Thin subclasses repeat each shape under another namespace chosen by
 * EDMDType, and user properties carry either plain text or raw XML such as an EDMDHistory.
 */
using System;
using System.Xml;

namespace EDMD30
{
    /// <summary>
    /// Base for arc-like shapes. The XmlInclude list lets the serializer read and write the three
    /// namespaced subclasses in its place, and the anonymous, schema-excluded type keeps this base
    /// from appearing as a type of its own.
    /// </summary>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDAngleProperty6))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDAngleProperty10))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDArc))]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, IncludeInSchema=false)]
    public class EDMDAngleProperty : EDMDObject
    {
        
        [EDMDElement("d2")]
        public EDMDLengthProperty Thickness;
        
        /// <summary>
        /// Angle swept from start to end; only the point-taking constructor sets it.
        /// </summary>
        [EDMDElement("d2")]
        public EDMDArcProperty IncludeAngle;

        /// <summary>
        /// Id text used only while no point object is linked; once moStartPoint is set, StartPoint
        /// reads that point's id instead.
        /// </summary>
        private string mStartPoint = "";

        private string mEndPoint = "";

        /// <summary>
        /// In-memory links to the end points; they are private, so XmlSerializer skips them and
        /// only the id strings serialize.
        /// </summary>
        private EDMDCartesianPoint moStartPoint;

        private EDMDCartesianPoint moEndPoint;
        
        /// <summary>
        /// Reading prefers the linked point's id, so a renamed point shows through; writing only
        /// stores the text, which stays hidden while a point is linked.
        /// </summary>
        [EDMDElement("d2")]
        public string StartPoint
        {
            get
            {
                if (moStartPoint != null)
                {
                    return this.moStartPoint.id;
                }
                else
                {
                    return this.mStartPoint;
                }
            }
            set
            {
                this.mStartPoint = value;
            }
        }
        
        [EDMDElement("d2")]
        public string EndPoint
        {
            get
            {
                if (moEndPoint != null)
                {
                    return this.moEndPoint.id;
                }
                else
                {
                    return this.mEndPoint;
                }
            }
            set
            {
                this.mEndPoint = value;
            }
        }

        public void SetThickness(double thickness, EDMDBase.UnitsEnum units)
        {
            Thickness = new EDMDLengthProperty(thickness, units);
        }

        /// <summary>
        /// A missing Thickness and text that does not parse both give 0, because TryParse sets its
        /// out value to 0 on failure.
        /// </summary>
        public double GetThickness()
        {
            double thickness = 0;

            if (Thickness != null)
            {
                double.TryParse(Thickness.Value, out thickness);
            }

            return thickness;
        }

        public EDMDCartesianPoint GetStartPoint()
        {
            return this.moStartPoint;
        }

        public EDMDCartesianPoint GetEndPoint()
        {
            return this.moEndPoint;
        }

         /// <summary>
         /// Links both ways: the arc keeps the point, and the point records this arc as the one
         /// ending there; endpt must not be null.
         /// </summary>
         public void SetEndPoint(EDMDCartesianPoint endpt)
        {
             this.moEndPoint = endpt;
             this.moEndPoint.SetEndArc(this);
         }

         /// <summary>
         /// Same two-way link as SetEndPoint, but the point records this arc as the one starting
         /// there.
         /// </summary>
         public void SetStartPoint(EDMDCartesianPoint startpt)
         {
             this.moStartPoint = startpt;
             this.moStartPoint.SetStartArc(this);
         }

         public EDMDAngleProperty()
        {
        }
        /// <summary>
        /// Matches only when all four points are linked, start equals start and end equals end,
        /// compared by rounded coordinates; an arc running the other way does not match, and arc
        /// must not be null.
        /// </summary>
        public bool Equals(EDMDAngleProperty arc)
        {
            if ((arc.moStartPoint != null) && (arc.moEndPoint != null) && (moStartPoint != null) && (moEndPoint != null) && (moStartPoint.Equals(arc.moStartPoint)) && (moEndPoint.Equals(arc.moEndPoint)))
            {
                return true;
            }
            else
                return false;
        }
        /// <summary>
        /// Builds the arc from two points and an angle and registers itself on both points, so a
        /// caller can drop the returned reference and still reach the arc through GetStartArc and
        /// GetEndArc, as FromLineSegment does; Thickness stays null.
        /// </summary>
        public EDMDAngleProperty(EDMDCartesianPoint startPoint, EDMDCartesianPoint endPoint, double includeAngle, EDMDBase.AngularUnitsEnum angUnits)
        {
            IncludeAngle = new EDMDArcProperty(includeAngle, angUnits);
            moStartPoint = startPoint;
            moEndPoint = endPoint;
            startPoint.SetStartArc(this);
            endPoint.SetEndArc(this);

        }
    }

    /// <summary>
    /// Same arc data under the d2 namespace; EDMDAngleProperty10 and EDMDArc differ from it only in
    /// namespace or type name.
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
    /// A circle given by the id of its center point and a diameter.
    /// </summary>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDCircleCenter5))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDCircleCenter6))]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDCircleCenter : EDMDExtensibleObject
    {
        [EDMDElement("d2")]
        public EDMDLengthProperty Thickness;

        [EDMDElement("d2")]
        public string Center;
        
        /// <summary>
        /// In-memory link to the center; Center holds its id for serialization, and the point's
        /// SetId refreshes it.
        /// </summary>
        private EDMDCartesianPoint moCenter;
        
        [EDMDElement("d2")]
        public EDMDLengthProperty Diameter;
        
        public void SetThickness(double thickness, EDMDBase.UnitsEnum units)
        {
            Thickness = new EDMDLengthProperty(thickness, units);
        }

        public double GetThickness()
        {
            double thickness = 0;

            if (Thickness != null)
            {
                double.TryParse(Thickness.Value, out thickness);
            }

            return thickness;
        }

        /// <summary>
        /// Takes the point's id at the time of the call but, unlike the constructor, does not
        /// register this circle on the point, so a later SetId on the point leaves Center unchanged
        /// unless SetCircle was also called.
        /// </summary>
        public void setCenterPoint(EDMDCartesianPoint centrePoint)
        {
            this.moCenter = centrePoint;
            this.Center = moCenter.id;
        }

        public EDMDCartesianPoint getCenterPoint()
        {
            return this.moCenter;
        }
      

        public EDMDCircleCenter()
        {
        }
        /// <summary>
        /// Registers itself on the point through SetCircle, so the point can find its circle and
        /// keep Center current.
        /// </summary>
        public EDMDCircleCenter(EDMDCartesianPoint centrePoint, double diameter, EDMDBase.UnitsEnum units)
        {
            moCenter = centrePoint;
            Center = moCenter.id;
            Diameter = new EDMDLengthProperty(diameter, units);
            centrePoint.SetCircle(this);
        }

        /// <summary>
        /// Looks Center up among pts by id rather than using moCenter, so it works on deserialized
        /// data where the link is absent, and returns null when no point has that id. A non-empty
        /// Name is copied onto the extrusion's parent component before the point builds the
        /// segment.
        /// </summary>
        public cwUDTDEF.clsLineSegment ToLineSegment(cwUDTDEF.clsExtrusion ext, EDMDCartesianPoint [] pts, double offsetX, double offsetY, EDMDBase.UnitsEnum units)
        {
            EDMDCartesianPoint nextPt = EDMDDataSetBody.GetPointById(Center, pts);

            if (nextPt != null)
            {
                if ((!string.IsNullOrEmpty(Name)) && (ext.parentGeometry != null) && (ext.parentGeometry.parentComponent != null))
                    ext.parentGeometry.parentComponent.Name = Name;

                return nextPt.ToLineSegment(ext, this, offsetX, offsetY, units);
            }
            else
                return null;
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
    /// A 2D point whose coordinates are length properties; its private links record which arc
    /// starts or ends here and which circle is centered here.
    /// </summary>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDCartesianPoint5))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDCartesianPoint6))]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, IncludeInSchema=false)]
    public class EDMDCartesianPoint : EDMDExtensibleObject
    {
        
        [EDMDElement("d2")]
        public EDMDLengthProperty X;
        
        [EDMDElement("d2")]
        public EDMDLengthProperty Y;

        /// <summary>
        /// Back-links set by the arc and circle constructors or setters; they are not serialized.
        /// </summary>
        private EDMDAngleProperty mStartArc;

        private EDMDAngleProperty mEndArc;
        
        private EDMDCircleCenter mCirc;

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
        /// Renames the point and pushes the new id into the strings of every linked arc and circle,
        /// so the serialized references still match. For example, if a point starts one arc and
        /// centers nothing and gets the id P2, that arc's StartPoint text becomes P2.
        /// </summary>
        public void SetId(string id)
        {
            if (mStartArc != null)
            {
                mStartArc.StartPoint = id;

            }
            if (mEndArc != null)
            {
                mEndArc.EndPoint = id;

            }
            if (mCirc != null)
            {
                mCirc.Center = id;
            }

            this.id = id;

        }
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
        /// Stores arc as the end arc and cir as the circle directly, without calling back into
        /// them, so their id strings are not taken from this point.
        /// </summary>
        public EDMDCartesianPoint(double x, double y, EDMDAngleProperty arc, EDMDCircleCenter cir, EDMDBase.UnitsEnum units)
        {
            X = new EDMDLengthProperty(x, units);
            Y = new EDMDLengthProperty(y, units);
            mEndArc = arc;
            mCirc = cir;
        }

        public EDMDCartesianPoint(double x, double y, EDMDBase.UnitsEnum units)
        {
            X = new EDMDLengthProperty(x, units);
            Y = new EDMDLengthProperty(y, units);
        }

        /// <summary>
        /// Parses both coordinate pairs and compares them after rounding to EDMDMain.RoundAccuracy
        /// places; with 3 places, 1.0004 and 0.9996 both round to 1.0 and count as equal. Missing
        /// coordinates give false, and text that does not parse throws from double.Parse.
        /// </summary>
        public bool Equals(EDMDCartesianPoint p)
        {
            double X1, Y1, X2, Y2;

            if (p == null)
                return false;

            if ((X == null) || (Y == null) || (p.X == null) || (p.Y == null))
                return false;

            X1 = double.Parse(this.X.Value);
            Y1 = double.Parse(this.Y.Value);
            X2 = double.Parse(p.X.Value);
            Y2 = double.Parse(p.Y.Value);

            if ((Math.Round(X1, EDMDMain.RoundAccuracy) == Math.Round(X2, EDMDMain.RoundAccuracy)) && (Math.Round(Y1, EDMDMain.RoundAccuracy) == Math.Round(Y2, EDMDMain.RoundAccuracy)))
                return true;
            else
                return false;
        }

        /// <summary>
        /// Turns this point into a circle segment centered here. Offsets are added before unit
        /// conversion, so they are in the point's own units; where the data has no unit, the units
        /// argument is used, which covers lengths written without a Unit.
        /// </summary>
        public cwUDTDEF.clsLineSegment ToLineSegment(cwUDTDEF.clsExtrusion ext, EDMDCircleCenter cir, double offsetx, double offsety, EDMDBase.UnitsEnum units)
        {
            cwUDTDEF.clsLineSegment newLineSegment;
            double p1X;
            double p1Y;
            EDMDBase.UnitsEnum unitsX = units;
            EDMDBase.UnitsEnum unitsY = units;

            if (cir == null)
                return null;

            // Both coordinates are converted with X's unit, while the diameter uses its own unit;
            // cir.Diameter must be set.
            if (X.Unit != null)
            {
                unitsX = EDMDBase.UnitsFromString(X.Unit);
            }

            if (cir.Diameter.Unit != null)
            {
                unitsY = EDMDBase.UnitsFromString(cir.Diameter.Unit);
            }

            double.TryParse(X.Value, out p1X);
            double.TryParse(Y.Value, out p1Y);

            p1X = p1X + offsetx;
            p1Y = p1Y + offsety;

            newLineSegment = ext.AddLineSegment(0);
            newLineSegment.segType = cwUDTDEF.clsLineSegment.enumsegType.midpoint;
            newLineSegment.x1 = EDMDBase.ConvertUnits(p1X, unitsX, EDMDBase.UnitsEnum.Metric);
            newLineSegment.y1 = EDMDBase.ConvertUnits(p1Y, unitsX, EDMDBase.UnitsEnum.Metric);
            newLineSegment.Diameter = EDMDBase.ConvertUnits(StringToDouble(cir.Diameter.Value), unitsY, EDMDBase.UnitsEnum.Metric);

            return newLineSegment;
        }

        /// <summary>
        /// Builds EDMD points from a metric segment: one point for a midpoint segment, which is a
        /// circle center, and two points for any other type. The circle and arc constructors are
        /// called only so they link themselves onto the points, and callers reach them through
        /// GetCircle, GetStartArc or GetEndArc; a straight segment gets two points and no link.
        /// </summary>
        public static EDMDCartesianPoint[] FromLineSegment(cwUDTDEF.clsLineSegment seg, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angunits)
        {
            EDMDCartesianPoint[] newpts;

            newpts = new EDMDCartesianPoint[1];
            newpts[0] = new EDMDCartesianPoint(EDMDBase.ConvertUnits(seg.x1, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertUnits(seg.y1, EDMDBase.UnitsEnum.Metric, units), units);

            if (seg.segType != cwUDTDEF.clsLineSegment.enumsegType.midpoint)
            {
                Array.Resize(ref newpts, 2);
                newpts[1] = new EDMDCartesianPoint(EDMDBase.ConvertUnits(seg.x2, EDMDBase.UnitsEnum.Metric, units), EDMDBase.ConvertUnits(seg.y2, EDMDBase.UnitsEnum.Metric, units), units);
            }

            switch (seg.segType)
            {
                case cwUDTDEF.clsLineSegment.enumsegType.midpoint:
                    // The diameter converts from metric to the requested units, as the coordinates
                    // do.
                    new EDMDCircleCenter(newpts[0], EDMDBase.ConvertUnits(seg.Diameter, EDMDBase.UnitsEnum.Metric, units), units);
                    break;
                case cwUDTDEF.clsLineSegment.enumsegType.includeangle:
                    // The first point records the arc as starting there and the second as ending
                    // there; the angle is converted from degrees to angunits.
                    new EDMDAngleProperty(newpts[0], newpts[1], EDMDBase.ConvertAngularUnits(seg.IncludeAngle, EDMDBase.AngularUnitsEnum.Degs, angunits), angunits);
                    break;
            }
            return newpts;
        }

        /// <summary>
        /// Handles one point of a profile. When startSeg is given, this point closes that open
        /// segment by filling x2 and y2, and nothing new is added; otherwise it opens a new segment
        /// at x1, y1 whose kind depends on arc.
        /// </summary>
        public cwUDTDEF.clsLineSegment ToLineSegment(cwUDTDEF.clsExtrusion ext, cwUDTDEF.clsLineSegment startSeg, EDMDAngleProperty arc, double offsetx, double offsety, EDMDBase.UnitsEnum units)
        {
            cwUDTDEF.clsLineSegment newLineSegment = null;
            double p1X = 0;
            double p1Y = 0;
            double dInclude = 0;
            EDMDBase.UnitsEnum unitsX = units;

            // Empty text reads as 0; the offsets are then added in the point's own units before
            // conversion.
            if (X.Value != "")
            {
                p1X = double.Parse(X.Value);
            }

            if (Y.Value != "")
            {
                p1Y = double.Parse(Y.Value);
            }

            p1X = p1X + offsetx;
            p1Y = p1Y + offsety;

            if (X.Unit != null)
            {
                unitsX = EDMDBase.UnitsFromString(X.Unit);
            }

            if (startSeg == null)
            {
                newLineSegment = ext.AddLineSegment(0);
            }
            else
            {
                startSeg.x2 = EDMDBase.ConvertUnits(p1X, unitsX, EDMDBase.UnitsEnum.Metric);
                startSeg.y2 = EDMDBase.ConvertUnits(p1Y, unitsX, EDMDBase.UnitsEnum.Metric);
                return startSeg;
            }

            // No arc means a straight segment; with an arc, the included angle is read in its own
            // unit and converted to degrees to choose the kind of segment.
            if (arc != null)
            {
                if (arc.IncludeAngle != null)
                {
                    double.TryParse(arc.IncludeAngle.Value, out dInclude);

                    dInclude = EDMDBase.ConvertAngularUnits(dInclude, EDMDBase.AngularUnitsFromString(arc.IncludeAngle.Unit), EDMDBase.AngularUnitsEnum.Degs);

                    // Angles short of a full turn give an arc segment; -90 stays an includeangle
                    // segment with IncludeAngle -90.
                    if ((dInclude > -359.5) && (dInclude < 359.5))
                    {
                        newLineSegment.segType = cwUDTDEF.clsLineSegment.enumsegType.includeangle;

                        newLineSegment.x1 = EDMDBase.ConvertUnits(p1X, unitsX, EDMDBase.UnitsEnum.Metric);
                        newLineSegment.y1 = EDMDBase.ConvertUnits(p1Y, unitsX, EDMDBase.UnitsEnum.Metric);

                        newLineSegment.IncludeAngle = dInclude;
                    }
                    else if ((dInclude >= 359.5) || (dInclude <= -359.5))
                    {
                        // A turn of 359.5 degrees or more in either direction counts as a whole
                        // circle, so 359.6 gives a midpoint segment at this point with Diameter 0.
                        newLineSegment.segType = cwUDTDEF.clsLineSegment.enumsegType.midpoint;
                        newLineSegment.x1 = EDMDBase.ConvertUnits(p1X, unitsX, EDMDBase.UnitsEnum.Metric);
                        newLineSegment.y1 = EDMDBase.ConvertUnits(p1Y, unitsX, EDMDBase.UnitsEnum.Metric);
                        newLineSegment.Diameter = 0;
                    }
                }
            }
            else
            {
                newLineSegment.segType = cwUDTDEF.clsLineSegment.enumsegType.straight;
                newLineSegment.x1 = EDMDBase.ConvertUnits(p1X, unitsX, EDMDBase.UnitsEnum.Metric);
                newLineSegment.y1 = EDMDBase.ConvertUnits(p1Y, unitsX, EDMDBase.UnitsEnum.Metric);
            }

            return newLineSegment;
        }
    }
    
    /// <summary>
    /// Point under the foundation namespace; EDMDCartesianPoint6 derives from it, so a d2 point is
    /// also a foundation point in type checks.
    /// </summary>
    [EDMDType("foundation", "EDMDCartesianPoint")]
    public class EDMDCartesianPoint5 : EDMDCartesianPoint
    {
    }
    
    [EDMDType("d2", "EDMDCartesianPoint")]
    public class EDMDCartesianPoint6 : EDMDCartesianPoint5
    {
    }
    
    /// <summary>
    /// An angle stored as text together with its unit name.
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
        /// <summary>
        /// Value is written in the current culture's number format, which TryParse on the reading
        /// side also uses.
        /// </summary>
        public EDMDArcProperty(double value, EDMDBase.AngularUnitsEnum units)
        {
            Value = value.ToString();
            Unit = EDMDBase.AngularUnitsToString(units);
        }

    }


    /// <summary>
    /// A length stored as text with an optional unit.
    /// </summary>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDLengthProperty5))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDLengthProperty10))]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, IncludeInSchema = false)]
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
        /// Unit is written only for the EDMD5 version; for other versions it stays null, and
        /// readers such as ToLineSegment then use the units they are given.
        /// </summary>
        public EDMDLengthProperty(double value, EDMDBase.UnitsEnum units)
        {
            Value = value.ToString();
            if (EDMDMain.Version == EDMDBase.EDMDVersion.EDMD5)
            {
                Unit = EDMDBase.UnitsToSmallString(units);
            }
            else
            {
                Unit = null;
            }
        }

        /// <summary>
        /// A length with no unit, so readers fall back to their own units.
        /// </summary>
        public EDMDLengthProperty(double value)
        {
            Value = value.ToString();
            Unit = null;
        }

    }

    [EDMDType("foundation", "EDMDLengthProperty")]
    public class EDMDLengthProperty5 : EDMDLengthProperty
    {
    }

    [EDMDType("prop", "EDMDLengthProperty")]
    public class EDMDLengthProperty10 : EDMDLengthProperty
    {
    }

    /// <summary>
    /// Base for process instructions; only the two included subclasses carry a concrete namespace.
    /// </summary>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDProcessInstructionSendInformation))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDProcessInstructionSendChanges))]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDProcessInstruction : EDMDExtensibleObject
    {
    }

    [EDMDType("computational", "EDMDProcessInstructionSendInformation")]
    public class EDMDProcessInstructionSendInformation : EDMDProcessInstruction
    {
    }

    [EDMDType("computational", "EDMDProcessInstructionSendChanges")]
    public class EDMDProcessInstructionSendChanges : EDMDProcessInstruction
    {

        [EDMDElement("Actor", "computational")]
        public string Actor;

        [EDMDElement("Changes", "computational")]
        public EDMDTransaction[] Changes;


        /// <summary>
        /// Qualifies each transaction id as prefix::id unless it already starts with prefix, so a
        /// second call changes nothing: prefix A turns T1 into A::T1 and leaves it that way. An id
        /// that happens to start with the prefix, such as AB for A, is also left alone, and a null
        /// Changes does nothing.
        /// </summary>
        public void SetTransactionPrefix(string prefix)
        {
            if (Changes != null)
            {
                foreach (EDMDTransaction tran in Changes)
                {
                    if (!tran.id.StartsWith(prefix))
                    {
                        tran.id = prefix + "::" + tran.id;
                    }
                }
            }
        }

        public EDMDProcessInstructionSendChanges() : base()
        {

        }

        public EDMDProcessInstructionSendChanges(string actor, EDMDTransaction[] changes)
        {
            Actor = actor;
            Changes = changes;
        }

        /// <summary>
        /// Wraps the same array, not a copy, so a change to it shows in both; returns null when
        /// there are no changes.
        /// </summary>
        public EDMDChanges GetEDMDChanges()
        {
            EDMDChanges chng = new EDMDChanges();

            chng.AbstractChanges = Changes;
            if (Changes != null)
            {
                return chng;
            }
            else
                return null;
        }

    }

    /// <summary>
    /// Base of user properties. The value lives in the subclass, and GetValue and SetValue reach it
    /// by checking the runtime type.
    /// </summary>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDUserSimpleProperty5))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDUserSimpleProperty10))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDUserAnyProperty))]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDUserProperty : EDMDBase
    {

        /// <summary>
        /// Starts as an empty name, so Key is not null on a newly built object.
        /// </summary>
        [EDMDElement("Key", "prop")]
        public EDMDName Key = new EDMDName();
        [System.Xml.Serialization.XmlAttribute()]
        public bool IsChanged;

        [System.Xml.Serialization.XmlAttribute()]
        public bool IsNew;
        /// <summary>
        /// An any-property gives the Value of its first XML node, which is null for an element and
        /// the text for a text node. A simple property gives its string. Anything else, or an
        /// any-property with no nodes, gives an empty string.
        /// </summary>
        public string GetValue()
        {
            EDMDUserAnyProperty prop = null;
            EDMDUserSimpleProperty prop2 = null;
            if (EDMD.Common.ObjectIsOfType(this, typeof(EDMDUserAnyProperty), true))
            {
                prop = (EDMDUserAnyProperty)this;
                if (prop.Value != null)
                {
                    return prop.Value[0].Value;
                }
            }
            else if (EDMD.Common.ObjectIsOfType(this, typeof(EDMDUserSimpleProperty), true))
            {
                prop2 = (EDMDUserSimpleProperty)this;
                return prop2.Value;
            }
            return "";
        }
        /// <summary>
        /// An any-property accepts a string, written into its first node, or an EDMDHistory, which
        /// replaces all its nodes; a simple property accepts only strings. Any other combination is
        /// ignored without error.
        /// </summary>
        public void SetValue(object value)
        {

            EDMDUserAnyProperty prop = null;
            EDMDUserSimpleProperty prop2 = null;
            if (EDMD.Common.ObjectIsOfType(this, typeof(EDMDUserAnyProperty), true))
            {
                prop = (EDMDUserAnyProperty)this;
                if (EDMD.Common.ObjectIsOfType(value, typeof(string), false))
                {
                    if (prop.Value != null)
                    {
                        prop.Value[0].Value = (string)value;
                    }
                }
                else if (EDMD.Common.ObjectIsOfType(value, typeof(EDMDHistory), false))
                {
                    prop.SetHistoryValue((EDMDHistory)value);
                }
            }
            else if (EDMD.Common.ObjectIsOfType(this, typeof(EDMDUserSimpleProperty), true))
            {
                prop2 = (EDMDUserSimpleProperty)this;

                if (EDMD.Common.ObjectIsOfType(value, typeof(string), true))
                {
                    prop2.Value = (string)value;
                }
            }
        }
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
        /// Converts an any-property into a simple one; Key is shared rather than copied, and the
        /// text comes from the first node when there are nodes.
        /// </summary>
        public EDMDUserSimpleProperty(EDMDUserAnyProperty prop)
        {
            this.IsChanged = prop.IsChanged;
            this.IsNew = prop.IsNew;
            this.Key = prop.Key;

            if (prop.Value != null)
            {
                Value = prop.Value[0].Value;
            }
        }

        public EDMDUserSimpleProperty(bool isChanged, bool isNew, EDMDName key, string value)
        {
            IsChanged = isChanged;
            IsNew = isNew;
            Key = key;
            Value = value;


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
    /// One entry of an edit history, written as plain XML elements plus an index attribute.
    /// </summary>
    public class EDMDHistoryRecord : EDMDBase
    {
        [System.Xml.Serialization.XmlAttribute()]
        public int index;

        [System.Xml.Serialization.XmlElement()]
        public string Login;

        [System.Xml.Serialization.XmlElement()]
        public string Date;

        [System.Xml.Serialization.XmlElement()]
        public string ToolName;

        [System.Xml.Serialization.XmlElement()]
        public string ToolRevision;

        [System.Xml.Serialization.XmlElement()]
        public string TransactionState;

        [System.Xml.Serialization.XmlElement()]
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
            // An empty state leaves TransactionState null, so XmlSerializer omits the element.
            if (transactionState != "")
            {
                TransactionState = transactionState;
            }
        }
    }

    public class EDMDHistory : EDMDBase
    {
        /// <summary>
        /// Each record is written as its own HistoryRecord element directly under the history, with
        /// no element wrapping the array.
        /// </summary>
        [System.Xml.Serialization.XmlElement("HistoryRecord")]
        public EDMDHistoryRecord[] HistoryRecords;

        public EDMDHistory()
        {

        }

        public EDMDHistory(EDMDHistoryRecord[] historyRecords)
        {
            HistoryRecords = historyRecords;
        }
    }
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDUnitLength))]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, IncludeInSchema = false)]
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
        /// Sets the id along with the unit name and the fundamental unit.
        /// </summary>
        public EDMDUnitLength(string id, string unitName, string fundamental)
        {
            this.id = id;
            this.UnitName = unitName;
            this.Fundamental = fundamental;
        }
    }
    
    /// <summary>
    /// A user property whose value is raw XML nodes, used here to carry an EDMDHistory.
    /// </summary>
    [EDMDType("prop", "EDMDUserAnyProperty")]
    public class EDMDUserAnyProperty : EDMDUserProperty
    {
       
        [EDMDElement("Value", "prop")]
        public System.Xml.XmlNode[] Value;

        public EDMDUserAnyProperty()
        {
        }

        public System.Xml.XmlNode SetNodePrefix(System.Xml.XmlNode node, string nameSpaceURI, string prefix)
        {
            return node;
        }

        /// <summary>
        /// Recursively copies node into a new node of the same kind, created in the same owner
        /// document, named nodeName without any prefix and placed in nameSpaceURI with prefix; for
        /// example, idx:History becomes History. Children keep their local names but move into the
        /// same namespace. Attributes are cloned, except those whose name contains xmlns, and only
        /// on nested nodes, because the root call passes no parent. With a parent the copy is
        /// appended to it; the root copy is returned unattached.
        /// </summary>
        public System.Xml.XmlNode CopyNodeTo(System.Xml.XmlNode node, string nodeName, string nameSpaceURI, string prefix, System.Xml.XmlNode parentNode)
        {
            if (nodeName.Contains(":"))
            {
                nodeName = nodeName.Substring(nodeName.IndexOf(":") + 1);
            }

            XmlNode newNode = node.OwnerDocument.CreateNode(node.NodeType, prefix, nodeName, nameSpaceURI);

            if ((node.Attributes != null) && (parentNode != null))
            {
                foreach (XmlAttribute attribute in node.Attributes)
                {
                    if (!attribute.Name.Contains("xmlns"))
                    {
                        XmlAttribute newattr = (XmlAttribute)attribute.Clone();
                        newNode.Attributes.Append(newattr);
                    }
                }

            }

            if (node.Value != null)
            {
                newNode.Value = node.Value;
            }

            if (parentNode != null)
            {
                parentNode.AppendChild(newNode);
            }

            if (node.ChildNodes != null)
            {
                foreach (XmlNode child in node.ChildNodes)
                {
                    CopyNodeTo(child, child.LocalName, nameSpaceURI, prefix, newNode);
                }
            }

            return newNode;
        }

        /// <summary>
        /// Gets an XmlNode for histValue from EDMD.Common.DeserializeObject, renames it to History
        /// in the idx namespace, and makes it the only node in Value.
        /// </summary>
        public void SetHistoryValue(EDMDHistory histValue)
        {
            XmlNode node = EDMD.Common.DeserializeObject(histValue);
            node = CopyNodeTo(node, "History", "http://www.ptc.com/edmd/1.0/idx", "idx", null);
            Value = new System.Xml.XmlNode[] { node};
        }

        /// <summary>
        /// Reverse of SetHistoryValue: the first node is copied out under the name EDMDHistory,
        /// with no namespace or prefix, so that ConvertNode sees a name matching the type; returns
        /// null when there are no nodes.
        /// </summary>
        public EDMDHistory GetValueAsEDMDHistory()
        {

            XmlNode node;

            if (Value != null)
            {
                node = CopyNodeTo(this.Value[0], "EDMDHistory", "", "", null);

                return EDMD.Common.ConvertNode<EDMDHistory>(node);
            }
            else
                return null;
        }

        /// <summary>
        /// Stores the history through SetHistoryValue, as XML, rather than keeping the object.
        /// </summary>
        public EDMDUserAnyProperty(bool isChanged, bool isNew, EDMDName key, EDMDHistory value)
        {
            IsChanged = isChanged;
            IsNew = isNew;
            Key = key;
            SetHistoryValue(value);
        }

    }

    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDName5))]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDName : EDMDDesignator
    {
        
        [EDMDElement("foundation")]
        public string ObjectName;

        public EDMDName() 
        {
        }

        /// <summary>
        /// SystemScope comes from EDMDDesignator.
        /// </summary>
        public EDMDName(string systemScope, string objectName)
        {
            this.SystemScope = systemScope;
            this.ObjectName = objectName;
        }
        
    }

    [EDMDType("foundation", "EDMDName")]
    public class EDMDName5 : EDMDName
    {
    }

    /// <summary>
    /// An XmlType whose namespace is named indirectly. NamespaceProperty is the name of a public
    /// property on Namespaces, read through reflection from one shared instance, so d2 maps to
    /// whatever that property returns. An unknown name makes GetProperty return null, and the
    /// constructor then throws when the attribute is read.
    /// </summary>
    public class EDMDTypeAttribute : System.Xml.Serialization.XmlTypeAttribute
    {
        private static Namespaces nSpace = new Namespaces();

        public EDMDTypeAttribute()
            : base()
        {

        }

        public EDMDTypeAttribute(string NamespaceProperty, string TypeName)
            : base()
        {
            this.TypeName = TypeName;
            this.Namespace = (string)nSpace.GetType().GetProperty(NamespaceProperty).GetValue(nSpace, null);
        }
    }

    /// <summary>
    /// Same namespace lookup as EDMDTypeAttribute, applied to a root element.
    /// </summary>
    public class EDMDRootAttribute : System.Xml.Serialization.XmlRootAttribute
    {
        private static Namespaces nSpace = new Namespaces();

        public EDMDRootAttribute()
            : base()
        {

        }

        public EDMDRootAttribute(string NamespaceProperty)
            : base()
        {
            this.Namespace = (string)nSpace.GetType().GetProperty(NamespaceProperty).GetValue(nSpace, null);
        }
    }
    
    /// <summary>
    /// Same lookup for element members; without an element name, the member name is used.
    /// </summary>
    public class EDMDElementAttribute : System.Xml.Serialization.XmlElementAttribute
    {
        private static Namespaces nSpace = new Namespaces();

        public EDMDElementAttribute()
            : base()
        {

        }

        public EDMDElementAttribute(string NamespaceProperty)
            : base()
        {
            this.Namespace = (string)nSpace.GetType().GetProperty(NamespaceProperty).GetValue(nSpace, null);
        }

        /// <summary>
        /// Gives an explicit element name for members whose XML name is fixed, such as Key or
        /// Value.
        /// </summary>
        public EDMDElementAttribute(string elementName, string NamespaceProperty)
            : base()
        {
            this.Namespace = (string)nSpace.GetType().GetProperty(NamespaceProperty).GetValue(nSpace, null);
            this.ElementName = elementName;
        }

    }
}
