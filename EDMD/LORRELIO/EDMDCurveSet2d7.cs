/*
 * Holds a set of 2D curves with a length range: the ids of its member curves in
 * DetailedGeometricModelElement, plus lower and upper bounds stored as length properties. Members
 * are added either as plain ids or from composite curves, which can be listed by their own id or
 * flattened into their member curve ids. The bounds are read back as doubles, with 0 for a missing
 * or unparsable value. EDMDCurveSet2d4, 5 and 6 carry the external, foundation and d2 type tags,
 * and their constructors all chain down to EDMDCurveSet2d4, which fills the fields.
 */
using System;
using System.Xml.Serialization;

namespace LORRELIO
{
    /// <summary>
    /// A data structure that declares a collection of curves.
    /// </summary>
	[XmlInclude(typeof(EDMDCurveSet2d4))]
	[XmlInclude(typeof(EDMDCurveSet2d5))]
	[XmlInclude(typeof(EDMDCurveSet2d6))]
	[XmlType(AnonymousType = true, IncludeInSchema = false)]
	public class EDMDCurveSet2d : EDMDExtensibleObject
	{
        /// <summary>
        /// Defines the geometric properties of a sketch element in view.
        /// </summary>
		[EDMDElement("pdm")] public String ShapeDescriptionType/*0..1*/;

        /// <summary>
        /// Establishes the minimum value of the range that describes a distance.
        /// </summary>
		[EDMDElement("d2")] public EDMDLengthProperty LowerBound/*1*/;

        /// <summary>
        /// Establishes the maximum value of the range that describes a distance.
        /// </summary>
		[EDMDElement("d2")] public EDMDLengthProperty UpperBound/*1*/;

        /// <summary>
        /// A named two-dimensional composite curve or curve segment.
        /// </summary>
		[EDMDElement("d2")] public String[] DetailedGeometricModelElement/*1..1000*/;

        /// <summary>
        /// Returns 0 when LowerBound is null, and double.TryParse also leaves 0 when Value does not
        /// parse, so a missing bound and an explicit zero look the same. Parsing follows the
        /// current culture.
        /// </summary>
        public double GetLowerBound()
        {
            double value = 0;
            if (this.LowerBound != null)
            {
                double.TryParse(this.LowerBound.Value, out value);
            }
            return value;
        }
        /// <summary>
        /// Same rule as GetLowerBound, applied to UpperBound.
        /// </summary>
        public double GetUpperBound()
        {
            double value = 0;
            if (this.UpperBound != null)
            {
                double.TryParse(this.UpperBound.Value, out value);
            }
            return value;
        }
        /// <summary>
        /// Adds each id in turn; a null array adds nothing and leaves the list as it was.
        /// </summary>
        public void AddCompositeCurves(string[] curves)
        {
            if (curves != null)
            {
                foreach (string id in curves)
                {
                    EDMD.Common.AddItem(ref this.DetailedGeometricModelElement, id, "", false);
                }
            }
        }
        /// <summary>
        /// With useCompositeCurves true, each composite contributes its own id; with false, its
        /// Curve ids are added instead. For example, composites A with Curve [E1, E2] and B with
        /// [E3] give A, B in the first case and E1, E2, E3 in the second. When flattening, a
        /// composite with a null Curve adds nothing.
        /// </summary>
        public void AddCompositeCurves(EDMDCompositeCurve[] curves, bool useCompositeCurves)
        {
            if (curves != null)
            {
                foreach (EDMDCompositeCurve comp in curves)
                {
                    if (useCompositeCurves)
                    {
                        EDMD.Common.AddItem(ref this.DetailedGeometricModelElement, comp.id, "", false);
                    }
                    else
                    {
                        if (comp.Curve != null)
                        {
                            foreach (string id in comp.Curve)
                            {
                                EDMD.Common.AddItem(ref this.DetailedGeometricModelElement, id, "", false);
                            }
                        }
                    }
                }
            }

        }

        public EDMDCurveSet2d()
            : base()
        {

        }
	}


    [EDMDType("external", "EDMDCurveSet2d")]
    public class EDMDCurveSet2d4 : EDMDCurveSet2d
    {
        public EDMDCurveSet2d4()
            : base()
        {

        }
        /// <summary>
        /// Stores the elements array reference directly instead of adding ids one by one; a null
        /// array leaves the list null.
        /// </summary>
        public EDMDCurveSet2d4(string id, string shapeDescriptionType, double lowerBound, double upperBound, EDMDBase.UnitsEnum units, string[] elements)
            : base()
        {
            this.id = id;
            this.ShapeDescriptionType = shapeDescriptionType;
            // Both bounds are built with the one units value passed in.
            this.LowerBound = new EDMDLengthProperty(lowerBound, units);
            this.UpperBound = new EDMDLengthProperty(upperBound, units);
            this.DetailedGeometricModelElement = elements;
        }

        /// <summary>
        /// Builds the member list by the same rule as AddCompositeCurves(EDMDCompositeCurve[],
        /// bool), so elements and useCompositeCurves behave as described there.
        /// </summary>
        public EDMDCurveSet2d4(string id, string shapeDescriptionType, double lowerBound, double upperBound, EDMDBase.UnitsEnum units, EDMDCompositeCurve[] elements, bool useCompositeCurves)
            : base()
        {
            this.id = id;
            this.ShapeDescriptionType = shapeDescriptionType;
            this.LowerBound = new EDMDLengthProperty(lowerBound, units);
            this.UpperBound = new EDMDLengthProperty(upperBound, units);
            if (elements != null)
            {
                foreach (EDMDCompositeCurve comp in elements)
                {
                    if (useCompositeCurves)
                    {
                        EDMD.Common.AddItem(ref this.DetailedGeometricModelElement, comp.id, "", false);
                    }
                    else
                    {
                        if (comp.Curve != null)
                        {
                            foreach (string curveId in comp.Curve)
                            {
                                EDMD.Common.AddItem(ref this.DetailedGeometricModelElement, curveId, "", false);
                            }
                        }
                    }
                }
            }

        }
    }

    [EDMDType("foundation", "EDMDCurveSet2d")]
    public class EDMDCurveSet2d5 : EDMDCurveSet2d4
    {
        public EDMDCurveSet2d5()
            : base()
        {

        }
        /// <summary>
        /// Passes every argument through unchanged; this class adds only the foundation tag.
        /// </summary>
        public EDMDCurveSet2d5(string id, string shapeDescriptionType, double lowerBound, double upperBound, EDMDBase.UnitsEnum units, string[] elements)
            : base(id, shapeDescriptionType, lowerBound, upperBound, units, elements)
        {

        }

        public EDMDCurveSet2d5(string id, string shapeDescriptionType, double lowerBound, double upperBound, EDMDBase.UnitsEnum units, EDMDCompositeCurve[] elements, bool useCompositeCurves)
            : base(id, shapeDescriptionType, lowerBound, upperBound, units, elements, useCompositeCurves)
        {

        }
    }

    /// <summary>
    /// Adds only the d2 tag; both parameterised constructors forward to EDMDCurveSet2d5.
    /// </summary>
    [EDMDType("d2", "EDMDCurveSet2d")]
    public class EDMDCurveSet2d6 : EDMDCurveSet2d5
    {
        public EDMDCurveSet2d6(string id, string shapeDescriptionType, double lowerBound, double upperBound, EDMDBase.UnitsEnum units, string[] elements)
            : base(id, shapeDescriptionType, lowerBound, upperBound, units, elements)
        {

        }

        public EDMDCurveSet2d6(string id, string shapeDescriptionType, double lowerBound, double upperBound, EDMDBase.UnitsEnum units, EDMDCompositeCurve[] elements, bool useCompositeCurves)
            : base(id, shapeDescriptionType, lowerBound, upperBound, units, elements, useCompositeCurves)
        {

        }
        public EDMDCurveSet2d6() : base() { }
    }
}
