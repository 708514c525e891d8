using System;

namespace EDMD30
{
  /// <summary>
  /// Class representing the EDMD element ExteranlGeometricModel
  /// Internal use only: NOT FOR DIRECT USE
  /// </summary>
  [EDMDType("external", "EDMDExternalGeometricModel")]
  public class EDMDExternalGeometricModel : EDMDExtensibleObject
  {
    /// <summary>
    /// ShapeDescriptionType is placed in the foundation namespace, while ExternalSource below is in
    /// external.
    /// </summary>
    [EDMDElement("ShapeDescriptionType", "foundation")]
    public String ShapeDescriptionType;

    [EDMDElement("ExternalSource", "external")]
    public String ExternalSource;

    /// <summary>
    /// Parameterless constructor for serialization; the fields stay null.
    /// </summary>
    public EDMDExternalGeometricModel()
    {
    }

    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="id">Internal identifier</param>
    /// <param name="shapedesc">Type of external geometry</param>
    /// <param name="externalsrc">Place holder for external reference to geometry</param>
    public EDMDExternalGeometricModel(string id, string shapedesc, string externalsrc)
    {
      this.id = id;
      this.ShapeDescriptionType = shapedesc;
      this.ExternalSource = externalsrc;
    }

  
  }
}
