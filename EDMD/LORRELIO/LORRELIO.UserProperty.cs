/*
 * Defines user properties, keyed by an EDMDName, whose value is either plain text or arbitrary
 * XML, along with the history record, unit and name types they use. GetValue and SetValue on the
 * base class check the runtime type and hand off to the simple or any-XML form. A history is
 * stored in an any-XML property by serializing it to a node and copying that node into a History
 * element under the idx prefix. Reading it back copies the node under the name EDMDHistory with no
 * namespace and converts it. IsChanged and IsNew are written as XML attributes.
 */
using System;
using System.Xml.Serialization;

namespace LORRELIO {
    /// <remarks/>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDUserSimpleProperty5))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDUserSimpleProperty10))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDUserAnyProperty))]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, IncludeInSchema=false)]
    public class EDMDUserProperty : EDMDBase {
        
        /// <summary>
        /// Starts as an empty EDMDName, so a new property has a Key that is not null.
        /// </summary>
        [EDMDElement("Key", "prop")]
        public EDMDName Key = new EDMDName();
        
        [XmlAttribute()]
        public bool IsChanged;
        
        [XmlAttribute()]
        public bool IsNew;
        
        /// <summary>
        /// For an any-XML property, returns the Value of the first node. Returns empty text when
        /// that array is null or when the object is neither kind.
        /// </summary>
        public string GetValue()
        {
            if(EDMD.Common.ObjectIsOfType(this, typeof(EDMDUserAnyProperty), true))
            {
                EDMDUserAnyProperty anyProp = (EDMDUserAnyProperty)this;
                if(anyProp.Value != null)
                {
                    return anyProp.Value[0].Value;
                }
            }
            else if(EDMD.Common.ObjectIsOfType(this, typeof(EDMDUserSimpleProperty), true))
            {
                return ((EDMDUserSimpleProperty)this).Value;
            }

            return "";
        }

        /// <summary>
        /// Strings go into the first node of an any-XML property only if its array already exists,
        /// and an EDMDHistory replaces the array. A simple property accepts only strings. Any other
        /// value is ignored.
        /// </summary>
        public void SetValue(object value)
        {            
            EDMDUserAnyProperty anyProp = null;
            EDMDUserSimpleProperty simpleProp = null;

            if(EDMD.Common.ObjectIsOfType(this, typeof(EDMDUserAnyProperty), true))
            {
                anyProp = (EDMDUserAnyProperty)this;
                if (EDMD.Common.ObjectIsOfType(value, typeof(string), false))
                {
                    if (anyProp.Value != null)
                    {
                        anyProp.Value[0].Value = (string)value;
                    }
                }
                else if (EDMD.Common.ObjectIsOfType(value, typeof(EDMDHistory), false))
                {
                    anyProp.SetHistoryValue((EDMDHistory)value);
                }
            }
            else if(EDMD.Common.ObjectIsOfType(this, typeof(EDMDUserSimpleProperty), true))
            {
                simpleProp = (EDMDUserSimpleProperty)this;
                if (EDMD.Common.ObjectIsOfType(value, typeof(string), true))
                {
                    simpleProp.Value = (string)value;
                }
            }
        }
    }
    
    /// <remarks/>
    [EDMDType("foundation", "EDMDUserSimplePropertyBase")]
    public abstract class EDMDUserSimpleProperty : EDMDUserProperty {
        /// <summary>
        /// Defaults to empty text, so GetValue on a new simple property returns an empty string,
        /// not null.
        /// </summary>
        [EDMDElement("Value", "prop")]
        public string Value = "";

        public EDMDUserSimpleProperty()
        {
        }

        /// <summary>
        /// Copies the flags, the Key reference and the first node's Value from an any-XML property;
        /// Value stays empty when that property has no array.
        /// </summary>
        public EDMDUserSimpleProperty(EDMDUserAnyProperty prop)
        {
            this.IsChanged = prop.IsChanged;
            this.IsNew = prop.IsNew;
            this.Key = prop.Key;

            if (prop.Value != null)
            {
                this.Value = prop.Value[0].Value;
            }
        }

        public EDMDUserSimpleProperty(bool isChanged, bool isNew, EDMDName key, string value)
        {
            this.IsChanged = isChanged;
            this.IsNew = isNew;
            this.Key = key;
            this.Value = value;
        }
    }
    
    /// <remarks/>
    [EDMDType("foundation", "EDMDUserSimpleProperty")]
    public class EDMDUserSimpleProperty5 : EDMDUserSimpleProperty {

        public EDMDUserSimpleProperty5(bool isChanged, bool isNew, EDMDName key, string value) : base(isChanged, isNew, key, value)
        {
        }

        public EDMDUserSimpleProperty5()
        {
        }
    }
    
    /// <remarks/>
    [EDMDType("prop", "EDMDUserSimpleProperty")]
    public class EDMDUserSimpleProperty10 : EDMDUserSimpleProperty5 {

        public EDMDUserSimpleProperty10(bool isChanged, bool isNew, EDMDName key, string value) : base(isChanged, isNew, key, value)
        {
        }

        public EDMDUserSimpleProperty10()
        {
        }
    }
    
    public class EDMDHistoryRecord : EDMDBase
    {
        /// <summary>
        /// index is written as an attribute and the other fields as child elements.
        /// </summary>
        [XmlAttribute()]
        public Int32 index;

        [XmlElement()]
        public string Login;
        
        [XmlElement()]
        public string Date;
        
        [XmlElement()]
        public string ToolName;
        
        [XmlElement()]
        public string ToolRevision;
        
        [XmlElement()]
        public string TransactionState;

        [XmlElement()]
        public string Comments;

        public EDMDHistoryRecord()
        {
           
        }

        public EDMDHistoryRecord(int index, string login, string date, string toolName, string toolRevision, string transactionState)
        {
            this.index = index;
            
            // With UseGMTDateFormat on, the date argument is ignored and replaced by the current
            // local time in yyyy-MM-ddTHH:mm:ss form. The offset is the local UTC offset in effect
            // at that time, as the six characters from the first '+' or '-', e.g. "+01:00". Text
            // with neither sign gives "+00:00".
            if(cwOPTDEF.clsOptions.Instance.UseGMTDateFormat)
            {
                DateTimeOffset now = DateTimeOffset.Now;
                String offset = now.ToString("zzz");

                if(offset.Contains("+"))
                {
                    offset = offset.Substring(offset.IndexOf('+'), 6);
                }
                else if(offset.Contains("-"))
                {
                    offset = offset.Substring(offset.IndexOf('-'), 6);
                }
                else
                {
                    offset = "+00:00";
                }

                String idxDate = now.ToString("yyyy-MM-ddTHH:mm:ss") + offset;

                this.Date = idxDate;
            }
            else
            {
                this.Date = date;
            }
            
            this.ToolName = toolName;
            this.ToolRevision = toolRevision;
            this.Login = login;
            // An empty state leaves TransactionState null, so the XmlSerializer writes no element
            // for it.
            if(transactionState != "")
            {
                this.TransactionState = transactionState;
            }
        }
    }

    public class EDMDHistory : EDMDBase
    {
        /// <summary>
        /// Each record is serialized as its own HistoryRecord element, with no element wrapping the
        /// array.
        /// </summary>
        [XmlElement("HistoryRecord")]
        public EDMDHistoryRecord[] HistoryRecords;

        public EDMDHistory()
        {
        }

        public EDMDHistory(EDMDHistoryRecord[] historyRecords)
        {
            HistoryRecords = historyRecords;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDUnitLength))]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, IncludeInSchema=false)]
    public class EDMDUnit : EDMDExtensibleObject {
        [EDMDElement("prop")]
        public string UnitName;

        public EDMDUnit() {
        }
    }
    
    /// <remarks/>
    [EDMDType("prop", "EDMDUnitLength")]
    public class EDMDUnitLength : EDMDUnit {
        [EDMDElement("prop")]
        public string Fundamental;
        
        public EDMDUnitLength() {
        }

        /// <summary>
        /// UnitName is written only when the UseNewIDX3Project option is off; id and Fundamental
        /// are set in every case.
        /// </summary>
        public EDMDUnitLength(string id, string unitName, string fundamental)
        {
            base.id = id;
            if (!cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
            {
                this.UnitName = unitName;
            }
            
            this.Fundamental = fundamental;
        }
    }
    
    /// <remarks/>
    [EDMDType("prop", "EDMDUserAnyProperty")]
    public class EDMDUserAnyProperty : EDMDUserProperty {
        
        /// <summary>
        /// Holds raw XML; GetValue, SetValue and GetValueAsEDMDHistory read or write only the first
        /// node.
        /// </summary>
        [EDMDElement("Value", "prop")]
        public System.Xml.XmlNode[] Value;

        public EDMDUserAnyProperty()
        {
        }

        /// <summary>
        /// Returns node unchanged and sets no prefix.
        /// </summary>
        public System.Xml.XmlNode SetNodePrefix(System.Xml.XmlNode node, string nameSpaceURI, string prefix)
        {
            return node;
        }

        /// <summary>
        /// Recursively copies node within its owner document under nameSpaceURI and prefix, renamed
        /// to nodeName with anything up to the first colon dropped, so ns:History becomes History.
        /// Children keep their local names. Attributes whose names do not contain xmlns are copied
        /// only when parentNode is given, so the top node of a copy loses its attributes. When
        /// parentNode is set, the copy is also appended to it.
        /// </summary>
        public System.Xml.XmlNode CopyNodeTo(System.Xml.XmlNode node, string nodeName, string nameSpaceURI, string prefix, System.Xml.XmlNode parentNode)
        {
            if(nodeName.Contains(":"))
            {
                nodeName = nodeName.Substring(nodeName.IndexOf(":") + 1);
            }

            // Passing node.NodeType means each node is recreated as the same kind, element or text
            // alike.
            System.Xml.XmlNode newNode = node.OwnerDocument.CreateNode(node.NodeType, prefix, nodeName, nameSpaceURI);
            if((node.Attributes != null) && (parentNode != null))
            {
                foreach(System.Xml.XmlAttribute item in node.Attributes)
                {
                    if(!(item.Name.Contains("xmlns")))
                    {                                                
                        newNode.Attributes.Append((System.Xml.XmlAttribute)item.Clone());
                    }
                }
            }

            // Text and other nodes that hold a value carry their content over here.
            if(node.Value != null)
            {
                newNode.Value = node.Value;
            }

            if(parentNode != null)
            {
                parentNode.AppendChild(newNode);
            }

            if (node.ChildNodes != null)
            {
                foreach(System.Xml.XmlNode child in node.ChildNodes)
                {
                    CopyNodeTo(child, child.LocalName, nameSpaceURI, prefix, newNode);
                }
            }

            return newNode;
                
        }

        /// <summary>
        /// Replaces Value with a single History element built from histValue.
        /// </summary>
        public void SetHistoryValue(EDMDHistory histValue)
        {
            System.Xml.XmlNode valueToSerialize = EDMD.Common.DeserializeObject(histValue);
            valueToSerialize = CopyNodeTo(valueToSerialize, "History", "http://www.ptc.com/edmd/1.0/idx", "idx", null);

            Value = new System.Xml.XmlNode[] { valueToSerialize };
        }

        /// <summary>
        /// The copy gets the element name EDMDHistory and no namespace before ConvertNode reads it;
        /// returns null when Value is null.
        /// </summary>
        public EDMDHistory GetValueAsEDMDHistory()
        {            
            if(Value != null)
            {
                return EDMD.Common.ConvertNode<EDMDHistory>(CopyNodeTo(Value[0], "EDMDHistory", "", "", null));                
            }

            return null;
        }

        /// <summary>
        /// Builds the value through SetHistoryValue, so the stored form matches what SetValue
        /// produces for a history.
        /// </summary>
        public EDMDUserAnyProperty(bool isChanged, bool isNew, EDMDName key, EDMDHistory value)
        {
            IsChanged = isChanged;
            IsNew = isNew;
            Key = key;
            SetHistoryValue(value);
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDName5))]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, IncludeInSchema=false)]
    public class EDMDName : EDMDDesignator {
        [EDMDElement("foundation")]
        public string ObjectName;
        
        public EDMDName() {
        }

        /// <summary>
        /// SystemScope comes from EDMDDesignator.
        /// </summary>
        public EDMDName(string systemScope, string objectName)
        {
            SystemScope = systemScope;
            ObjectName = objectName;
        }
    }
    
    /// <remarks/>
    [EDMDType("foundation", "EDMDName")]
    public class EDMDName5 : EDMDName {
        public EDMDName5() {
        }
    }
}
