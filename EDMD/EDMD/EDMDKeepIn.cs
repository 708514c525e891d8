/*
 * Describes a keep-in constraint with a purpose and a shape, and maps it to a UDT component type.
 * A purpose of "ROUTE", in any case, gives eRouteKeepIn; every other purpose, including empty,
 * gives eKeep_In.
 */
using cwUDTDEF;
using System;
using System.Xml.Serialization;


namespace EDMD
{
	[System.Xml.Serialization.XmlType(AnonymousType = true, IncludeInSchema = false)]
	[XmlInclude(typeof(EDMDKeepIn5)), XmlInclude(typeof(EDMDKeepIn9))]
	public class EDMDKeepIn : EDMDKeepConstraint
	{
		public EDMDKeepIn()
		{
		}

		public EDMDKeepIn(string id, string name, string purpose, string shapeElement)
		{
			this.id = id;
			this.ShapeElement = shapeElement;
			this.Purpose = purpose;
			this.Name = name;
		}

		public clsBaseComponent.ComponentType ToUDTKeepoutType()
		{
			clsBaseComponent.ComponentType result = clsBaseComponent.ComponentType.eKeep_In;
			// Only the empty string is checked, so Purpose must be non-null before ToUpper is
			// called. ToUDTGeometryType repeats exactly the same mapping.
			if (Purpose != "")
			{
				if (Purpose.ToUpper() == "ROUTE")
				{
					result = clsBaseComponent.ComponentType.eRouteKeepIn;
				}
				else
				{
					result = clsBaseComponent.ComponentType.eKeep_In;
				}
			}
			return result;
		}

		public clsBaseComponent.ComponentType ToUDTGeometryType()
		{
			var componentType = clsBaseComponent.ComponentType.eKeep_In;
			if (Purpose != "")
			{
				if (Purpose.ToUpper() == "ROUTE")
				{
					componentType = clsBaseComponent.ComponentType.eRouteKeepIn;
				}
				else
				{
					componentType = clsBaseComponent.ComponentType.eKeep_In;
				}
			}
			return componentType;
		}
	}
}
