/*
 * Binds the system to the foundation EDMDSystem element and adds nothing.
 */
namespace EDMD {
[EDMDTypeAttribute("foundation", "EDMDSystem")]
public class EDMDSystem5 : EDMDSystem {
    #region Public Instance Constructors
    public EDMDSystem5() {}
    #endregion

}
}
