/*
 * Holds an angle as text, plus an optional unit name, for XML serialization.
 */
namespace LORRELIO {
    
    
    /// <remarks/>
    [EDMDType("d2", "EDMDArcProperty")]
    public class EDMDArcProperty : EDMDExtensibleObject {
        [EDMDElement("prop")]
        public string Value;
        
        [EDMDElement("prop")]
        public string Unit;
        
        public EDMDArcProperty() {
        }
        
        public EDMDArcProperty(double value, EDMDBase.AngularUnitsEnum units) {
            this.Value = value.ToString();
            // The unit is left null when the UseNewIDX3Project option is on.
            if (!cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
            {
                this.Unit = EDMDBase.AngularUnitsToString(units);
            }
            
        }
    }
}
