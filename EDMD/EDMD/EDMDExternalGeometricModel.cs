/*
 * Points a shape at geometry held outside the file. It stores a shape description type, bound to
 * the foundation namespace, and an external source reference, bound to the external namespace,
 * next to the id. The three-argument constructor sets all three, and the parameterless one leaves
 * them null.
 */
using System.Xml.Serialization;

namespace EDMD {
[EDMDTypeAttribute("external", "EDMDExternalGeometricModel")]
public class EDMDExternalGeometricModel : EDMDExtensibleObject {
    #region Public Instance Fields
    #endregion

    #region Public Instance Constructors
    public EDMDExternalGeometricModel() {}
    #endregion

    #region Public Instance Constructors
    public EDMDExternalGeometricModel(string id, string shapedesc, string externalsrc) : 
            base() {
        this.id                                = id as string;
        this.ShapeDescriptionType             = shapedesc as string;
        this.ExternalSource                   = externalsrc as string;
    }
    #endregion

    #region Public Instance Properties
    #region EDMDElement
    [EDMDElementAttribute("ShapeDescriptionType", "foundation")]
    public string ShapeDescriptionType;
    
    [EDMDElementAttribute("ExternalSource", "external")]
    public string ExternalSource;
    #endregion // EDMDElement
    #endregion
}
}
