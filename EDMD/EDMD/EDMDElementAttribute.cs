/*
 * Sets an XML element's namespace, and optionally its name, from a Namespaces property named by a
 * string. The property is read by reflection when the attribute object is built.
 */
using System.Xml.Serialization;
using LORRELIO;

namespace EDMD
{
    public class EDMDElementAttribute : XmlElementAttribute
    {
        public EDMDElementAttribute()
            : base()
        {
        }

        /// <summary>
        /// An unknown or differently cased name makes GetProperty return null, so construction
        /// throws.
        /// </summary>
        public EDMDElementAttribute(string NamespaceProperty)
            : base() { Namespace = (string)nSpace.GetType().GetProperty(NamespaceProperty).GetValue(nSpace, null); }

        public EDMDElementAttribute(string elementName, string NamespaceProperty)
            : base() { Namespace = (string)nSpace.GetType().GetProperty(NamespaceProperty).GetValue(nSpace, null); ElementName = elementName;}

        static Namespaces nSpace = new Namespaces();

    }
}
