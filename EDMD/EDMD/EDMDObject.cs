/*
 * Root of the EDMD objects, carrying an id and a change flag. CopyTo returns this same instance
 * when copyReference is set, or else a copy given newId.
 */
using System.Xml.Serialization;

namespace EDMD
{
	public abstract class EDMDObject : EDMDBase
	{

		[XmlAttribute]
		public string id;

		[XmlAttribute]
		public bool IsAttributeChanged;

		public EDMDObject CopyTo(string newId, bool copyReference)
		{
			if (copyReference)
			{
				return this;
			}
			else
			{
				EDMDObject myCopy = Common.CopyObject<EDMDObject>(this);
				if (myCopy != null)
				{
					myCopy.id = newId;
				}
				return myCopy;
			}
		}
	}
}
