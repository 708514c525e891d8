/*
 * Plain data holder for a role: actor, role name, type, category, function and context. Each field
 * is bound to an element of the administration namespace, and the class has no behaviour.
 */
namespace EDMD {
public class EDMDRole : EDMDBase {
    #region Public Instance Fields
    #endregion
    
    #region Public Instance Properties
    [EDMDElement("Actor", "administration")]
    public string Actor;
    
    [EDMDElement("RoleName", "administration")]
    public EDMDName RoleName;
    
    [EDMDElement("RoleType", "administration")]
    public string RoleType;
    
    [EDMDElement("Category", "administration")]
    public string Category;
    
    [EDMDElement("Function", "administration")]
    public string Function;
    
    [EDMDElement("Context", "administration")]
    public string Context;
    #endregion
}
}
