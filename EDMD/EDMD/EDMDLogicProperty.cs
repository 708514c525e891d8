/*
 * Stores a boolean as the lowercase text "true" or "false". GetValue reads true only for an exact
 * "true", so "True", any other text or null reads as false.
 */
using System;
using System.Xml.Serialization;

namespace EDMD {
public class EDMDLogicProperty {
    #region Public Instance Fields
    [EDMDElement("prop")]
    public string Value;
    #endregion
    
    #region Public Instance Constructors
    public EDMDLogicProperty() {}

    public EDMDLogicProperty(bool value) {
        this.Value = value.ToString().ToLower();
    }
    #endregion
    #region Public Instance Methods
    public bool GetValue() {
        return this.Value == true.ToString().ToLower();
    }
    #endregion
}
}
