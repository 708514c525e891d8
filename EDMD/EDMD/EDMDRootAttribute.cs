/*
 * Sets an XML root's namespace from a Namespaces property named by a string, read by reflection
 * when the attribute object is built.
 */
using System.Xml.Serialization;
using LORRELIO;

namespace EDMD
{
    public class EDMDRootAttribute : XmlRootAttribute
    {
        public EDMDRootAttribute()
            : base()
        {
        }

        public EDMDRootAttribute(string NamespaceProperty)
            : base() { Namespace = (string)nSpace.GetType().GetProperty(NamespaceProperty).GetValue(nSpace, null); }

        static Namespaces nSpace = new Namespaces();
    }
}
