using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace LORRELIO
{
    /// <summary>
    /// An instance of a curve that is composed of a sequence of points, used to create arbitrary (unnatural) geometry. Unlike EDMDLine or EDMDParabola, there is no schema-enforced regularity of the vertices.
    /// </summary>
	[XmlInclude(typeof(EDMDPolyLine5))]
	[XmlInclude(typeof(EDMDPolyLine6))]
	[XmlType(AnonymousType = true, IncludeInSchema = false)]
	public class EDMDPolyLine : EDMDExtensibleObject
	{
        /// <summary>
        /// List of points that compose the polyline. The polyline shall not cross itself.
        /// </summary>
		[EDMDElement("d2")] public String[] Point/*2..*/;

        /// <summary>
        /// UnitValue of a dimensional property.
        /// </summary>
		[EDMDElement("d2")] public EDMDLengthProperty Thickness/*1*/;
        /// <summary>
        /// Points are appended in order, and the schema expects at least two.
        /// </summary>
        public void AddPoint(string point)
        {
            EDMD.Common.AddItem(ref Point, point, "", false);
        }

        public void SetThickness(double thickness, EDMDBase.UnitsEnum units)
        {
            this.Thickness = new EDMDLengthProperty(thickness, units);
        }

        /// <summary>
        /// A missing or unparsable thickness is read as 0.
        /// </summary>
        public double GetThickness()
        {
            double value = 0;
            if (this.Thickness != null)
            {
                double.TryParse(this.Thickness.Value, out value);
            }
            return value;
        }

        public EDMDPolyLine()
            : base()
        {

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
