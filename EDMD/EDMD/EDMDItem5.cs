/*
 * Binds EDMDItem to the foundation namespace element and adds nothing.
 */
namespace EDMD {
[EDMDTypeAttribute("foundation", "EDMDItem")]
public class EDMDItem5 : EDMDItem {
    #region Public Instance Constructors
    public EDMDItem5() {}
    #endregion
}
}
