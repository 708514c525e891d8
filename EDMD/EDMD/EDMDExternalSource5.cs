/*
 * The same external source, bound to the foundation namespace element instead, with no additions.
 */
using System.Xml.Serialization;

namespace EDMD {
[EDMDTypeAttribute("foundation", "EDMDExternalSource")]
public class EDMDExternalSource5 : EDMDExternalSource4 {
    #region Public Instance Constructors
    public EDMDExternalSource5() {}
    #endregion
}
}
