/*
 * Base for objects with a name, description, display names and descriptions, and user properties,
 * all tagged "foundation". AddProperty wraps a name and value as a simple user property in the
 * given scope, appends it through EDMD.Common.AddItem, and returns the array's resulting length.
 */
using System.Xml.Serialization;

namespace EDMD30
{
    public abstract class EDMDExtensibleObject : EDMDObject
    {
        [EDMDElement("foundation")]
        public string Name;
        [EDMDElement("foundation")]
        public string Description;
        [EDMDElement("foundation")]
        public EDMDName[] DisplayName;
        [EDMDElement("foundation")]
        public EDMDName[] DisplayDescription;
        [EDMDElement("UserProperty", "foundation")]
        public EDMDUserProperty[] UserProperty;

        public int AddProperty(string propName, string propVal, string scope)
        {
            EDMDUserProperty userProp = new EDMDUserSimpleProperty10(false, false,
                    new EDMDName(scope, propName), propVal);

            EDMD.Common.AddItem(ref this.UserProperty, userProp, "", false);

            return this.UserProperty.Length;
        }
    }
}
