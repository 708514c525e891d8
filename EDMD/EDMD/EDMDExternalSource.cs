/*
 * Models an external source as a directory Location plus user properties, where IDX_DESIGN_FILE
 * holds the file name. SetLocation and GetDefault split a full path into those two parts, and
 * GetExternalPath joins them back with the platform separator. IsMCAD classifies the source by the
 * system scope of its first scoped property. The XmlInclude attributes register the version 4 and
 * 5 subclasses with XmlSerializer.
 */
using System;
using System.IO;
using System.Xml.Serialization;

namespace EDMD {
[System.Xml.Serialization.XmlInclude(typeof(EDMDExternalSource4))]
[System.Xml.Serialization.XmlInclude(typeof(EDMDExternalSource5))]
[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, IncludeInSchema=false)]
public class EDMDExternalSource : EDMDExtensibleObject {
    #region Public Instance Fields
    #endregion
    
    #region Public Instance Constructors
    public EDMDExternalSource() {}
    #endregion

    #region Public Instance Methods
    /// <summary>
    /// Joins Location and the IDX_DESIGN_FILE value with the separator. Without that property,
    /// Location alone is returned.
    /// </summary>
    public string GetExternalPath() {
        string path = this.Location;
        EDMDUserProperty prop = GetPropertyByName("IDX_DESIGN_FILE", this.UserProperty);
        if(prop != null)
            path = path+System.IO.Path.DirectorySeparatorChar+prop.GetValue();
        return path;
    }
    #endregion
    #region Public Instance Constructors
    public EDMDExternalSource(string id, string Name, string Location, EDMDUserSimpleProperty[] props) : 
            base() {
        this.id                               = id;
        this.Name                                 = Name;
        this.Location                             = Location;
        this.UserProperty                         = props;
    }
    #endregion
    #region Public Instance Properties

    /// <summary>
    /// Only the first property with a non-empty system scope is checked. A scope that starts with
    /// MCAD in any letter case, such as "mcadsystem", gives true, while no properties or no scoped
    /// property gives false.
    /// </summary>
    public bool IsMCAD() {
        if (this.UserProperty != null) {
            foreach (EDMDUserProperty prop in this.UserProperty) {
                if (!string.IsNullOrEmpty(prop.Key.SystemScope)) {
                    return prop.Key.SystemScope.ToUpper().StartsWith("MCAD");
                }
            }
        }
        return false;
    }

    #region EDMDElement
    [EDMDElementAttribute("Location", "external")]
    public string Location;
    #endregion
    #endregion // EDMDElement

    /// <summary>
    /// Splits the path into a directory and a file name: "boards/top.idx" sets Location to "boards"
    /// and IDX_DESIGN_FILE to "top.idx", so GetExternalPath can rebuild the path. An empty location
    /// clears Location and leaves the file property as it was. The scope is used only when the
    /// property has to be created.
    /// </summary>
    public void SetLocation(string location, string scope) {
        EDMDUserProperty prop = GetPropertyByName("IDX_DESIGN_FILE", this.UserProperty);
        string fileName = "";
        string path = "";

        this.Location = "";
        if (location != "") {
            fileName = System.IO.Path.GetFileName(location);
            path = System.IO.Path.GetDirectoryName(location);
            this.Location = path;
            if (prop == null) {
                prop = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_DESIGN_FILE"), fileName);
                Common.AddItem(ref this.UserProperty, prop);
            }
            else
            {
                prop.SetValue(fileName);
            }
        }

    }

    /// <summary>
    /// Builds a version 4 source with four properties: the PCB layout design type, the units as
    /// text, the current design id and the file name. An empty location leaves both Location and
    /// the file name empty.
    /// </summary>
    public static EDMDExternalSource4 GetDefault(string id, string name, string location, EDMDBase.UnitsEnum units, string scope) {
        string fileName = "";
        string path = "";
        EDMDExternalSource4 def = new EDMDExternalSource4();
        def.id = id;
        def.Name = name;

        if (location != "") {
            fileName = System.IO.Path.GetFileName(location);
            path = System.IO.Path.GetDirectoryName(location);
        }

        def.Location = path;
        def.UserProperty = new EDMDUserSimpleProperty10[] { new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_DESIGN_TYPE"), "IDX_DESIGN_SUMMARY_TYPE_PCBLAYOUT"),
            new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_DESIGN_UNITS"), EDMDBase.UnitsToString(units)),
            new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_DESIGN_ID"), "IDX_DESIGN_CURRENT"),
            new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_DESIGN_FILE"), fileName)};

        return def;
    }
}
}
