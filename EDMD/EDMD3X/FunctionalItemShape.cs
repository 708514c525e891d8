/*
 * Defines three serializable shape types for the exchange format, each with subclasses tagged for
 * the foundation and pdm namespaces. EDMDAssemblyComponent is an item shape with a component type;
 * it can be built from an EDMDFunctionalItemShape, which marks it mechanical. EDMDShapeElement
 * points to its geometry through DefiningShape, the id of a curve set. That curve set is either
 * resolved from a list by GetDefiningShapeCurveSet or built alongside the element by Create.
 * EDMDFunctionalItemShape maps its type text to a room or keepout component type.
 */
#region Using Directives
using System;
using System.Xml.Serialization;
using System.Xml;
#endregion
namespace EDMD3X
{
    /// <summary>
    /// XmlInclude registers the foundation and pdm variants so XmlSerializer can read and write
    /// them in place of this type.
    /// </summary>
    [XmlInclude(typeof(EDMDAssemblyComponent5))]
    [XmlInclude(typeof(EDMDAssemblyComponent9))]
    [System.Xml.Serialization.XmlType(AnonymousType=true, IncludeInSchema=false)]
public class EDMDAssemblyComponent : EDMDItemShape
  {
    /// <summary>
    /// Compared with cnMechanicalComponent by IsMechanical.
    /// </summary>
    [EDMDElement("pdm")]    
    public string AssemblyComponentType;

    /// <summary>
    /// Parameterless constructor for XmlSerializer.
    /// </summary>
    public EDMDAssemblyComponent()
    {
    }

    public EDMDAssemblyComponent(string id, string shape, string compType)
    {
      this.id = id;
      this.ShapeElement = shape;
      this.AssemblyComponentType = compType;
    }

    /// <summary>
    /// Copies the shape's fields into a new component and sets its type to mechanical. UserProperty
    /// is assigned by reference, so both objects share one array until either one replaces it.
    /// </summary>
    public EDMDAssemblyComponent(EDMDFunctionalItemShape shape)
    {
      this.id = shape.id;
      this.IsAttributeChanged = shape.IsAttributeChanged;
      this.Name = shape.Name;
      this.ShapeElement = shape.ShapeElement;
      this.UserProperty = shape.UserProperty;
      this.Description = shape.Description;
      this.DisplayDescription = shape.DisplayDescription;
      this.AssemblyComponentType = cwUDTDEF.clsCommonBoardDefs.cnMechanicalComponent;
    }

    /// <summary>
    /// True only for an exact match with cnMechanicalComponent; null or any other text gives false.
    /// </summary>
    public bool IsMechanical()
    {
      return (AssemblyComponentType == cwUDTDEF.clsCommonBoardDefs.cnMechanicalComponent);
    }

  }
			
			  /// <summary>
			  /// Variant tagged for the foundation namespace.
			  /// </summary>
			  [EDMDType("foundation", "EDMDAssemblyComponent")]
  public class EDMDAssemblyComponent5 : EDMDAssemblyComponent { }

  /// <summary>
  /// Variant tagged for the pdm namespace, derived from the foundation variant.
  /// </summary>
  [EDMDType("pdm", "EDMDAssemblyComponent")]
  public class EDMDAssemblyComponent9 : EDMDAssemblyComponent5 { }

/// <summary>
/// Shape element whose geometry is the curve set named by DefiningShape.
/// </summary>
[XmlInclude(typeof(EDMDShapeElement5))]
  [XmlInclude(typeof(EDMDShapeElement9))]
  [System.Xml.Serialization.XmlType(AnonymousType=true, IncludeInSchema=false)]
public class EDMDShapeElement : EDMDExtensibleObject
  {
	#region Database Mappings

	/// <summary>
	/// Holds the StringValue text of an EDMDShapeElementTypeEnum member, as Create writes it.
	/// </summary>
	[EDMDElement("pdm")]
	public string ShapeElementType;
	
	/// <summary>
	/// Id of the curve set that holds this element's geometry; GetDefiningShapeCurveSet matches it
	/// against curve set ids.
	/// </summary>
	[EDMDElement("pdm")]
	public string DefiningShape;
	
	[EDMDElement("pdm")]
	public bool Inverted;
	
	[EDMDElement("pdm")]
	public EDMDTransformation ShapeDescriptionTransformation;
	
	/// <summary>
	/// Not serialized; caches the curve set that was resolved or created.
	/// </summary>
	[XmlIgnore]
	public EDMDCurveSet2d DefiningShapeCurveSetObj = null;

	#endregion
	#region Enum Lists
	/// <summary>
	/// Each member's StringValue text equals its name, and that text is what goes into
	/// ShapeElementType.
	/// </summary>
	public enum EDMDShapeElementTypeEnum
	{
		[StringValue("NonFeatureShapeElement")]
		NonFeatureShapeElement = 0,
		[StringValue("FeatureShapeElement")]
		FeatureShapeElement = 1,
		[StringValue("PartFeature")]
		PartFeature = 2,
		[StringValue("PartMountingFeature")]
		PartMountingFeature = 3,
		[StringValue("ComponentTerminationPassageTemplateTerminal")]
		ComponentTerminationPassageTemplateTerminal = 4,
		[StringValue("ComponentTerminationPassageTemplateInterfaceTerminal")]
		ComponentTerminationPassageTemplateInterfaceTerminal = 5,
		[StringValue("ComponentTerminationPassageTemplateJoinTerminal")]
		ComponentTerminationPassageTemplateJoinTerminal = 6,
		[StringValue("PrintedPartCrossSectionTemplateTerminal")]
		PrintedPartCrossSectionTemplateTerminal = 7,
		[StringValue("PrintedPartTemplateInterfaceTerminal")]
		PrintedPartTemplateInterfaceTerminal = 8,
		[StringValue("PrintedPartTemplateJoinTerminal")]
		PrintedPartTemplateJoinTerminal = 9,
		[StringValue("StructuredPrintedPartTemplateTerminal")]
		StructuredPrintedPartTemplateTerminal = 10,
		[StringValue("PrintedPartTemplateTerminal")]
		PrintedPartTemplateTerminal = 11,
		[StringValue("PartToolingFeature")]
		PartToolingFeature = 12,
		[StringValue("FiducialPartFeature")]
		FiducialPartFeature = 13,
		[StringValue("ThermalFeature")]
		ThermalFeature = 14,
		[StringValue("TestPointPartFeature")]
		TestPointPartFeature = 15,
		[StringValue("ConnectionZone")]
		ConnectionZone = 16,
		[StringValue("ComponentTerminal")]
		ComponentTerminal = 17,
		[StringValue("BareDieComponentTerminal")]
		BareDieComponentTerminal = 18,
		[StringValue("Land")]
		Land = 19,
		[StringValue("Package")]
		Package = 20,
		[StringValue("PackageTerminal")]
		PackageTerminal = 21,
		[StringValue("ViaTerminal")]
		ViaTerminal = 22,
		[StringValue("PlacementGroupArea")]
		PlacementGroupArea = 23,
		[StringValue("UserAreaLayer")]
		UserAreaLayer = 24
	}
	#endregion

	/// <summary>
	/// Scans the whole array without stopping, so when ids repeat the last match is kept. A null
	/// array or no match returns whatever was cached before, possibly null, rather than clearing
	/// it.
	/// </summary>
	public EDMDCurveSet2d GetDefiningShapeCurveSet(EDMDCurveSet2d[] csArr)
	{
		if (csArr != null)
		{
			foreach (EDMDCurveSet2d cs in csArr)
			{
				if (cs.id == this.DefiningShape)
				{
					DefiningShapeCurveSetObj = cs;
				}
			}
		}

		return DefiningShapeCurveSetObj;
	}

	public EDMDShapeElement()
	{
	}

	public EDMDShapeElement(string id, string shapeElementType, string definingShape)
	{
	  this.id = id;
	  this.ShapeElementType = shapeElementType;
	  this.DefiningShape = definingShape;
	}

	/// <summary>
	/// Makes a FeatureShapeElement whose DefiningShape is the id plus _CURVESET, so the id SH1
	/// gives SH1_CURVESET.
	/// </summary>
	public static EDMDShapeElement Create(string id, double zMin, double zMax, EDMDBase.UnitsEnum units, bool withCurveSet)
	{
	  EDMDShapeElement newShape = null;

	  newShape = new EDMDShapeElement(id, StringEnum.GetStringValue(EDMDShapeElementTypeEnum.FeatureShapeElement), id + "_CURVESET");

	  // Only when withCurveSet is true is a CurveSet definition created for the geometry.
	  if (withCurveSet)
	  {
		// The curve set takes the DefiningShape id so that a later GetDefiningShapeCurveSet lookup
		// matches it. zMin and zMax become its lower and upper bounds in the given units.
		newShape.DefiningShapeCurveSetObj = new EDMDCurveSet2d();
		newShape.DefiningShapeCurveSetObj.id = newShape.DefiningShape;
		newShape.DefiningShapeCurveSetObj.LowerBound = new EDMDLengthProperty(zMin, units);
		newShape.DefiningShapeCurveSetObj.UpperBound = new EDMDLengthProperty(zMax, units);
	  }
	  return newShape;
	}
  }
  
  [EDMDType("foundation", "EDMDShapeElement")]
public class EDMDShapeElement5 : EDMDShapeElement { }
  
  [EDMDType("pdm", "EDMDShapeElement")]
public class EDMDShapeElement9 : EDMDShapeElement5 { }

  /// <summary>
  /// Functional shape whose type text drives ToUDTRoomKeepoutType.
  /// </summary>
  [XmlInclude(typeof(EDMDFunctionalItemShape5))]
  [XmlInclude(typeof(EDMDFunctionalItemShape9))]
  [System.Xml.Serialization.XmlType(AnonymousType=true, IncludeInSchema=false)]
public class EDMDFunctionalItemShape : EDMDExtensibleObject
  {
	#region Database Mappings
	/// <summary>
	/// Id of the shape element; the EDMDAssemblyComponent constructor copies it.
	/// </summary>
	[EDMDElement("pdm")]
	public string ShapeElement = null;
	
	[EDMDElement("pdm")]
	public string FunctionalItemShapeType = null;

	#endregion

	  /// <summary>
	  /// Returns FENCE_COMPONENTS_AREA only when the type equals cnPlacementGroupArea; null, empty
	  /// or any other type gives KEEPOUT_AREA.
	  /// </summary>
	  public cwUDTDEF.clsBaseComponent.ComponentType ToUDTRoomKeepoutType()
	  {
		  cwUDTDEF.clsBaseComponent.ComponentType udt = cwUDTDEF.clsBaseComponent.ComponentType.KEEPOUT_AREA;

		  if (FunctionalItemShapeType != "")
		  {
			  if (FunctionalItemShapeType == cwUDTDEF.clsCommonBoardDefs.cnPlacementGroupArea)
			  {
				  udt = cwUDTDEF.clsBaseComponent.ComponentType.FENCE_COMPONENTS_AREA;
			  }
			  else
			  {
				  udt = cwUDTDEF.clsBaseComponent.ComponentType.KEEPOUT_AREA;
			  }
		  }

		  return udt;
	  }

	/// <summary>
	/// Parameterless constructor for XmlSerializer.
	/// </summary>
	public EDMDFunctionalItemShape()
	{
	}
  }
  
  /// <summary>
  /// Variant tagged for the foundation namespace.
  /// </summary>
  [EDMDType("foundation", "EDMDFunctionalItemShape")]
public class EDMDFunctionalItemShape5 : EDMDFunctionalItemShape { }
  
  /// <summary>
  /// Variant tagged for the pdm namespace, derived from the foundation variant.
  /// </summary>
  [EDMDType("pdm", "EDMDFunctionalItemShape")]
public class EDMDFunctionalItemShape9 : EDMDFunctionalItemShape5 { }
}
