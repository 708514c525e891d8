/*
 * Holds a person's id attribute plus given name, initials, surname, email, phone and fax, each
 * mapped through EDMDElement under "administration"; SurName starts empty while the others start
 * null.
 */
using System.Xml.Serialization;
using cwUDTDEF;

namespace EDMD3X
{
    /// <summary>
    /// Summary description for EDMDPerson.
    /// </summary>
    public class EDMDPerson: EDMDBase
    {
        [XmlAttribute]
        public string id;        
        [EDMDElement("GivenName", "administration")]
        public string GivenName;
        [EDMDElement("Initials", "administration")]
        public string Initials;
        [EDMDElement("SurName", "administration")]
        public string SurName = "";
        [EDMDElement("EMailAddress", "administration")]
        public string EmailAddress;
        [EDMDElement("PhoneNumber", "administration")]
        public string PhoneNumber;
        [EDMDElement("FaxNumber", "administration")]
        public string FaxNumber;       
    }
}
