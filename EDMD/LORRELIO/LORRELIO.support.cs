/*
 * Provides XML serialization attributes that take the name of a property on Namespaces instead of
 * a namespace URI, and read that property by reflection when the attribute is built. For example,
 * EDMDElement("d2") sets Namespace to the value of the d2 property. A name with no matching
 * property makes GetProperty return null, so the attribute constructor throws.
 */
namespace LORRELIO {
    using System.Reflection;
    using System.Xml.Serialization;
    
    public class EDMDTypeAttribute : XmlTypeAttribute {
        
        public EDMDTypeAttribute() {
        }

        public EDMDTypeAttribute(string NamespaceProperty, string TypeName) {
            this.TypeName = TypeName;
            this.Namespace = ((string)(nSpace.GetType().GetProperty(NamespaceProperty).GetValue(nSpace, null)));
        }

        private static Namespaces nSpace = new Namespaces();
    }
    
    public class EDMDRootAttribute : XmlRootAttribute {
        public EDMDRootAttribute() {
        }

        public EDMDRootAttribute(string NamespaceProperty)
        {
            this.Namespace = ((string)(nSpace.GetType().GetProperty(NamespaceProperty).GetValue(nSpace, null)));
        }

        private static Namespaces nSpace = new Namespaces();
    }

    public class EDMDElementAttribute : XmlElementAttribute {
        public EDMDElementAttribute() {
        }

        public EDMDElementAttribute(string NamespaceProperty) {
            this.Namespace = ((string)(nSpace.GetType().GetProperty(NamespaceProperty).GetValue(nSpace, null)));
        }

        /// <summary>
        /// Sets both the element name and its namespace, as in EDMDElement("Changes",
        /// "computational").
        /// </summary>
        public EDMDElementAttribute(string elementName, string NamespaceProperty)
        {
            Namespace = ((string)(nSpace.GetType().GetProperty(NamespaceProperty).GetValue(nSpace, null)));
            ElementName = elementName;
        }

        private static Namespaces nSpace = new Namespaces();
    }
}
