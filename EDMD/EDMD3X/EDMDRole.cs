/*
 * Holds a role record as fields mapped through EDMDElement under "administration": an actor, an
 * EDMDName role name, and type, category, function and context strings.
 */
using cwUDTDEF;

namespace EDMD3X
{
	/// <summary>
	/// Summary description for EDMDRole.
	/// </summary>
    public class EDMDRole: EDMDBase
    {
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
       

	}
}
