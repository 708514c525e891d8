/*
 * Binds the data set body to the foundation EDMDDataSetBody element and adds no members.
 */
namespace EDMD {
[EDMDTypeAttribute("foundation", "EDMDDataSetBody")]
public class EDMDDataSetBody5 : EDMDDataSetBody {
    #region Protected Instance Methods
    #endregion
}
}
