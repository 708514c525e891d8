/*
 * Declares records for a system name, an external geometric model and an external source file.
 * EDMDExternalSource keeps a file's directory in Location and its file name in an IDX_DESIGN_FILE
 * user property. SetLocation and GetDefault split a full path that way, and GetExternalPath joins
 * the parts back. GetDefault also fills in design type, units and id properties and returns the
 * EDMDExternalSource4 form; EDMDExternalSource4 and EDMDExternalSource5 add only constructors and
 * their EDMDType tags.
 */
using System;
using cwUDTDEF;
using System.Xml.Serialization;
using cwOPTDEF;

namespace EDMD3X
{
	/// <summary>
	/// Summary description for EDMDSystem.
	/// </summary>
    [XmlInclude(typeof(EDMDSystem5))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDSystem : EDMDExtensibleObject
    {   
        public string GlobalName;

        public EDMDSystem() : base() { }
        public EDMDSystem(string id, string globalName)
        {
            this.id = id;
            this.GlobalName = globalName;
        }

    }
    [EDMDType("foundation", "EDMDSystem")]
    public class EDMDSystem5 : EDMDSystem
    {
        public EDMDSystem5(): base(){}
    }

    [EDMDType("external", "EDMDExternalGeometricModel")]
    public class EDMDExternalGeometricModel : EDMDExtensibleObject
    {
         [EDMDElement("ShapeDescriptionType", "foundation")]
        public string ShapeDescriptionType;
        [EDMDElement("ExternalSource", "external")]
        public string ExternalSource;
        public EDMDExternalGeometricModel() : base() { }
        public EDMDExternalGeometricModel(string id, string shapedesc, string externalsrc)
        {
            this.id = id;
            this.ShapeDescriptionType = shapedesc;
            this.ExternalSource = externalsrc;
        }
    }
    [XmlInclude(typeof(EDMDExternalSource4))]
    [XmlInclude(typeof(EDMDExternalSource5))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDExternalSource : EDMDExtensibleObject
    {
        [EDMDElement("Location", "external")]
        public string Location;
        public EDMDExternalSource() : base() { }
     
        /// <summary>
        /// Joins the directory in Location with the IDX_DESIGN_FILE value using the separator, e.g.
        /// "C:\pcb" and "board.emn" give "C:\pcb\board.emn". Without that property, Location alone
        /// is returned.
        /// </summary>
        public string  GetExternalPath()
        {

			string path;
			path = Location;
			EDMDUserProperty fileNameProp = GetPropertyByName("IDX_DESIGN_FILE", UserProperty);
			if (fileNameProp != null)
			{
				path += System.IO.Path.DirectorySeparatorChar + ((EDMDUserProperty)fileNameProp).GetValue();
			}

			return path;
        }
        /// <summary>
        /// props is stored by reference, so later changes to that array show through UserProperty.
        /// </summary>
        public EDMDExternalSource(string id, string Name, string Location, EDMDUserSimpleProperty[] props)
		{
			this.id = id;
			this.Name = Name;
			this.Location = Location;
            this.UserProperty = props;
		}
        /// <summary>
        /// Only the first property with a non-empty SystemScope decides, tested case-insensitively
        /// for an MCAD prefix. "mcadsystem" gives true, while "ECAD" gives false even if a later
        /// property has an MCAD scope. No scoped properties give false.
        /// </summary>
        public bool IsMCAD()
        {
            if (UserProperty != null)
            {
                foreach (EDMDUserProperty prop in UserProperty)
                {
                    if (!string.IsNullOrEmpty(prop.Key.SystemScope))
                        return prop.Key.SystemScope.ToUpper().StartsWith("MCAD");
                }
            }
            return false;

        }
		/// <summary>
		/// Sets location of ExternalSource
		/// </summary>
		/// <param name="location">filepath</param>
		public void SetLocation(string location, string scope)
		{
			EDMDUserProperty fileNameProp = GetPropertyByName("IDX_DESIGN_FILE", UserProperty);
			string fileName = "";
			string filePath = "";
			// Location is cleared first, so an empty location leaves it empty while any existing
			// IDX_DESIGN_FILE value stays untouched.
			this.Location = "";
			if (location != "")
			{
				// C:\pcb\board.emn is split into Location C:\pcb and file name board.emn; scope is
				// used only when the property has to be created.
				fileName = System.IO.Path.GetFileName(location);
				filePath = System.IO.Path.GetDirectoryName(location);
				this.Location = filePath;
				if (fileNameProp == null)
				{
					fileNameProp = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_DESIGN_FILE"), fileName);

					EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty, fileNameProp, "", false);
				}
				else
				{
					fileNameProp.SetValue(fileName);
				}
			}
		}

		/// <summary>
		/// Builds a new EDMDExternalSource4 whose Location is the directory of location, with four
		/// properties in fixed order: PCB layout design type, units from UnitsToString, current
		/// design id, and file name. An empty location gives an empty Location and file name.
		/// </summary>
		public static EDMDExternalSource4 GetDefault(string id, string name, string location, EDMDBase.UnitsEnum units, string scope)
		{
			string filename = "";
			string _location = "";
			if(location!="")
			{
				filename = System.IO.Path.GetFileName(location);
				_location = System.IO.Path.GetDirectoryName(location);
			}
			EDMDExternalSource4 resp = new EDMDExternalSource4();            
               resp.id = id;
				resp.Name = name;

                resp.Location = _location;
                resp.UserProperty = new EDMDUserSimpleProperty10[] {
                new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_DESIGN_TYPE"),
                    "IDX_DESIGN_SUMMARY_TYPE_PCBLAYOUT"),
                new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_DESIGN_UNITS"),
                    UnitsToString(units)),
                new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_DESIGN_ID"),
                    "IDX_DESIGN_CURRENT"),             
                new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_DESIGN_FILE"),
                    filename)};
            return resp;
		}

    }
    [EDMDType("external","EDMDExternalSource")]
    public class EDMDExternalSource4 : EDMDExternalSource
    {
        public EDMDExternalSource4(string id, string Name, string Location, EDMDUserSimpleProperty[] props): base(id, Name, Location, props) {}
        public EDMDExternalSource4(): base() { }
    }
    [EDMDType("foundation","EDMDExternalSource")]
    public class EDMDExternalSource5 : EDMDExternalSource4
    {
        /// <summary>
        /// Derives from EDMDExternalSource4 rather than the base, so it is accepted wherever an
        /// EDMDExternalSource4 is expected.
        /// </summary>
        public EDMDExternalSource5() : base() { }
    }
}
