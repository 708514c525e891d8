using System;

namespace EDMD30
{
  /// <summary>
  /// Map to EDMD's System element
  /// </summary>
  [System.Xml.Serialization.XmlInclude(typeof(EDMDSystem5))]
  [System.Xml.Serialization.XmlType(AnonymousType = true, IncludeInSchema = false)]
  public class EDMDSystem : EDMDExtensibleObject
  {
    /// <summary>
    /// Written from the constructor's globalName argument.
    /// </summary>
    public String GlobalName;

    ///  <summary>
    ///  Constucor
    ///  </summary>
    public EDMDSystem()
    {
    }

    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="id">Internal ID</param>
    /// <param name="globalName">System GlobalName attribute</param>
    public EDMDSystem(string id, string globalName)
    {
      this.id = id;
      this.GlobalName = globalName;
    }

  }

  /// <summary>
  /// Subclass mapped to the foundation EDMDSystem element, added to serialization through the
  /// XmlInclude on the base.
  /// </summary>
  [EDMDType("foundation", "EDMDSystem")]
  public class EDMDSystem5 : EDMDSystem
  {
  }
}
