/*
 * Describes a role: the actor, the role name (an EDMDName), its type, category, function and
 * context. Each is mapped by EDMDElement to an administration namespace element.
 */
using System;

namespace EDMD30
{
  public class EDMDRole : EDMDBase
  {
    [EDMDElement("Actor", "administration")]
    public String Actor;
    [EDMDElement("RoleName", "administration")]
    public EDMDName RoleName;
    [EDMDElement("RoleType", "administration")]
    public String RoleType;
    [EDMDElement("Category", "administration")]
    public String Category;
    [EDMDElement("Function", "administration")]
    public String Function;
    [EDMDElement("Context", "administration")]
    public String Context;
  }
}
