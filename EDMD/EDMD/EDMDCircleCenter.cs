/*
 * Models a circle by its diameter, an optional thickness and a centre point referenced by id. When
 * the circle is built from a point object, it registers itself on that point, so a later SetId on
 * the point changes what Center reports. ToLineSegment resolves the centre id against a point
 * array and copies the circle's name onto the owning component when one is set. It then hands off
 * to the point's circle conversion, which adds a metric segment.
 */
using System.Xml.Serialization;
using cwUDTDEF;
namespace EDMD
{
    [XmlInclude(typeof(EDMDCircleCenter5))]
    [XmlInclude(typeof(EDMDCircleCenter6))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDCircleCenter : EDMDExtensibleObject
    {
        [EDMDElement("d2")]
        public EDMDLengthProperty Thickness;

        [EDMDElement("d2")]
        public EDMDLengthProperty Diameter;

        public void SetThickness(double thickness, EDMDBase.UnitsEnum units)
        {
            this.Thickness = new EDMDLengthProperty(thickness, units);
        }
        public double GetThickness()
        {
            double val = 0;
            if (this.Thickness != null)
            {
                double.TryParse(this.Thickness.Value, out val);
            }
            return val;
        }

        EDMDCartesianPoint moCenter;

        string mCenter = "";

        /// <summary>
        /// The getter reports the linked centre point's current id when one is linked, else the id
        /// read from XML; the setter fills only that fallback.
        /// </summary>
        [EDMDElement("d2")]
        public string Center
        {
            get
            {
                if (this.moCenter != null)
                    return moCenter.id;
                else
                    return mCenter;
            }
            set
            {
                this.mCenter = value;
            }
        }
        public EDMDCircleCenter()
        {
        }
        public EDMDCircleCenter(EDMDCartesianPoint centrePoint,
                                double diameter,
                                EDMDBase.UnitsEnum units)
        {
            this.moCenter = centrePoint;
            this.Diameter = new EDMDLengthProperty(diameter, units);
            centrePoint.SetCircle(this);
        }

        public clsLineSegment ToLineSegment(clsExtrusion ext,
                                            EDMDCartesianPoint[] pts,
                                            double offsetX,
                                            double offsetY,
                                            EDMDBase.UnitsEnum units)
        {
            // Returns null without adding a segment when the centre id matches no point in pts.
            EDMDCartesianPoint centrePoint =
            EDMDDataSetBody.GetPointById(this.Center, pts);
            if (centrePoint != null)
            {
                // The name is copied only when it is non-empty and the extrusion has both a parent
                // geometry and a parent component.
                if (!string.IsNullOrEmpty(this.Name) &&
                    ext.parentGeometry != null &&
                    ext.parentGeometry.parentComponent != null)
                {
                    ext.parentGeometry.parentComponent.Name = this.Name;
                }
                return centrePoint.ToLineSegment(ext, this, offsetX, offsetY, units);
            }
            else
            {
                return null;
            }
        }
    }
    [EDMDType("foundation", "EDMDCircleCenter")]
    public class EDMDCircleCenter5 : EDMDCircleCenter
    {
        public EDMDCircleCenter5() : base() { }
    }
    [EDMDType("d2", "EDMDCircleCenter")]
    public class EDMDCircleCenter6 : EDMDCircleCenter
    {
        public EDMDCircleCenter6() : base() { }
    }
}
