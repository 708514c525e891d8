/*
 * Wraps a boolean accept flag, stored as its text form, in a Value element for XML serialization.
 */
using System.Xml.Serialization;

namespace EDMD
{
    [EDMDType("pdm", "EDMDAccept")]
    public class EDMDAccept : EDMDBase
    {
        [EDMDElement("prop")]
        public string Value;

        public EDMDAccept()
        {
        }
        public EDMDAccept(bool accept)
        {
            this.Value = accept.ToString();
        }
    }
}
