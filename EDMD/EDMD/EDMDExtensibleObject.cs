/*
 * Abstract base adding a name, a description, display names and user properties, with AddProperty
 * appending one simple property.
 */
using System.Xml.Serialization;

namespace EDMD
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

		/// <summary>
		/// Builds the key as an EDMDName from scope and propName, and returns the length of
		/// UserProperty after Common.AddItem.
		/// </summary>
		public int AddProperty(string propName, string propVal, string scope)
		{
			EDMDUserProperty newProp = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope,propName), propVal);
			Common.AddItem<EDMDUserProperty>(ref this.UserProperty, newProp, "", false);
			return this.UserProperty.Length;
		}
	}
}
