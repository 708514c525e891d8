/*
 * Holds a person's details as string fields: surname, given name, initials, e-mail, phone and fax.
 * Each field is mapped by EDMDElement to an element of the same name in the administration
 * namespace.
 */
using System;

namespace EDMD30
{
  public class EDMDPerson : EDMDBase
  {
    [EDMDElement("SurName", "administration")]
    public String SurName;
    [EDMDElement("GivenName", "administration")]
    public String GivenName;
    [EDMDElement("Initials", "administration")]
    public String Initials;
    [EDMDElement("EMailAddress", "administration")]
    public String EmailAddress;
    [EDMDElement("PhoneNumber", "administration")]
    public String PhoneNumber;
    [EDMDElement("FaxNumber", "administration")]
    public String FaxNumber;
  }

}
