/*
 * Describes an arc by its start and end points and its included angle, with an optional thickness;
 * subclasses supply the XML type names for the d2 and prop namespaces and for EDMDArc. Each
 * endpoint is kept both as a linked point object and as an id string. The serialized StartPoint
 * and EndPoint report the linked point's id when one is linked. Linking a point also tells that
 * point which arc it starts or ends, so EDMDCartesianPoint.SetId can keep the arc's id text in
 * step.
 */
using System;
using System.Xml.Serialization;
namespace EDMD
{
    [XmlInclude(typeof(EDMDAngleProperty6))]
    [XmlInclude(typeof(EDMDAngleProperty10))]
    [XmlInclude(typeof(EDMDArc))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDAngleProperty : EDMDObject
    {
        [EDMDElement("d2")]
        public EDMDLengthProperty Thickness;

        [EDMDElement("d2")]
        public EDMDArcProperty IncludeAngle;

        EDMDCartesianPoint moStartPoint;

        EDMDCartesianPoint moEndPoint;

        public void SetThickness(double thickness, EDMDBase.UnitsEnum units)
        {
            this.Thickness = new EDMDLengthProperty(thickness, units);
        }
        /// <summary>
        /// Returns 0 when no thickness is set or its text does not parse.
        /// </summary>
        public double GetThickness()
        {
            double val = 0;
            if (this.Thickness != null)
            {
                double.TryParse(this.Thickness.Value, out val);
            }
            return val;
        }

        string mStartPoint = "";

        /// <summary>
        /// The getter prefers the linked point's current id and falls back to the id read from XML;
        /// the setter fills only that fallback, so a linked point wins.
        /// </summary>
        [EDMDElement("d2")]
        public string StartPoint
        {
            get
            {
                if (this.moStartPoint != null)
                    return moStartPoint.id;
                else return mStartPoint;
            }
            set
            {
                this.mStartPoint = value;
            }
        }

        string mEndPoint = "";

        [EDMDElement("d2")]
        public string EndPoint
        {
            get
            {
                if (moEndPoint != null)
                    return moEndPoint.id;
                else return mEndPoint;
            }
            set
            {
                this.mEndPoint = value;
            }
        }

        public EDMDCartesianPoint GetStartPoint()
        {
            return moStartPoint;
        }
        public EDMDCartesianPoint GetEndPoint()
        {
            return moEndPoint;
        }

        /// <summary>
        /// Links both ways: the point learns that it ends this arc, so endpt must not be null.
        /// </summary>
        public void SetEndPoint(EDMDCartesianPoint endpt)
        {
            moEndPoint = endpt;
            endpt.SetEndArc(this);
        }
        public void SetStartPoint(EDMDCartesianPoint startpt)
        {
            moStartPoint = startpt;
            startpt.SetStartArc(this);
        }

        public EDMDAngleProperty()
        {
        }

        /// <summary>
        /// Compares only endpoint positions and ignores angle and thickness. It returns false
        /// unless both arcs have both endpoints linked as objects, so arcs that hold only id
        /// strings never compare equal.
        /// </summary>
        public bool Equals(EDMDAngleProperty arc)
        {
            return
            (arc.moStartPoint != null && arc.moEndPoint != null &&
            this.moStartPoint != null && this.moEndPoint != null &&
            (this.moStartPoint.Equals(arc.moStartPoint) &&
                this.moEndPoint.Equals(arc.moEndPoint)));

        }

        /// <summary>
        /// Stores the angle in angUnits, leaves thickness unset, and links the start and end points
        /// back to this arc.
        /// </summary>
        public EDMDAngleProperty(EDMDCartesianPoint startPoint,
                            EDMDCartesianPoint endPoint, double includeAngle,
                            EDMDBase.AngularUnitsEnum angUnits)
        {
            this.IncludeAngle = new EDMDArcProperty(includeAngle, angUnits);
            this.moStartPoint = startPoint;
            this.moEndPoint = endPoint;
            startPoint.SetStartArc(this);
            endPoint.SetEndArc(this);
        }
    }
    [EDMDType("d2", "EDMDAngleProperty")]
    public class EDMDAngleProperty6 : EDMDAngleProperty
    {
        public EDMDAngleProperty6() : base() { }
    }
    [EDMDType("prop", "EDMDAngleProperty")]
    public class EDMDAngleProperty10 : EDMDAngleProperty
    {
        public EDMDAngleProperty10() : base() { }
    }
    [EDMDType("d2", "EDMDArc")]
    public class EDMDArc : EDMDAngleProperty
    {
        public EDMDArc()
            : base()
        {
        }
    }
}
