/*
 * Holds an object name together with the system scope inherited from its designator base. The
 * foundation subclass supplies the XML type name used during serialization.
 */
using System.Xml.Serialization;
using cwUDTDEF;
namespace EDMD
{
    [XmlInclude(typeof(EDMDName5))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDName : EDMDDesignator
    {
        [EDMDElement("foundation")]
        public string ObjectName;

        public EDMDName()
        { }

        public EDMDName(string systemScope, string objectName)
        {
            this.SystemScope = systemScope;
            this.ObjectName = objectName;
        }
    }
    [EDMDType("foundation", "EDMDName")]
    public class EDMDName5 : EDMDName
    {
        public EDMDName5() : base()
        {
        }
    }
}
