/*
 * Wraps one string bound to the Value element of the prop namespace. The parameterless constructor
 * leaves it null.
 */
using System.Xml.Serialization;

namespace EDMD {
public class EDMDValue {
    #region Public Instance Fields
    #endregion
    
    #region Public Instance Constructors
    public EDMDValue() {
    }
    
    public EDMDValue(string value) : 
            base() {
        this.Value = value;
    }
    #endregion

    #region Public Instance Properties
    #region EDMDElement
    [EDMDElementAttribute("Value", "prop")]
    public string Value;
    #endregion // EDMDElement
    #endregion
}
}
