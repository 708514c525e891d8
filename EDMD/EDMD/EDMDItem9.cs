/*
 * Binds EDMDItem to the pdm namespace element and adds nothing.
 */
namespace EDMD {
[EDMDTypeAttribute("pdm", "EDMDItem")]
public class EDMDItem9 : EDMDItem {
    #region Public Instance Constructors
    public EDMDItem9() {}
    #endregion

}
}
