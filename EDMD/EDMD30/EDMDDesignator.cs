/*
 * Abstract base for designators: persistence and originator flags and an originator id as XML
 * attributes, plus a foundation-tagged system scope.
 */
using System.Xml.Serialization;

namespace EDMD30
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

        protected EDMDDesignator() { }
    }
}
