/*
 * Describes a shape element: its type string, the id of the curve set that defines its outline, an
 * inversion flag and an optional transformation. The curve set itself is linked only by id. It is
 * either resolved later from an array with GetDefiningShapeCurveSet or created together with the
 * element by Create. Either way it is cached in a field that XmlSerializer skips. The nested enum
 * lists the shape element type names, each carrying its text in a StringValue attribute.
 */
using System.Xml.Serialization;

namespace LORRELIO
{
    [XmlInclude(typeof(EDMDShapeElement5))]
    [XmlInclude(typeof(EDMDShapeElement9))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDShapeElement : EDMDExtensibleObject
    {
        /// <summary>
        /// Cache of the resolved curve set, filled by GetDefiningShapeCurveSet or Create. XmlIgnore
        /// keeps it out of the serialized element, which refers to the curve set only through
        /// DefiningShape.
        /// </summary>
        [XmlIgnore]
        public EDMDCurveSet2d DefiningShapeCurveSetObj;

        /// <summary>
        /// Each member's StringValue equals its own name. StringEnum.GetStringValue reads it, as
        /// Create does, to produce the text stored in ShapeElementType.
        /// </summary>
        public enum EDMDShapeElementTypeEnum
        {
            [StringValue("NonFeatureShapeElement")]
            NonFeatureShapeElement,
            [StringValue("FeatureShapeElement")]
            FeatureShapeElement,
            [StringValue("PartFeature")]
            PartFeature,
            [StringValue("PartMountingFeature")]
            PartMountingFeature,
            [StringValue("ComponentTerminationPassageTemplateTerminal")]
            ComponentTerminationPassageTemplateTerminal,
            [StringValue("ComponentTerminationPassageTemplateInterfaceTerminal")]
            ComponentTerminationPassageTemplateInterfaceTerminal,
            [StringValue("ComponentTerminationPassageTemplateJoinTerminal")]
            ComponentTerminationPassageTemplateJoinTerminal,
            [StringValue("PrintedPartCrossSectionTemplateTerminal")]
            PrintedPartCrossSectionTemplateTerminal,
            [StringValue("PrintedPartTemplateInterfaceTerminal")]
            PrintedPartTemplateInterfaceTerminal,
            [StringValue("PrintedPartTemplateJoinTerminal")]
            PrintedPartTemplateJoinTerminal,
            [StringValue("StructuredPrintedPartTemplateTerminal")]
            StructuredPrintedPartTemplateTerminal,
            [StringValue("PrintedPartTemplateTerminal")]
            PrintedPartTemplateTerminal,
            [StringValue("PartToolingFeature")]
            PartToolingFeature,
            [StringValue("FiducialPartFeature")]
            FiducialPartFeature,
            [StringValue("ThermalFeature")]
            ThermalFeature,
            [StringValue("TestPointPartFeature")]
            TestPointPartFeature,
            [StringValue("ConnectionZone")]
            ConnectionZone,
            [StringValue("ComponentTerminal")]
            ComponentTerminal,
            [StringValue("BareDieComponentTerminal")]
            BareDieComponentTerminal,
            [StringValue("Land")]
            Land,
            [StringValue("Package")]
            Package,
            [StringValue("PackageTerminal")]
            PackageTerminal,
            [StringValue("ViaTerminal")]
            ViaTerminal,
            [StringValue("PlacementGroupArea")]
            PlacementGroupArea,
            [StringValue("UserAreaLayer")]
            UserAreaLayer,
        }

        [EDMDElement("pdm")]
        public string ShapeElementType;
        /// <summary>
        /// Holds the id of an EDMDCurveSet2d, compared with cs.id when resolving.
        /// </summary>
        [EDMDElement("pdm")]
        public string DefiningShape;
        [EDMDElement("pdm")]
        public bool Inverted;
        [EDMDElement("pdm")]
        public EDMDTransformation ShapeDescriptionTransformation;

        /// <summary>
        /// Scans the whole array without stopping, so if several curve sets share the id, the last
        /// one is cached. When the array is null or nothing matches, the previously cached value is
        /// returned unchanged, which may be null.
        /// </summary>
        public EDMDCurveSet2d GetDefiningShapeCurveSet(EDMDCurveSet2d[] csArr)
        {
            if (null != csArr)
            {
                foreach (var cs in csArr)
                {
                    if(cs.id == this.DefiningShape)
                    {
                        this.DefiningShapeCurveSetObj = cs;
                    }
                }
            }

            return this.DefiningShapeCurveSetObj;
        }

        public EDMDShapeElement() { }

        public EDMDShapeElement(string id, string shapeElementType, string definingShape)
        {
            this.id = id;
            this.ShapeElementType = shapeElementType;
            this.DefiningShape = definingShape;
        }

        /// <summary>
        /// Always makes a FeatureShapeElement whose DefiningShape is the id plus "_CURVESET", so
        /// "KO_1" gives "KO_1_CURVESET". With withCurveSet, a new curve set is cached on the
        /// element, carrying that same id and lower and upper bounds zMin and zMax in the given
        /// units. GetDefiningShapeCurveSet then returns it even when no array entry matches.
        /// </summary>
        public static EDMDShapeElement Create(string id, double zMin, double zMax, UnitsEnum units, bool withCurveSet)
        {
            EDMDShapeElement retVal = new EDMDShapeElement(id, StringEnum.GetStringValue(EDMDShapeElementTypeEnum.FeatureShapeElement), id + "_CURVESET");
            if (true == withCurveSet)
            {
                retVal.DefiningShapeCurveSetObj = new EDMDCurveSet2d();
                retVal.DefiningShapeCurveSetObj.id = retVal.DefiningShape;
                retVal.DefiningShapeCurveSetObj.LowerBound = new EDMDLengthProperty(zMin, units);
                retVal.DefiningShapeCurveSetObj.UpperBound = new EDMDLengthProperty(zMax, units);
            }

            return retVal;
        }


    }

    /// <summary>
    /// Empty subclasses tagging the element as "foundation" or "pdm"; the pdm one inherits from the
    /// foundation one.
    /// </summary>
    [EDMDType("foundation", "EDMDShapeElement")]
    public class EDMDShapeElement5 : EDMDShapeElement
    {
    }

    [EDMDType("pdm", "EDMDShapeElement")]
    public class EDMDShapeElement9 : EDMDShapeElement5
    {
    }

}
