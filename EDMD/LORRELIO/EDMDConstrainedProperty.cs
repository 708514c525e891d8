using System.Xml;
using System.Xml.Serialization;

namespace LORRELIO
{
    /// <summary>
    /// One condition of a keep constraint (KeepConstraintCondition). Nothing here reads its parts, so its
    /// attributes and elements are kept as read and written back unchanged.
    /// </summary>
    public class EDMDConstrainedProperty
    {
        [XmlAnyAttribute]
        public XmlAttribute[] Attributes;

        [XmlAnyElement]
        public XmlElement[] Elements;
    }
}
