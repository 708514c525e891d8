/*
 * Describes a keep-out constraint with a purpose and a shape, and maps the purpose to a UDT
 * component type. ToUDTGeometryType returns that same mapping.
 */
using cwUDTDEF;
using System;
using System.Xml.Serialization;


namespace EDMD
{
	[System.Xml.Serialization.XmlType(AnonymousType = true, IncludeInSchema = false)]
	[XmlInclude(typeof(EDMDKeepOut5)), XmlInclude(typeof(EDMDKeepOut9))]
	public class EDMDKeepOut : EDMDKeepConstraint
	{
		public EDMDKeepOut(string id, string name, string purpose, string shapeElement)
		{
			this.id = id;
			this.ShapeElement = shapeElement;
			this.Purpose = purpose;
			this.Name = name;
		}

		public EDMDKeepOut()
		{
		}

		public clsBaseComponent.ComponentType ToUDTKeepoutType()
		{
			var componentType = clsBaseComponent.ComponentType.eKeep_Out;
			if (Purpose != "")
			{
				// Purpose is matched without regard to case, so "via" gives eViaKeepOut.
				// "COMPONENTPLACEMENT", empty and unrecognized purposes all give eKeep_Out. Only
				// the empty string is screened, so Purpose must be non-null here.
				string text = Purpose.ToUpper();
				switch (text)
				{
				case "ROUTE":
					componentType = clsBaseComponent.ComponentType.eRouteKeepOut;
					break;
				case "COMPONENTPLACEMENT":
					componentType = clsBaseComponent.ComponentType.eKeep_Out;
					break;
				case "VIA":
					componentType = clsBaseComponent.ComponentType.eViaKeepOut;
					break;
				case "TRACE":
					componentType = clsBaseComponent.ComponentType.eTraceKeepOut;
					break;
				case "TESTPOINT":
					componentType = clsBaseComponent.ComponentType.eTestKeepOut;
					break;
				default:
					componentType = clsBaseComponent.ComponentType.eKeep_Out;
					break;
				}
			}
			return componentType;
		}

		public clsBaseComponent.ComponentType ToUDTGeometryType()
		{
			return ToUDTKeepoutType();
		}
	}
}
