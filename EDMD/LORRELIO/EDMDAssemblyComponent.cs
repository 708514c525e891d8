/*
 * Models an assembly component as an item shape that also carries a component-type string. It can
 * be built from explicit values, or converted from a functional item shape, in which case it
 * always counts as mechanical. The two empty subclasses give the same data a "foundation" or "pdm"
 * type tag. XmlInclude lets XmlSerializer write them through the base type.
 */
using System.Xml.Serialization;

namespace LORRELIO
{
    [XmlInclude(typeof(EDMDAssemblyComponent5))]
    [XmlInclude(typeof(EDMDAssemblyComponent9))]

    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDAssemblyComponent : EDMDItemShape
    {
        [EDMDElement("pdm")]
        public string AssemblyComponentType;

        public EDMDAssemblyComponent() { }

        public EDMDAssemblyComponent(string id, string shape, string compType)
        {
            this.id = id;
            ShapeElement = shape;
            AssemblyComponentType = compType;
        }

        /// <summary>
        /// Copies identity, change flag, name, shape reference, user properties and both
        /// descriptions from the functional shape, then sets the type string that IsMechanical
        /// tests for.
        /// </summary>
        public EDMDAssemblyComponent(EDMDFunctionalItemShape shape)
        {
            this.id = shape.id;
            this.IsAttributeChanged = shape.IsAttributeChanged;
            this.Name = shape.Name;
            ShapeElement = shape.ShapeElement;
            UserProperty = shape.UserProperty;
            base.Description = shape.Description;
            base.DisplayDescription = shape.DisplayDescription;
            AssemblyComponentType = "MechanicalComponent";
        }
        /// <summary>
        /// Exact, case-sensitive match, so null or any other spelling is not mechanical.
        /// </summary>
        public bool IsMechanical()
        {
            return this.AssemblyComponentType == "MechanicalComponent";
        }
    }

    [EDMDType("foundation", "EDMDAssemblyComponent")]
    public class EDMDAssemblyComponent5 : EDMDAssemblyComponent
    { }

    [EDMDType("pdm", "EDMDAssemblyComponent")]
    public class EDMDAssemblyComponent9 : EDMDAssemblyComponent5
    { }

}
