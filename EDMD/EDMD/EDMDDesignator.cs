/*
 * Abstract base that adds persistence and originator flags, written as XML attributes, plus a
 * scope element.
 */
using System.Xml.Serialization;

namespace EDMD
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
}
