/*
 * Identifies a system by id and global name, and the two-argument constructor sets both.
 * XmlInclude registers the version 5 subclass with XmlSerializer. GlobalName carries no EDMD
 * element attribute.
 */
using System.Xml.Serialization;

namespace EDMD {
[System.Xml.Serialization.XmlInclude(typeof(EDMDSystem5))]
[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, IncludeInSchema=false)]
public class EDMDSystem : EDMDExtensibleObject {
    #region Public Instance Fields
    public string GlobalName;
    #endregion

    #region Public Instance Constructors
    public EDMDSystem() {}
    
    public EDMDSystem(string id, string globalName) : 
            base() {
        this.id                                                            = id;
        this.GlobalName                                                   = globalName;
    }
    #endregion
    #region Public Instance Methods
    #endregion
}
}
