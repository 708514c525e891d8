/*
 * Declares the header's serialized public fields and the type mapping of EDMDHeader5, completing
 * the partial classes of the header file.
 */
namespace EDMD30
{
    using System.Xml.Serialization;


    public partial class EDMDHeader : EDMDBase {
        
        public string Description;
        
        public string CreatorName;
        
        public string CreatorCompany;
        
        public string CreatorSystem;
        
        public string PostProcessor;
        
        public string PostProcessorVersion;
        
        public string Creator;
        
        /// <summary>
        /// Holds the id that GetGlobalUnits compares with Body.UnitLength.id.
        /// </summary>
        public string GlobalUnitLength;

        public string GlobalUnitAngle;

        [EDMDElement("UserProperty", "foundation")]
        public EDMDUserProperty[] UserProperty;
    }
    
    [EDMDType("foundation", "EDMDHeader")]
    public partial class EDMDHeader5 : EDMDHeader {
        
    }
}
