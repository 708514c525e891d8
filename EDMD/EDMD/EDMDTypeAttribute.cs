/*
 * Gives an EDMD type its XML type name, with the namespace taken by reflection from a property of
 * a shared Namespaces instance.
 */
using System.Xml.Serialization;

namespace EDMD
{
    public class EDMDTypeAttribute : XmlTypeAttribute
    {
        public EDMDTypeAttribute() : base() { }
        /// <summary>
        /// NamespaceProperty must name a public property of Namespaces, such as d2; for any other
        /// name GetProperty returns null and the call throws.
        /// </summary>
        public EDMDTypeAttribute(string NamespaceProperty, string TypeName)
        {
            this.TypeName = TypeName;
            this.Namespace =
                (string)nSpace.GetType().GetProperty(NamespaceProperty).GetValue(nSpace, null);
        }
        static Namespaces nSpace = new Namespaces();
    }
}
