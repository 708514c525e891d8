/*
 * Binds the external source to the EDMDExternalSource element of the external namespace. Its
 * constructors only forward to the base class, and GetDefault creates this version.
 */
using System.Xml.Serialization;

namespace EDMD {
[EDMDTypeAttribute("external", "EDMDExternalSource")]
public class EDMDExternalSource4 : EDMDExternalSource {
    #region Public Instance Constructors
    public EDMDExternalSource4(string id, string Name, string Location, EDMDUserSimpleProperty[] props) : base(id, Name, Location, props) {}

    public EDMDExternalSource4() { }
    #endregion
}
}
