namespace LORRELIO {
    
    
    /// <remarks/>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDLengthProperty5))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDLengthProperty10))]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, IncludeInSchema=false)]
    public class EDMDLengthProperty : EDMDObject {
        [EDMDElement("prop")]
        public string Value;
        
        [EDMDElement("prop")]
        public string Unit;
        
        public EDMDLengthProperty() {
        }
        
        public EDMDLengthProperty(double value, EDMDBase.UnitsEnum units) {
            this.Value = value.ToString();

            // A unit is written only for version 3.0. For other versions Unit is null, and
            // readers fall back to the units passed into conversion, as ToLineSegment does when
            // X.Unit is null.
            if((EDMDMain.Version == Namespaces.EDMDSchemaVersion.v30))
            {
                this.Unit = EDMDBase.UnitsToSmallString(units);
            }
            else
            {
                this.Unit = null;
            }
        }

        /// <summary>
        /// For values that carry no unit in any version.
        /// </summary>
        public EDMDLengthProperty(double value)
        {
            this.Value = value.ToString();
            this.Unit = null;
        }
    }
    
    /// <remarks/>
    [EDMDType("foundation", "EDMDLengthProperty")]
    public class EDMDLengthProperty5 : EDMDLengthProperty {
        public EDMDLengthProperty5() {
        }
    }
    
    /// <remarks/>
    [EDMDType("prop", "EDMDLengthProperty")]
    public class EDMDLengthProperty10 : EDMDLengthProperty {
        public EDMDLengthProperty10() {
        }
    }
}
