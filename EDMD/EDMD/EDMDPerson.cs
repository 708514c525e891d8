/*
 * Plain data holder for a person's surname, given name, initials, email, phone and fax. Each field
 * is bound to an element of the administration namespace, and the class has no behaviour of its
 * own.
 */
namespace EDMD {
public class EDMDPerson : EDMDBase {
    #region Public Instance Fields
    #endregion
    
    #region Public Instance Properties
    [EDMDElement("SurName", "administration")]
    public string SurName;
    
    [EDMDElement("GivenName", "administration")]
    public string GivenName;
    
    [EDMDElement("Initials", "administration")]
    public string Initials;
    
    [EDMDElement("EMailAddress", "administration")]
    public string EmailAddress;
    
    [EDMDElement("PhoneNumber", "administration")]
    public string PhoneNumber;
    
    [EDMDElement("FaxNumber", "administration")]
    public string FaxNumber;
    #endregion
}
}
