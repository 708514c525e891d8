/*
 * Models an assembly component as an item shape that also carries a component type string, written
 * as a pdm element. XmlInclude registers the two tagged subclasses so XmlSerializer accepts either
 * one wherever the base type is declared.
 */
using cwUDTDEF;
using System.Xml.Serialization;


namespace EDMD
{
	[XmlType(AnonymousType=true, IncludeInSchema=false)]
	[XmlInclude(typeof(EDMDAssemblyComponent5)), XmlInclude(typeof(EDMDAssemblyComponent9))]
	public class EDMDAssemblyComponent : EDMDItemShape
	{
		[EDMDElement("pdm")]
		public string AssemblyComponentType;

		public EDMDAssemblyComponent()
		{
		}

		public EDMDAssemblyComponent(string id, string shape, string compType)
		{
			this.id = id;
			this.ShapeElement = shape;
			this.AssemblyComponentType = compType;
		}

		public EDMDAssemblyComponent(EDMDFunctionalItemShape shape)
		{
			id = shape.id;
			IsAttributeChanged = shape.IsAttributeChanged;
			Name = shape.Name;
			ShapeElement = shape.ShapeElement;
			UserProperty = shape.UserProperty;
			Description = shape.Description;
			DisplayDescription = shape.DisplayDescription;
			// A functional item shape is always turned into a mechanical component, so
			// IsMechanical, which compares the exact string and is case-sensitive, returns true
			// for the result.
			AssemblyComponentType = "MechanicalComponent";
		}

		public bool IsMechanical()
		{
			return AssemblyComponentType == "MechanicalComponent";
		}
	}
}
