/*
 * Defines user properties for an XML-serialized data model, plus history records and length units.
 * A base property holds a key and change flags, and its subclasses carry either a plain string or
 * raw XML nodes. GetValue and SetValue on the base class check the runtime subclass with
 * Common.ObjectIsOfType and read or write the matching Value field. A history is stored inside an
 * any-property by turning it into an XmlNode and rebuilding that node as an idx-prefixed History
 * element with CopyNodeTo. GetValueAsEDMDHistory reverses the rename before converting the node
 * back.
 */
using System;
using System.Xml.Serialization;
using System.Xml;
using cwUDTDEF;

namespace EDMD
{
    /// <summary>
    /// XmlInclude lets XmlSerializer recognise these three derived types wherever a member is
    /// declared as EDMDUserProperty.
    /// </summary>
    [XmlInclude(typeof(EDMDUserSimpleProperty5))]
    [XmlInclude(typeof(EDMDUserSimpleProperty10))]
    [XmlInclude(typeof(EDMDUserAnyProperty))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDUserProperty : EDMDBase
    {

        [EDMDElement("Key", "prop")]
        public EDMDName Key = new EDMDName();

        [XmlAttribute]
        public bool IsChanged;

        [XmlAttribute]
        public bool IsNew;

        /// <summary>
        /// For an any-property only the first XML node's value is used; empty or non-matching types
        /// give "".
        /// </summary>
        public string GetValue()
        {
            EDMDUserAnyProperty p = null;
            EDMDUserSimpleProperty ps = null;
            // The any-property branch is tested first; if its Value array is null, control falls
            // through to the final return "".
            if (Common.ObjectIsOfType(this, typeof(EDMDUserAnyProperty), true))
            {
                p = (EDMDUserAnyProperty)this;
                if (p.Value != null)
                    return p.Value[0].Value;
            }
            else if (Common.ObjectIsOfType(this, typeof(EDMDUserSimpleProperty), true))
            {
                ps = (EDMDUserSimpleProperty)this;
                // Returns the field as stored, which is "" for a default-constructed simple
                // property.
                return ps.Value;
            }

            return "";
        }
        /// <summary>
        /// Values of an unsupported type, or a string sent to an any-property with no nodes, are
        /// silently ignored.
        /// </summary>
        public void SetValue(object value)
        {
            EDMDUserAnyProperty p = null;
            EDMDUserSimpleProperty ps = null;
            if (Common.ObjectIsOfType(this, typeof(EDMDUserAnyProperty), true))
            {
                // A string overwrites only the text of the first node and keeps the node itself; a
                // history replaces the whole node array.
                if (Common.ObjectIsOfType(value, typeof(string), false))
                {
                    p = (EDMDUserAnyProperty)this;
                    if (p.Value != null)
                    {
                        p.Value[0].Value = (string)value;
                        return;
                    }
                }
                else if (Common.ObjectIsOfType(value, typeof(EDMDHistory), false))
                {
                    EDMDHistory hist = (EDMDHistory)value;
                    EDMDUserAnyProperty up = (EDMDUserAnyProperty)this;
                    up.SetHistoryValue(hist);
                    return;
                }
            }
            else if (Common.ObjectIsOfType(this, typeof(EDMDUserSimpleProperty), true))
            {
                // Simple properties accept only strings; any other value leaves Value unchanged.
                if (Common.ObjectIsOfType(value, typeof(string), true))
                {
                    ps = (EDMDUserSimpleProperty)this;
                    ps.Value = (string)value;
                }
            }
        }
    }
    /// <summary>
    /// Maps to the element name EDMDUserSimpleProperty under the "foundation" key; the subclass
    /// below maps the same name under "prop".
    /// </summary>
    [EDMDType("foundation", "EDMDUserSimpleProperty")]
    public class EDMDUserSimpleProperty5 : EDMDUserSimpleProperty
    {
        public EDMDUserSimpleProperty5(bool isChanged, bool isNew,
                                EDMDName key, string value) :
                                base(isChanged, isNew, key, value)
        { }


        public EDMDUserSimpleProperty5() { }
    }
    [EDMDType("prop", "EDMDUserSimpleProperty")]
    public class EDMDUserSimpleProperty10 : EDMDUserSimpleProperty5
    {
        public EDMDUserSimpleProperty10(bool isChanged, bool isNew,
                                EDMDName key, string value) :
                                base(isChanged, isNew, key, value)
        { }


        public EDMDUserSimpleProperty10() : base() { }
    }
    [EDMDType("foundation", "EDMDUserSimplePropertyBase")]
    public abstract class EDMDUserSimpleProperty : EDMDUserProperty
    {
        [EDMDElement("Value", "prop")]
        public string Value = "";

        public EDMDUserSimpleProperty() { }

        /// <summary>
        /// Takes only the first value node, and shares the Key object rather than copying it.
        /// </summary>
        public EDMDUserSimpleProperty(EDMDUserAnyProperty prop)
        {
            this.IsChanged = prop.IsChanged;
            this.IsNew = prop.IsNew;
            this.Key = prop.Key;
            if (prop.Value != null)
            {
                // If the source Value is null, Value keeps its default "".
                this.Value = prop.Value[0].Value;
            }
        }
        public EDMDUserSimpleProperty(bool isChanged, bool isNew,
                                      EDMDName key, string value)
        {
            this.IsChanged = isChanged;
            this.IsNew = isNew;
            this.Key = key;
            this.Value = value;
        }
    }

    /// <summary>
    /// One entry of an EDMDHistory. index is written as an XML attribute, and the other fields are
    /// written as child elements.
    /// </summary>
    public class EDMDHistoryRecord : EDMDBase
    {
        [XmlAttribute]
        public int index;

        [XmlElement]
        public string Login;
        [XmlElement]
        public string Date;
        [XmlElement]
        public string ToolName;
        [XmlElement]
        public string ToolRevision;
        [XmlElement]
        public string TransactionState;
        [XmlElement]
        public string Comments;

        public EDMDHistoryRecord()
        { }

        public EDMDHistoryRecord(int index, string login,
        string date, string toolName, string toolRevision, string transactionState)
        {
            this.index = index;
            this.Date = date;
            this.ToolName = toolName;
            this.ToolRevision = toolRevision;
            this.Login = login;
            // An empty state leaves TransactionState null so the element is omitted.
            if (transactionState != "")
                TransactionState = transactionState;
        }
    }
    public class EDMDHistory : EDMDBase
    {
        /// <summary>
        /// With XmlElement on an array, each record is written as a repeated HistoryRecord element
        /// with no wrapper element around them.
        /// </summary>
        [XmlElement("HistoryRecord")]
        public EDMDHistoryRecord[] HistoryRecords;
        public EDMDHistory() { }
        public EDMDHistory(EDMDHistoryRecord[] historyRecords)
        {
            this.HistoryRecords = historyRecords;
        }
    }
    /// <summary>
    /// Base for units; XmlInclude lets XmlSerializer handle EDMDUnitLength where an EDMDUnit is
    /// expected.
    /// </summary>
    [XmlInclude(typeof(EDMDUnitLength))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDUnit : EDMDExtensibleObject
    {
        [EDMDElement("prop")]
        public string UnitName;

        public EDMDUnit()
        {
        }
    }
    [EDMDType("prop", "EDMDUnitLength")]
    public class EDMDUnitLength : EDMDUnit
    {
        [EDMDElement("prop")]
        public string Fundamental;

        public EDMDUnitLength()
        {
        }

        public EDMDUnitLength(string id, string unitName, string fundamental)
        {
            // id is inherited from the base class.
            this.id = id;
            this.UnitName = unitName;
            this.Fundamental = fundamental;
        }
    }
    [EDMDType("prop", "EDMDUserAnyProperty")]
    public class EDMDUserAnyProperty : EDMDUserProperty
    {
        [EDMDElement("Value", "prop")]
        public XmlNode[] Value;

        public EDMDUserAnyProperty()
        {
        }

        public XmlNode SetNodePrefix(XmlNode node, string nameSpaceURI, string prefix)
        {
            return node;
        }

        /// <summary>
        /// Recursively rebuilds the node under the given namespace and prefix, dropping any prefix
        /// from nodeName. Attributes are copied only for nodes that have a parent, and xmlns
        /// declarations are skipped.
        /// </summary>
        public XmlNode CopyNodeTo(XmlNode node, string nodeName, string nameSpaceURI,
                              string prefix, XmlNode parentNode)
        {
            XmlNode retVal;
            // Keeps only the local part of a qualified name, so "x:History" becomes "History"
            // before the new prefix is applied.
            if (nodeName.Contains(":"))
            {
                nodeName = nodeName.Substring(nodeName.IndexOf(":") + 1);
            }
            // The copy is created in the source node's own document, so it can later be appended
            // to other nodes of that document.
            retVal = node.OwnerDocument.CreateNode(node.NodeType,
                                                   prefix, nodeName, nameSpaceURI);
            // The top-level call passes a null parent, so the root node's own attributes are never
            // copied; only descendants keep theirs.
            if (node.Attributes != null && parentNode != null)
            {
                foreach (XmlAttribute a in node.Attributes)
                {
                    if (!a.Name.Contains("xmlns"))
                    {
                        retVal.Attributes.Append((XmlAttribute)a.Clone());
                    }
                }
            }
            // Carries over text for text-like nodes; for element nodes Value is null, so nothing
            // is copied here.
            if (node.Value != null)
            {
                retVal.Value = node.Value;
            }

            // The copy is attached to its parent before its children are processed, so each level
            // is built into the tree before the next one.
            if (parentNode != null)
            {
                parentNode.AppendChild(retVal);
            }

            if (node.ChildNodes != null)
            {
                foreach (XmlNode nd in node.ChildNodes)
                {
                    // Children keep their local names and move into the same namespace and prefix,
                    // so the whole subtree moves to the new namespace.
                    this.CopyNodeTo(nd, nd.LocalName, nameSpaceURI, prefix, retVal);
                }
            }

            return retVal;
        }

        public void SetHistoryValue(EDMDHistory histValue)
        {

            // Common.DeserializeObject returns the history as an XmlNode, which is then renamed
            // below.
            XmlNode x = Common.DeserializeObject(histValue);
            // The history is renamed to an idx-prefixed History element before it is stored as the
            // property value.
            x = CopyNodeTo(x, "History", "http://www.ptc.com/edmd/1.0/idx", "idx", null);
            // The property then holds exactly one node, which GetValue and GetValueAsEDMDHistory
            // read as element 0.
            this.Value = new XmlNode[] { x };
        }

        public EDMDHistory GetValueAsEDMDHistory()
        {
            // Strips the namespace and renames the node back to EDMDHistory so it can be
            // deserialized into that type.
            if (this.Value != null)
                return Common.ConvertNode<EDMDHistory>(this.CopyNodeTo(this.Value[0],
                                        "EDMDHistory", "", "", null));
            // A property with no value nodes yields null rather than an empty history.
            return null;
        }

        /// <summary>
        /// Builds an any-property from a history in one step, storing the value through the same
        /// conversion SetValue uses.
        /// </summary>
        public EDMDUserAnyProperty(bool isChanged, bool isNew, EDMDName key, EDMDHistory value)
        {
            this.IsChanged = isChanged;
            this.IsNew = isNew;
            this.Key = key;
            this.SetHistoryValue(value);
        }
    }
}
