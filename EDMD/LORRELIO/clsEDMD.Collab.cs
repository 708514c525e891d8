/*
 * Defines the abstract class chain EDMDObject, EDMDExtensibleObject, EDMDCollaborationObject,
 * EDMDItemShape and EDMDKeepConstraint, with EDMDDesignator branching off EDMDExtensibleObject.
 * Each level adds serialized fields mapped to XML attributes or namespaced elements. EDMDObject
 * derives from EDMDBase, so every model object also gets its lookup and unit helpers.
 */
using System.Xml.Serialization;

namespace LORRELIO
{
	public abstract class EDMDDesignator : EDMDExtensibleObject
	{
		[XmlAttribute]
		public bool Persistant;
		[XmlAttribute]
		public string OriginatorId;
		[XmlAttribute]
		public bool IsOriginator;
		[EDMDElement("foundation")]
		public string SystemScope;
	}

	public abstract class EDMDKeepConstraint : EDMDItemShape
	{
		[EDMDElement("pdm")]
		public string Purpose;
		[EDMDElement("pdm")]
		public EDMDConstrainedProperty[] KeepConstraintCondition;
	}

	public abstract class EDMDItemShape : EDMDCollaborationObject
	{
		[EDMDElement("pdm")]
		public string ShapeElement;
	}

	public abstract class EDMDCollaborationObject : EDMDExtensibleObject
	{
	}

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
			// New properties are simple properties keyed by scope and name; the returned value is
			// the array length after the add.
			EDMDUserProperty prop = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, propName), propVal);
			EDMD.Common.AddItem(ref this.UserProperty, prop, "", false);
			return this.UserProperty.Length;
		}
	}

	public abstract class EDMDObject : EDMDBase
	{
		[XmlAttribute]
		public string id;
		[XmlAttribute]
		public bool IsAttributeChanged;

		// this will create a deep copy of a object 
		// copyReference if true will just return a pointer to this object (cast to an EDMDObject)
		public EDMDObject CopyTo(string newId, bool copyReference)
		{
			// true shares this very instance. Otherwise the copy from CopyObject gets newId, and
			// null comes back if no copy is produced.
			if (copyReference)
			{
				return this;
			}
			else // hard copy the object .... functional copy constructor
			{
				EDMDObject this2 = EDMD.Common.CopyObject<EDMDObject>(this);
				if (this2 != null)
				{
					this2.id = newId;
				}
				return this2;
			}
		}
	}
}
