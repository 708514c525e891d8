using System;
using System.Xml.Serialization;

namespace LORRELIO
{
    /// <summary>
    /// A binary property whose default value is TRUE. FALSE is used as an indication of a negative rather than the absence of a value.
    /// </summary>
    [EDMDType("pdm", "EDMDAccept")]
    public class EDMDAccept : EDMDBase
    {
        /// <summary>
        /// Holds bool.ToString output, which is "True" or "False".
        /// </summary>
        [EDMDElement("prop")] public String Value/*1*/;

        public EDMDAccept()
            : base()
        {

        }
        public EDMDAccept(bool accept)
            : base()
        {
            Value = accept.ToString();
        }
    }
}
