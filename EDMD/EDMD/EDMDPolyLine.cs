/*
 * Stores a polyline as an ordered list of point ids plus an optional thickness, with foundation
 * and d2 subclasses supplying the XML type names. Points are held as id strings rather than
 * objects; EDMDCompositeCurve.GetPoints resolves them by id.
 */
using System.Xml.Serialization;

namespace EDMD
{
    [XmlInclude(typeof(EDMDPolyLine5))]
    [XmlInclude(typeof(EDMDPolyLine6))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDPolyLine : EDMDExtensibleObject
    {

        [EDMDElement("d2")]
        public string[] Point;

        [EDMDElement("d2")]
        public EDMDLengthProperty Thickness;

        public void AddPoint(string point)
        {
            Common.AddItem(ref this.Point, point, "");
        }
        public void SetThickness(double thickness, EDMDBase.UnitsEnum units)
        {
            this.Thickness = new EDMDLengthProperty(thickness, units);
        }

        /// <summary>
        /// Returns 0 when no thickness is set or when its text does not parse.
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
    }

    [EDMDType("foundation", "EDMDPolyLine")]
    public class EDMDPolyLine5 : EDMDPolyLine
    {
        public EDMDPolyLine5()
            : base()
        {
        }
    }
    [EDMDType("d2", "EDMDPolyLine")]
    public class EDMDPolyLine6 : EDMDPolyLine5
    {
        public EDMDPolyLine6()
            : base()
        {
        }
    }
}
