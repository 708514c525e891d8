/*
 * Describes where an external design file lives: the directory is kept in Location and the file
 * name in an IDX_DESIGN_FILE user property, so a full path is split on the way in and rejoined on
 * the way out. GetDefault and SetLocation do the split, and GetExternalPath rebuilds the path.
 * IsMCAD reads the system scope of the user properties. The XmlInclude attributes let
 * XmlSerializer recognise the two derived classes, which add only constructors and their type
 * attributes.
 */
using System;

namespace EDMD30
{
    [System.Xml.Serialization.XmlInclude(typeof(EDMDExternalSource4))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDExternalSource5))]
    [System.Xml.Serialization.XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDExternalSource : EDMDExtensibleObject
    {
        /// <summary>
        /// When set through SetLocation or GetDefault, this holds only the directory part of the
        /// path, and the file name sits in IDX_DESIGN_FILE.
        /// </summary>
        [EDMD.Attributes.EDMDElement("Location", "external")]
        public string Location;

        #region Constructors

        public EDMDExternalSource()
        {
        }

        #endregion
        /// <summary>
        /// Joins Location and the IDX_DESIGN_FILE value with a backslash; without that property
        /// Location comes back unchanged. Example: Location "C:\boards" and file "main.idx" give
        /// "C:\boards\main.idx".
        /// </summary>
        public string GetExternalPath()
        {
            string strLocation = Location;

			EDMDUserProperty prop = GetPropertyByName("IDX_DESIGN_FILE", UserProperty);
			if (prop != null)
			{
				strLocation += @"\" + prop.GetValue();
			}
			return strLocation;
        }

        public EDMDExternalSource(string id, string Name, string Location, EDMDUserSimpleProperty[] props)
        {
            this.id = id;
            this.Name = Name;
            this.Location = Location;
            this.UserProperty = props;
        }

        /// <summary>
        /// Only the first property with a non-empty system scope decides the answer, and later ones
        /// are never looked at. The test ignores case, so a scope of "mcadsystem" counts. No
        /// properties, or none with a scope, gives false.
        /// </summary>
        public bool IsMCAD()
        {
            if (UserProperty != null)
            {
                foreach (EDMDUserProperty prop in UserProperty)
                {
                    if (!string.IsNullOrEmpty(prop.Key.SystemScope))
                    {
                        return (prop.Key.SystemScope.ToUpper().StartsWith("MCAD"));
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Splits location into a directory, which replaces Location, and a file name, which
        /// updates the existing IDX_DESIGN_FILE property or adds one under scope. An empty location
        /// clears Location but leaves the property as it was.
        /// </summary>
        public void SetLocation(string location, string scope)
        {
            EDMDUserProperty prop = GetPropertyByName("IDX_DESIGN_FILE", UserProperty);
            string file = "";
            string path = "";
            this.Location = "";

            if (location != "")
            {
                file = System.IO.Path.GetFileName(location);
                path = System.IO.Path.GetDirectoryName(location);
                this.Location = path;
                if (prop == null)
                {
                    prop = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_DESIGN_FILE"), file);
                    // UserProperty is passed by ref so the helper can put a new array in its
                    // place.
                    EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, prop);
                }
                else
                {
                    prop.SetValue(file);
                }
            }
        }

        /// <summary>
        /// Builds an EDMDExternalSource4 with four properties: design type, units text from
        /// UnitsToString, design id and file name. Example: "C:\boards\main.idx" yields Location
        /// "C:\boards" and IDX_DESIGN_FILE "main.idx"; an empty location leaves both empty.
        /// </summary>
        public static EDMDExternalSource4 GetDefault(string id, string name, string location, UnitsEnum units, string scope)
        {
			string designFile = "";
            string path = "";

            if (location != "")
            {
				designFile = System.IO.Path.GetFileName(location);
                path = System.IO.Path.GetDirectoryName(location);
            }

			return new EDMDExternalSource4
            {
                id = id,
                Name = name,
                Location = path,
                UserProperty = new EDMDUserSimpleProperty10[]{
                    new EDMDUserSimpleProperty10(false,false,new EDMDName(scope, "IDX_DESIGN_TYPE"), "IDX_DESIGN_SUMMARY_TYPE_PCBLAYOUT"),
                    new EDMDUserSimpleProperty10(false,false,new EDMDName(scope, "IDX_DESIGN_UNITS"), UnitsToString(units)),
                    new EDMDUserSimpleProperty10(false,false,new EDMDName(scope, "IDX_DESIGN_ID"), "IDX_DESIGN_CURRENT"),
                    new EDMDUserSimpleProperty10(false,false,new EDMDName(scope, "IDX_DESIGN_FILE"), designFile),
                }
            };
        }
    }

    [EDMDType("external", "EDMDExternalSource")]
    public class EDMDExternalSource4 : EDMDExternalSource
    {
        #region Constructors
        public EDMDExternalSource4(string id, string Name, string Location, EDMDUserSimpleProperty[] props)
            : base(id, Name, Location, props)
        { }

        public EDMDExternalSource4()
        {
        }

        #endregion
    }

    /// <summary>
    /// Inherits everything from EDMDExternalSource4 and differs only in its EDMDType attribute.
    /// </summary>
    [EDMDType("foundation", "EDMDExternalSource")]
    public class EDMDExternalSource5 : EDMDExternalSource4
    {
        #region Constructors
        public EDMDExternalSource5()
        {
        }

        #endregion
    }
}
