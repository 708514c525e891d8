/*
 * Keep-in constraint that maps its Purpose text to a placement or routing keep-in component type.
 */
#region Using Directives
using System;
using System.Xml.Serialization;
#endregion
namespace EDMD3X
{
	/// <summary>
	/// Common class to represent EDMDSchemaType.EDMDKeepIn.
	/// </summary>
	[XmlInclude(typeof(EDMDKeepIn5))]
	[XmlInclude(typeof(EDMDKeepIn9))]
	[System.Xml.Serialization.XmlType(AnonymousType=true, IncludeInSchema=false)]
	public class EDMDKeepIn : EDMDKeepConstraint
	{

	public EDMDKeepIn()
	{
	}

	/// <summary>
	/// Sets only the id, name, purpose and shape element id.
	/// </summary>
	public EDMDKeepIn(string id, string name, string purpose, string shapeElement)
	  {
		this.id = id;
		this.ShapeElement = shapeElement;
		this.Purpose = purpose;
		this.Name = name;
	  }

	/// <summary>
	/// Defaults to KEEPIN_AREA_PLACE. Only a Purpose equal to cnRoute after upper-casing gives
	/// KEEPIN_AREA_ROUTE; empty or any other text stays placement.
	/// </summary>
	public cwUDTDEF.clsBaseComponent.ComponentType ToUDTKeepoutType()
	{
	  cwUDTDEF.clsBaseComponent.ComponentType udt = cwUDTDEF.clsBaseComponent.ComponentType.KEEPIN_AREA_PLACE;
	  if (Purpose != "")
	  {

		if (Purpose.ToUpper() == cwUDTDEF.clsCommonBoardDefs.cnRoute)
		{
		  udt = cwUDTDEF.clsBaseComponent.ComponentType.KEEPIN_AREA_ROUTE;
		}
		else
		{
		  udt = cwUDTDEF.clsBaseComponent.ComponentType.KEEPIN_AREA_PLACE;
		}
	  }

	  return udt;

	}
	/// <summary>
	/// Gives the same result as ToUDTKeepoutType for every Purpose, by the same comparison.
	/// </summary>
	public  cwUDTDEF.clsBaseComponent.ComponentType ToUDTGeometryType()
	{
	  cwUDTDEF.clsBaseComponent.ComponentType udt = cwUDTDEF.clsBaseComponent.ComponentType.KEEPIN_AREA_PLACE;
	  if (Purpose != "")
	  {

		  if (Purpose.ToUpper() == cwUDTDEF.clsCommonBoardDefs.cnRoute)
		  {
			  udt = cwUDTDEF.clsBaseComponent.ComponentType.KEEPIN_AREA_ROUTE;
		  }
		  else
		  {
			  udt = cwUDTDEF.clsBaseComponent.ComponentType.KEEPIN_AREA_PLACE;
		  }
	  }

	  return udt;
	}
	}
	
	/// <summary>
	/// Variant tagged for the foundation namespace.
	/// </summary>
	[EDMDType("foundation", "EDMDKeepIn")]
	public class EDMDKeepIn5 : EDMDKeepIn { }

	/// <summary>
	/// Variant tagged for the pdm namespace, derived from the foundation variant.
	/// </summary>
	[EDMDType("pdm", "EDMDKeepIn")]
	public class EDMDKeepIn9 : EDMDKeepIn5 { }
}
