/*
 * Keep-out constraint that maps its Purpose text to a route, via, trace, test point or general
 * keepout component type.
 */
#region Using Directives
using System;
using System.Xml.Serialization;
#endregion
namespace EDMD3X
{
  [XmlInclude(typeof(EDMDKeepOut5))]
  [XmlInclude(typeof(EDMDKeepOut9))]
  [System.Xml.Serialization.XmlType(AnonymousType = true, IncludeInSchema = false)]
  public class EDMDKeepOut : EDMDKeepConstraint
  {

	/// <summary>
	/// Sets only the id, name, purpose and shape element id.
	/// </summary>
	public EDMDKeepOut(string id, string name,  string purpose, string shapeElement)
	{
	  this.id = id;
	  this.ShapeElement = shapeElement;
	  this.Purpose = purpose;
	  this.Name = name;
	}

	  public EDMDKeepOut()
	  {
	  }

	  /// <summary>
	  /// Purpose is upper-cased and matched against the board definition constants. An empty
	  /// Purpose, cnComponentPlacement and unmatched text all give the general KEEPOUT_AREA.
	  /// </summary>
	  public cwUDTDEF.clsBaseComponent.ComponentType ToUDTKeepoutType()
	{
	  cwUDTDEF.clsBaseComponent.ComponentType udt = cwUDTDEF.clsBaseComponent.ComponentType.KEEPOUT_AREA;
	  if (Purpose != "")
	  {

		switch (Purpose.ToUpper())
		{
		  case cwUDTDEF.clsCommonBoardDefs.cnRoute:
			{
			  udt = cwUDTDEF.clsBaseComponent.ComponentType.KEEPOUT_AREA_ROUTE;
			  break;
			}

		  case cwUDTDEF.clsCommonBoardDefs.cnComponentPlacement:
			{
			  udt = cwUDTDEF.clsBaseComponent.ComponentType.KEEPOUT_AREA;
			  break;
			}

		  case cwUDTDEF.clsCommonBoardDefs.cnVia:
			{
			  udt = cwUDTDEF.clsBaseComponent.ComponentType.KEEPOUT_AREA_VIA;
			  break;
			}
		  case cwUDTDEF.clsCommonBoardDefs.cnTrace:
			{
			  udt = cwUDTDEF.clsBaseComponent.ComponentType.KEEPOUT_AREA_TRACE;
			  break;
			}
		  case cwUDTDEF.clsCommonBoardDefs.cnTestPoint:
			{
			  udt = cwUDTDEF.clsBaseComponent.ComponentType.KEEPOUT_AREA_TEST_POINT;
			  break;
			}

		  // Unknown purposes fall back to the general keepout rather than failing.
		  default:
			{
			  udt = cwUDTDEF.clsBaseComponent.ComponentType.KEEPOUT_AREA;
			  break;
			}
		}
	  }

	  return udt;

  }
	  /// <summary>
	  /// Same mapping as ToUDTKeepoutType, giving this type the same pair of methods as EDMDKeepIn.
	  /// </summary>
	  public  cwUDTDEF.clsBaseComponent.ComponentType ToUDTGeometryType()
	  {
		  return ToUDTKeepoutType();
	  }
  }
  
  /// <summary>
  /// Variant tagged for the foundation namespace.
  /// </summary>
  [EDMDType("foundation", "EDMDKeepOut")]
  public class EDMDKeepOut5 : EDMDKeepOut { }

  /// <summary>
  /// Variant tagged for the pdm namespace, derived from the foundation variant.
  /// </summary>
  [EDMDType("pdm", "EDMDKeepOut")]
  public class EDMDKeepOut9 : EDMDKeepOut5 { }
}
