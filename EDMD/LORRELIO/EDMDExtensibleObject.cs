/*
 * Keeps a list of user properties on an XML-serializable EDMD object and gives helpers to find,
 * add, remove and update them by name. Properties are stored under either the plain name or a hash
 * of it from EDMDXmlUtils.GetHashCode, depending on which helper made them, so GetPropertyByName
 * accepts both forms. The setters look for an existing any-property first and change its value in
 * place. Only when none matches do they append a new entry through Common.AddItem, which takes the
 * array by ref.
 */
using System;
using EDMD;
using cwOPTDEF;
using System.Windows.Forms;
using System.Xml;
using LORRELIO.EDMD3;
using LORRELIO;

namespace LORRELIO
{
    // Each XmlInclude registers a derived type with XmlSerializer, so instances of it can be
    // written and read back where a member is declared with a base type.
    [System.Xml.Serialization.XmlInclude(typeof(EDMDXSDComponent))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDTablePart))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDPartAbstract))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDPart))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDPlanarObject))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDGraphic))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDArc))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDSketchPrimative))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDImage))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDText))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDLine))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDCircle))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDAbstractTable))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDCommentXml))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDFormattedText))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDHTMLText))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDSerializationProperties))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDValidation))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDFeature))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDStructure))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDDimension))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDDieMaker))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDCanvas))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDSketchElement))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDPolyline))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDHistory))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDHistoryRecord))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDTransaction))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDBoardDescriptor))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDExtension))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDNumber))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDClassification))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDNoteContainer))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDLayerRegion))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDObjectCollection))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDClass))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDTextFile))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDStackProperties))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDStackUp))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDAssembly))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDSolidAssembly))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDFigure))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDBaseElement))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDSubProduct))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDProduct))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDCharacterSet))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDSequence))]
    [System.Xml.Serialization.XmlInclude(typeof(Change))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDExtensibleObject))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDBase))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDDocument))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDComponent))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDPackage))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDTable))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDMultiSheetElement))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDLayerProperties))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDUserProperty))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDUserSimpleProperty))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDUserAnyProperty))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDStructuredPropertyValue))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDRule))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDRules))]
   
    [System.Xml.Serialization.XmlInclude(typeof(EDMDRules2))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDDRCValidation))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDDimensionValidation))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDReviewResult))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDReview))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDAbstractChange))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDSVG))]
    [System.Xml.Serialization.XmlType(AnonymousType = true, IncludeInSchema = false)]
    public partial class EDMDExtensibleObject : EDMDBase
    {


        // Holds all user properties of this object and can be null until the first add; the
        // helpers below pass it by ref so the array itself can be replaced.
        [EDMD.EDMDArrayHandling(1, false)]
        [EDMD.EDMDElement("computational")]
        public EDMD.EDMDUserProperty[] UserProperty;

        // Scans in array order and returns the first entry whose Name.ObjectName matches
        // sSchemaNodeName under Common.CompareNames, skipping entries with no Name; on a null
        // array or no match it returns false with a null out value.
        public bool GetChildByName(string sSchemaNodeName, string sBOMNodePath, out EDMD.EDMDUserProperty cUserProperty)
        {
            bool bReturn = false;
            cUserProperty = null;

            if (UserProperty != null)
            {
                for (int i = 0; i < UserProperty.Length; i++)
                {
                    EDMD.EDMDUserProperty cChildProp = UserProperty[i] as EDMD.EDMDUserProperty;
                    if (cChildProp.Name != null)
                    {
                        if (EDMD.Common.CompareNames(sSchemaNodeName, cChildProp.Name.ObjectName))
                        {
                            cUserProperty = UserProperty[i];
                            bReturn = true;
                            break;

                        }
                    }
                }
            }

            return bReturn;

        }

        // Returns the Value of the matching any-property in this object's own list, or null when
        // the lookup yields nothing.
        public string GetPropertyValueByName(string name)
        {
            EDMDUserAnyProperty p = (EDMDUserAnyProperty)GetAnyPropertyByName(name, UserProperty);
            if (p != null)
            {
                return p.Value;
            }
            return null;
        }

        // Same as the overload above, but searches a caller-supplied array instead of
        // UserProperty.
        public string GetPropertyValueByName(string name, EDMDUserProperty[] prop)
        {
            EDMDUserAnyProperty p = (EDMDUserAnyProperty)GetAnyPropertyByName(name, prop);
            if (p != null)
            {
                return p.Value;
            }
            return null;
        }

        // Appends without checking for an existing property of the same name, so repeated calls
        // create duplicates and lookups return the first; the name is stored plain, not hashed.
        public void addInt(string name, string scope, int value)
        {
            EDMDUserProperty prop = new EDMDUserAnyProperty(false, false, new EDMDName(scope, name), value);
            EDMD.Common.AddItem<EDMD.EDMDUserProperty>(ref UserProperty, prop, "", false);
        }

        // Same append-only behaviour as addInt, with a bool value.
        public void addBool(string name, string scope, bool value)
        {
            EDMDUserProperty prop = new EDMDUserAnyProperty(false, false, new EDMDName(scope, name), value);
            EDMD.Common.AddItem<EDMD.EDMDUserProperty>(ref UserProperty, prop, "", false);
        }

        // Same append-only behaviour as addInt, with a string value.
        public void addString(string name, string scope, string value)
        {
            EDMDUserProperty prop = new EDMDUserAnyProperty(false, false, new EDMDName(scope, name), value);
            EDMD.Common.AddItem<EDMD.EDMDUserProperty>(ref UserProperty, prop, "", false);
        }

        // Removes only the first entry whose object name equals name exactly; unlike
        // GetPropertyByName, it does not also match the hashed form, so a property stored under a
        // hash is not removed by its plain name.
        public void removeProperty(string name)
        {
            if (UserProperty == null)
                return;
            for (int i = 0; i < UserProperty.Length; i++)
            {
                if (UserProperty[i].Name.getObjectName() == name)
                {
                    EDMD.Common.RemoveItemArrayByIndex(ref UserProperty, i);
                    break;
                }
            }
        }

        public EDMDName createValidName(string objectName, string namespaceName)
        {
            // The literal "BRD" is renamed before the digit check, so it becomes "IDX_BRD".
            if (objectName == "BRD")
                objectName = "IDX_BRD";

            bool isDigit = true;
            foreach (char c in objectName)
            {
                if (!char.IsDigit(c))
                {
                    isDigit = false;
                    break;
                }

            }
            // A name made only of digits gets a leading underscore, e.g. "123" becomes "_123"; an
            // empty name also counts as all digits, because the loop never runs, and becomes "_".
            if (isDigit)
            {
                objectName = "_" + objectName;
            }
            var name = new EDMDName(namespaceName, objectName);
            return name;
        }

        // Searches this object's own UserProperty array through the two-argument overload.
        public virtual EDMDUserAnyProperty GetAnyPropertyByName(string name)
        {
            EDMDUserAnyProperty p = (EDMDUserAnyProperty)GetAnyPropertyByName(name, UserProperty);
                
            return p;
        }

        // Uses a direct cast, so a match that is not a simple property raises InvalidCastException
        // instead of returning null.
        public virtual EDMDUserSimpleProperty GetSimplePropertyByName(string name)
        {
            return (EDMDUserSimpleProperty)GetPropertyByName(name, UserProperty);
        }

        public virtual EDMDUserProperty GetPropertyByName(string name)
        {
            return GetPropertyByName(name, UserProperty);
        }

        // Computes the hash of name once, then returns the first entry whose object name equals
        // either the plain name or that hash. This lets properties made by the hashing helpers be
        // found by their readable name. It locks on the array instance while iterating and returns
        // null for a null array or no match.
        public virtual EDMDUserProperty GetPropertyByName(string name, EDMDUserProperty[] prop)
        {
            String hash = EDMDXmlUtils.GetHashCode(name);
            if (prop != null)
                lock (prop)
                {
                    foreach (EDMDUserProperty rp in prop)
                    {
                        if (rp.Name.getObjectName() == name || rp.Name.getObjectName() == hash)
                            return rp;
                    }
                }
            return null;
        }
        
        // Updates the value of an existing any-property, or creates one stored under the plain
        // name in the source namespace.
        public void SetAnyPropertyString(string name, string value, string source)
        {
            EDMDUserAnyProperty p = GetAnyPropertyByName(name);
            if (p != null)
            {

                p.SetValue(value);
            }
            else
            {
                // A null obj makes CreateAnyUserString build a fresh property.
                CreateAnyUserString(null, name, source, value, ref UserProperty);

            }
        }

        // Fills in obj, or a new any-property when obj is null, and appends it to usrProps,
        // returning what AddItem returns.
        private int CreateAnyUserString(EDMDUserProperty obj, string Name, string source, string sValue, ref EDMDUserProperty[] usrProps)
        {
            if (obj == null)
                obj = new EDMDUserAnyProperty();
            EDMDUserAnyProperty p1 = (EDMDUserAnyProperty)obj;

            // The name is kept only when it already holds the hashed form of Name. Otherwise it is
            // replaced with the plain Name under source, which is always the case for a freshly
            // created property.
            if ((p1.Name == null) || (p1.Name.ObjectName != EDMDXmlUtils.GetHashCode(Name)))
                p1.Name = new EDMDName(source, Name);
            p1.SetValue(sValue);
            // Alias keeps the readable name, whatever form the object name ends up in.
            p1.Alias = Name;
            p1.Multiple = false;
            return EDMD.Common.AddItem(ref usrProps, obj, "", false);
        }

       
        // Only builds the property and does not add it to UserProperty. Its object name is the
        // hash of name, which GetPropertyByName still matches when given the plain name.
        public virtual EDMDUserSimpleProperty1 CreateSimpleUserProperty(string name, string source, string sValue)
        {
            EDMDUserSimpleProperty1 userprop = new EDMDUserSimpleProperty1()
            {
                Name = new EDMDName(source, EDMDXmlUtils.GetHashCode(name)),
                Value = sValue

            };
            return userprop;
        }

        // Unlike the two-argument overload, this applies no "BRD" or all-digit rewriting and sets
        // no namespace.
        public EDMDName createValidName(string objectName)
        {
            var name = new EDMDName();
            name.ObjectName = objectName;
            return name;
        }

        // Behaves like SetAnyPropertyString, except that a newly created property stores the hash
        // of name as its object name and keeps the plain name in Alias.
        public void EDMDSetAnyPropertyString(string name, string value, string source)
        {
            EDMDUserAnyProperty p = GetAnyPropertyByName(name);
            if (p != null)
            {

                p.SetValue(value);
            }
            else
            {
                // In this branch a null value throws NullReferenceException at value.ToString();
                // the update branch above passes the value through unchanged.
                var newProp = new EDMDUserAnyProperty()
                {
                    Name = new EDMDName(source, EDMDXmlUtils.GetHashCode(name)),
                    Value = value.ToString(),
                    Multiple = false,
                    Alias = name
                };
                EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty, newProp, "", false);
            }
        }
    }


}
