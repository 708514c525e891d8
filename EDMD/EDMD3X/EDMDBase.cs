/*
 * Provides the object model and helper routines for EDMD data exchange, including the change list,
 * a chain of abstract base classes and a simple text element. EDMDChanges keeps one array of
 * transactions and answers lookups over it: by identifier number, by identifier object, by history
 * record, note text or accept state, with each search walking the array in order and returning the
 * first hit. EDMDBase gives every derived object array searches over items, instances and user
 * properties, along with static conversions between length units, angle units and the unit names
 * that appear in files. EDMDSimpleText converts a host note, always held in millimetres, into two
 * corner points and converts them back again.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace EDMD3X
{
    /// <summary>
    /// Wraps the transaction list of a change file and answers lookups over it. Every method treats
    /// a null AbstractChanges as an empty list.
    /// </summary>
    public class EDMDChanges
    {
        /// <summary>
        /// Held in document order. Each search below returns the first matching transaction or
        /// change, so an earlier entry hides any later entry with the same key.
        /// </summary>
        [EDMDElement("EDMDAbstractChange", "ws")]
        public EDMDTransaction[] AbstractChanges;
        /// <summary>
        /// Returns the entries of AbstractChanges that do not appear in changes, keeping their
        /// order, and compares them with ==. With a null argument the method returns the
        /// AbstractChanges array itself, not a copy. When nothing is left over, or AbstractChanges
        /// is null, it returns null rather than an empty array.
        /// </summary>
        public EDMDTransaction[] Compare(EDMDTransaction[] changes)
        {
            EDMDTransaction[] outArray = null;
            int index = 0;
            bool declared = false;

            if (changes == null)
            {
                return AbstractChanges;
            }
            if (AbstractChanges != null)
            {
                foreach (EDMDTransaction a in AbstractChanges)
                {
                    // Reset for each outer entry, so one match flags only the current entry.
                    declared = false;
                    foreach (EDMDTransaction b in changes)
                    {
                        if (a == b)
                        {
                            declared = true;

                        }
                    }
                    if (declared == false)
                    {
                        // Grows the result by one slot for each kept entry, so outArray stays null
                        // until the first one is kept.
                        System.Array.Resize(ref outArray, index + 1);
                        outArray[index] = a;
                        index++;
                    }
                }
            }
            return outArray;
        }
        /// <summary>
        /// Stops at the first transaction that gives either its own info time or a latest history
        /// record; transactions after that are never examined. The return value says whether a time
        /// was found. timeStamp is DateTime.MinValue when the list is empty.
        /// </summary>
        public bool GetTimeStamp(out System.DateTime timeStamp)
        {
            EDMDHistoryRecord record = null;
            string author = "";

            timeStamp = DateTime.MinValue;
            if (AbstractChanges != null)
            {
                foreach (EDMDTransaction a in AbstractChanges)
                {
                    // GetInfo writes timeStamp through its out argument, so on a false return
                    // timeStamp holds whatever GetInfo left there.
                    if (a.GetInfo(out author, out timeStamp))
                    {
                        return true;
                    }
                    else
                    {
                        record = a.GetLatestHistoryRecord();
                        if (record != null)
                        {
                            // The history date is parsed with the current culture. If parsing
                            // fails the method returns false and timeStamp is reset to
                            // DateTime.MinValue, and no later transaction is tried.
                            return System.DateTime.TryParse(record.Date, out timeStamp);
                        }
                    }
                }
            }
            return false;
        }
        /// <summary>
        /// Returns null both when no change matches idNumber and when the matching change has no
        /// history.
        /// </summary>
        public EDMDHistoryRecord[] GetHistoryRecordsByIdNumber(string idNumber)
        {
            EDMDTransaction change = null;
            EDMDChange chg = GetChangeByIdNumber(idNumber, out change);
            if (chg != null)
            {
                return chg.GetHistoryRecords();
            }
            return null;
        }
        /// <summary>
        /// Picks a comment from the history of the change found by changeId. With response set, it
        /// takes the first non-empty comment whose state is anything other than
        /// ICMIDX_TRANSACTION_STATE_INITIAL. Without it, it takes the first non-empty comment in
        /// that initial state. When no comment qualifies, it falls back to the owning transaction's
        /// Description. When the change itself is not found, it returns "".
        /// </summary>
        public string GetNote(string changeId, bool response)
        {
            EDMDChange change = null;
            EDMDTransaction trans = null;
            EDMDHistoryRecord[] history = null;

            change = GetChangeByIdNumber(changeId, out trans);
            if (change != null)
            {
                history = change.GetHistoryRecords();
                if (history != null)
                {
                    foreach (EDMDHistoryRecord his in history)
                    {
                        if (his.Comments != null && his.Comments != "")
                        {
                            if (response == true)
                            {
                                if (his.TransactionState != "ICMIDX_TRANSACTION_STATE_INITIAL")
                                {
                                    return his.Comments;
                                }
                            }
                            else
                            {
                                if (his.TransactionState == "ICMIDX_TRANSACTION_STATE_INITIAL")
                                {
                                    return his.Comments;
                                }
                            }
                        }
                    }
                }
                // GetChangeByIdNumber sets trans before returning any change, so this branch is
                // reached whenever a change was found.
                if (trans != null)
                {
                    return trans.Description;
                }
            }
            return "";
        }
        /// <summary>
        /// Only the last history record counts. The method returns true once a decision exists
        /// (accept or reject), and accepted is true only for accept. Earlier records are ignored,
        /// so a reject followed by an accept reads as accepted.
        /// </summary>
        public bool GetAcceptedById(string id, out bool accepted)
        {
            EDMDHistoryRecord[] history = GetHistoryRecordsByIdNumber(id);
            accepted = false;
            if (history != null)
            {
                if (history[history.Length - 1].TransactionState == "ICMIDX_TRANSACTION_STATE_ACCEPT")
                {
                    accepted = true;
                    return true;
                }
                else if (history[history.Length - 1].TransactionState == "ICMIDX_TRANSACTION_STATE_REJECT")
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Searches every change of every transaction and matches idNumber exactly and
        /// case-sensitively. Within one change it checks NewItem.Number, then
        /// DeletedInstanceName.ObjectName, then PredecessorItem.Number. On a hit, transaction is
        /// the transaction that owns the change. On a miss both the result and transaction are
        /// null.
        /// </summary>
        public EDMDChange GetChangeByIdNumber(string idNumber, out EDMDTransaction transaction)
        {
            if (AbstractChanges != null)
            {
                foreach (EDMDTransaction t in AbstractChanges)
                {
                    // Assigned before the inner loop so that the out value already names the owner
                    // when a change returns from inside that loop.
                    transaction = t;
                    if (t.Change != null)
                    {
                        foreach (EDMDChange c in t.Change)
                        {
                            if (c.NewItem != null)
                            {
                                if (c.NewItem.Number == idNumber)
                                {
                                    return c;
                                }
                            }
                            if (c.DeletedInstanceName != null)
                            {
                                if (c.DeletedInstanceName.ObjectName == idNumber)
                                {
                                    return c;
                                }
                            }
                            if (c.PredecessorItem != null)
                            {
                                if (c.PredecessorItem.Number == idNumber)
                                {
                                    return c;
                                }
                            }
                        }
                    }
                }
            }
            transaction = null;
            return null;
        }
        /// <summary>
        /// Asks the first change of each transaction in turn and returns the first positive
        /// version. A result of 0 means no transaction gave one.
        /// </summary>
        public long GetVersionFromHistory(int index)
        {
            long version = 0;

            if (AbstractChanges != null)
            {
                foreach (EDMDTransaction t in AbstractChanges)
                {
                    if (t.Change != null)
                    {
                        version = t.GetFirstChange().GetVersionFromHistory(index);
                        if (version > 0)
                        {
                            return version;
                        }
                    }
                }
            }
            return 0;
        }
        /// <summary>
        /// Writes MCADSYSTEM for the MCAD owner and ECADSYSTEM for every other owner value. The
        /// foreach casts each element to EDMDAbstractChange, so every entry must be of that type.
        /// </summary>
        public void SetActor(cwUDTDEF.clsRevision.RevisionOwner actor)
        {
            if (AbstractChanges != null)
            {
                foreach (EDMDAbstractChange change in AbstractChanges)
                {
                    if (actor == cwUDTDEF.clsRevision.RevisionOwner.MCAD)
                    {
                        change.SetActor("MCADSYSTEM");
                    }
                    else
                    {
                        change.SetActor("ECADSYSTEM");
                    }
                }
            }
        }

        /// <summary>
        /// Builds a lookup identifier from the number alone, with an empty first part and zero for
        /// the three numeric parts. What counts as a match is decided by HasIdentifier.
        /// </summary>
        public EDMDChange FindChangeByIdentifier(string number)
        {
            EDMDIdentifier ident = new EDMDIdentifier("", number, 0, 0, 0);
            return FindChangeByIdentifier(ident);
        }

        /// <summary>
        /// Returns the first EDMDChange held by the matching abstract change, so that change must
        /// hold at least one.
        /// </summary>
        public EDMDChange FindChangeByIdentifier(EDMDIdentifier ident)
        {
            EDMDAbstractChange abs = FindAbstractChangeByIdentifier(ident);
            if (abs != null)
            {
                return abs.Change[0];
            }
            return null;
        }

        public EDMDAbstractChange FindAbstractChangeByIdentifier(string number)
        {
            EDMDIdentifier ident = new EDMDIdentifier("", number, 0, 0, 0);
            return FindAbstractChangeByIdentifier(ident);
        }

        /// <summary>
        /// Returns the first entry whose HasIdentifier accepts ident, checking each element as an
        /// EDMDAbstractChange.
        /// </summary>
        public EDMDAbstractChange FindAbstractChangeByIdentifier(EDMDIdentifier ident)
        {
            if (AbstractChanges != null)
            {
                foreach (EDMDAbstractChange abs in AbstractChanges)
                {
                    if (abs.HasIdentifier(ident))
                    {
                        return abs;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// An empty name becomes the login user name, then "::", then the current local time
        /// formatted with en-US conventions. An empty actor becomes MCADSYSTEM. Only "" triggers
        /// these defaults; null values are passed on as they are. The new change is appended
        /// through EDMD.Common.AddItem and also returned, so the caller can keep filling it in.
        /// </summary>
        public EDMDAbstractChange AddChange(string name, string actor, EDMDIdentifier identifier)
        {
            if (name == "")
            {
                name = Environment.UserName + "::" + DateTime.Now.ToString(System.Globalization.CultureInfo.CreateSpecificCulture("en-US"));
            }
            if (actor == "")
            {
                actor = "MCADSYSTEM";
            }
            EDMDAbstractChange change = new EDMDAbstractChange("", "", name, actor, identifier);
            EDMD.Common.AddItem<EDMDTransaction>(ref AbstractChanges, change, "TRANSACTION", true);
            return change;
        }
    }

    /// <summary>
    /// Root for designator objects, with its flags and originator written as XML attributes rather
    /// than elements.
    /// </summary>
    public abstract class EDMDDesignator : EDMDExtensibleObject
    {
        [System.Xml.Serialization.XmlAttribute]
        public bool Persistant;
        [System.Xml.Serialization.XmlAttribute]
        public string OriginatorId;
        [System.Xml.Serialization.XmlAttribute]
        public bool IsOriginator;
        [EDMDElement("foundation")]
        public string SystemScope; 
    }
    /// <summary>
    /// Inheritance chain in this file: EDMDBase, then EDMDObject, then EDMDExtensibleObject, then
    /// EDMDCollaborationObject, then EDMDItemShape, then EDMDKeepConstraint.
    /// </summary>
    public abstract class EDMDKeepConstraint : EDMDItemShape
    {
        [EDMDElement("pdm")]
        public string Purpose;
        [EDMDElement("pdm")]
        public EDMDConstrainedProperty[] KeepConstraintCondition;
    }
    public abstract class EDMDItemShape : EDMDCollaborationObject
    {
        [EDMDElement("pdm")]
        public string ShapeElement;
    }
    public abstract class EDMDCollaborationObject : EDMDExtensibleObject
    {
    }
    /// <summary>
    /// Adds the common naming fields and the user property list to every object below it in the
    /// chain.
    /// </summary>
    public abstract class EDMDExtensibleObject : EDMDObject
    {
        [EDMDElement("foundation")]
        public string Name;
        [EDMDElement("foundation")]
        public string Description;
        [EDMDElement("foundation")]
        public EDMDName[] DisplayName;
        [EDMDElement("foundation")]
        public EDMDName[] DisplayDescription;
        [EDMDElement("UserProperty", "foundation")]
        public EDMDUserProperty[] UserProperty;

        /// <summary>
        /// Appends a simple property whose key is EDMDName(scope, propName), with both flags false.
        /// It returns the property count after the append; for example, adding to an object that
        /// had two properties returns 3.
        /// </summary>
        public int AddProperty(string propName, string propVal, string scope)
        {
            EDMDUserProperty prop = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, propName), propVal);
            EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, prop, "", false);
            return this.UserProperty.Length;
        }
    }
    /// <summary>
    /// Adds the XML id attribute and a change flag to every serializable object.
    /// </summary>
    public abstract class EDMDObject : EDMDBase
    {
        [System.Xml.Serialization.XmlAttribute]
        public string id;
        [System.Xml.Serialization.XmlAttribute]
        public bool IsAttributeChanged;
        /// <summary>
        /// With copyReference set, the same instance comes back with its id unchanged, and newId is
        /// ignored. Otherwise a copy is made through EDMD.Common.CopyObject and only the copy gets
        /// newId. A null copy is passed through as null.
        /// </summary>
        public EDMDObject CopyTo(string newId, bool copyReference)
        {
            if (copyReference)
            {
                return this;
            }
            EDMDObject outObject = EDMD.Common.CopyObject<EDMDObject>(this);
            if (outObject != null)
            {
                outObject.id = newId;
            }
            return outObject;
        }
    }
    public abstract class EDMDBase
    {
        /// <summary>
        /// These are millimetre factors: one mil is 0.0254 mm, one inch is 25.4 mm, one basic unit is
        /// 1/38100 inch (as the PADS reader takes it), and one tenth of a degree is 0.1 degree.
        /// </summary>
        private const double UnitsMils = 25.4 / 1000.0;
        /// <summary>
        /// As a worked factor, 2 inch × UnitsInch gives 50.8 mm.
        /// </summary>
        private const double UnitsInch = 25.4;
        /// <summary>
        /// Equals about 0.000667 mm, so 1 mm is exactly 1500 basic units and 1 inch is 38100.
        /// </summary>
        private const double UnitsBasic = 25.4 / 38100;
        private const double UnitsMM = 1.0;
        /// <summary>
        /// Multiplies tenths of a degree into degrees, for example 900 × 0.1 = 90.
        /// </summary>
        private const double UnitsArc = 0.1;

        /// <summary>
        /// The value 2 is not used, so TenthsDegs is 3. Degrees and euDegrees have the same value
        /// as Degs, so every switch on Degs also matches them.
        /// </summary>
        public enum AngularUnitsEnum
        {
            Degs = 0,
            Rads = 1,
            TenthsDegs = 3,
            // Other spellings used by the files.
            Degrees = Degs,
            euDegrees = Degs
        }
        public enum UnitsEnum
        {
            Mils = 0,
            Metric = 1,
            Inches = 2,
            Basic = 3
        }

        /// <summary>
        /// Compares names case-insensitively through ToUpper and returns the first match. Returns
        /// null for a null array or no match.
        /// </summary>
        public EDMDItem GetItemByName(string name, EDMDItem[] items)
        {
            if (items != null)
            {
                foreach (EDMDItem i in items)
                {
                    if (i.Name.ToUpper() == name.ToUpper())
                    {
                        return i;
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// Matches the item whose ItemInstance is inst under ==. Only the first such item is
        /// returned.
        /// </summary>
        public EDMDItem GetItemByInstance(EDMDItemInstance inst, EDMDItem[] items)
        {
            if (items != null)
            {
                foreach (EDMDItem i in items)
                {
                    if (i.ItemInstance == inst)
                    {
                        return i;
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// Collects the items whose own Identifier.Number equals the instance's
        /// InstanceName.ObjectName, case-sensitively and in array order. Returns null when inst,
        /// its InstanceName or the array is null, and also when nothing matches.
        /// </summary>
        public EDMDItem[] GetItemsByInstanceName(EDMDItemInstance inst, EDMDItem[] items)
        {
            EDMDItem[] outItems = null;
            if (inst == null)
            {
                return null;
            }
            if (items != null && inst.InstanceName != null)
            {
                foreach (EDMDItem i in items)
                {
                    if (i.Identifier != null)
                    {
                        if (i.Identifier.Number == inst.InstanceName.ObjectName)
                        {
                            EDMD.Common.AddItem<EDMDItem>(ref outItems, i, "", false);
                        }
                    }
                }
            }
            return outItems;
        }
        /// <summary>
        /// An empty name returns null at once. Otherwise the first ItemInstance whose Name matches
        /// exactly is returned.
        /// </summary>
        public EDMDItemInstance GetItemInstanceByName(string name, EDMDItem[] items)
        {
            if(name == "")
            {
                return null;
            }
            if (items != null)
            {
                foreach (EDMDItem i in items)
                {
                    if (i.ItemInstance != null)
                    {
                        if (i.ItemInstance.Name == name)
                        {
                            return i.ItemInstance;
                        }
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// Case-insensitive on InstanceName.ObjectName. Instances with an empty object name are
        /// skipped, and an empty or null instName yields null.
        /// </summary>
        public EDMDItem[] GetItemsByInstanceName(string instName, EDMDItem[] items)
        {
            EDMDItem[] outItems = null;
            if (instName == "")
            {
                return null;
            }
            if (items != null && instName != null)
            {
                foreach (EDMDItem i in items)
                {
                    if (i.ItemInstance != null)
                    {
                        if (i.ItemInstance.InstanceName != null)
                        {
                            if(i.ItemInstance.InstanceName.ObjectName != "" )
                            {
                                if( i.ItemInstance.InstanceName.ObjectName.ToUpper() == instName.ToUpper())
                                {
                                    EDMD.Common.AddItem<EDMDItem>(ref outItems, i, "", false);
                                }
                            }
                        }
                    }
                }
            }
            return outItems;
        }
        /// <summary>
        /// Null-safe length, giving 0 for a null array.
        /// </summary>
        public static int GetArrayCount(object[] oArr)
        {
            if (oArr == null)
            {
                return 0;
            }
            return oArr.Length;
        }
        /// <summary>
        /// Case-insensitive, and items with an empty ItemType never match. The result keeps array
        /// order and is null when nothing matches.
        /// </summary>
        public EDMDItem[] GetItemsByType(string type, EDMDItem[] items)
        {
            int index = 0;
            EDMDItem[] array = null;
            if (items != null)
            {
                foreach (EDMDItem i in items)
                {
                    if (i.ItemType != "" && i.ItemType.ToUpper() == type.ToUpper())
                    {
                        System.Array.Resize(ref array, index + 1);
                        array[index] = i;
                        index++;
                    }
                }
            }
            return array;
        }
        /// <summary>
        /// Parses with the current culture. Text that cannot be parsed, including null, gives 0,
        /// because TryParse sets its out value to zero on failure.
        /// </summary>
        public double StringToDouble(string s)
        {
            double d = 0;
            double.TryParse(s, out d);
            return d;
        }
        /// <summary>
        /// Same rules as StringToDouble: unparsable text, or a value outside the int range, gives
        /// 0.
        /// </summary>
        public int StringToInteger(string s)
        {
            int d = 0;
            int.TryParse(s, out d);
            return d;
        }
        /// <summary>
        /// Only "true" or "false", in any letter case and with surrounding spaces allowed, parse.
        /// Anything else gives false.
        /// </summary>
        public bool StringToBool(string s)
        {
            bool b = false;
            bool.TryParse(s, out b);
            return b;
        }
        /// <summary>
        /// Compares ids case-insensitively and returns the first match.
        /// </summary>
        public EDMDItem GetItemById(string id, EDMDItem[] items)
        {
            if (items != null)
            {
                foreach (EDMDItem i in items)
                {
                    if (i.id.ToUpper() == id.ToUpper())
                    {
                        return i;
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// An empty type matches nothing; otherwise the match on InterStratumFeatureType is
        /// case-insensitive. Returns null when nothing matches.
        /// </summary>
        public EDMDInterStratumFeature[] GetFeaturesByType(string type, EDMDInterStratumFeature[] features)
        {
            EDMDInterStratumFeature[] outArray = null;
            int index = 0;
            if (features != null)
            {
                foreach (EDMDInterStratumFeature i in features)
                {
                    if (type != "" && i.InterStratumFeatureType.ToUpper() == type.ToUpper())
                    {
                        System.Array.Resize(ref outArray, index + 1);
                        outArray[index] = i;
                        index++;
                    }
                }
            }
            return outArray;
        }
        /// <summary>
        /// First looks for an instance whose Name equals refDes, and only then for an instance
        /// property keyed REFDES with that value.
        /// </summary>
        public EDMDItem GetItemByRefDes(string refDes, EDMDItem[] items)
        {
            EDMDItem item = GetItemByInstanceProperty("Name", refDes, items);
            if (item == null)
            {
                item = GetItemByInstanceProperty("REFDES", refDes, items);
            }
            return item;
        }
        /// <summary>
        /// When name is "Name", an instance whose Name equals value wins at once. Otherwise, or if
        /// that fails, the instance property with key name (matched case-insensitively) must have a
        /// value equal to value, compared case-sensitively.
        /// </summary>
        public EDMDItem GetItemByInstanceProperty(string name, string value, EDMDItem[] items)
        {
            EDMDUserProperty prop = null;
            if (items != null)
            {
                foreach (EDMDItem i in items)
                {
                    if (i.ItemInstance != null)
                    {
                        if (name == "Name")
                        {
                            if (i.ItemInstance.Name == value)
                            {
                                return i;
                            }
                        }
                        prop = GetPropertyByName(name, i.ItemInstance.UserProperty);
                    }
                    if (prop != null && prop.GetValue() == value)
                    {
                        return i;
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// Exact, case-sensitive match on Identifier.Number. Items with no identifier or no number
        /// are skipped.
        /// </summary>
        public EDMDItem GetItemByIdentifierNumber(string number, EDMDItem[] items)
        {
            if (items != null)
            {
                foreach (EDMDItem i in items)
                {
                    if (i.Identifier != null)
                    {
                        if (i.Identifier.Number != null)
                        {
                            if (i.Identifier.Number == number)
                            {
                                return i;
                            }
                        }
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// Exact match on the instance's InstanceName.ObjectName. Unlike the plural
        /// GetItemsByInstanceName overload, letter case matters here.
        /// </summary>
        public EDMDItem GetItemByInstanceName(string name, EDMDItem[] items)
        {
            if (items != null)
            {
                foreach (EDMDItem i in items)
                {
                    if (i.ItemInstance != null)
                    {
                        if (i.ItemInstance.InstanceName != null)
                        {
                            if (i.ItemInstance.InstanceName.ObjectName == name)
                            {
                                return i;
                            }
                        }
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// Gathers every item that passes either test of GetItemByInstanceProperty: the instance
        /// Name when name is "Name", and the property lookup for every name. Each test appends the
        /// item on its own. Returns null when nothing matches.
        /// </summary>
        public EDMDItem[] GetItemsByInstanceProperty(string name, string value, EDMDItem[] items)
        {
            EDMDItem[] outItems = null;
            EDMDUserProperty prop = null;
            if (items != null)
            {
                foreach (EDMDItem i in items)
                {
                    if (i.ItemInstance != null)
                    {
                        if (name == "Name")
                        {
                            if (i.ItemInstance.Name == value)
                            {
                                EDMD.Common.AddItem<EDMDItem>(ref outItems, i, "", false);
                            }
                        }
                        prop = GetPropertyByName(name, i.ItemInstance.UserProperty);
                        if (prop != null && prop.GetValue() == value)
                        {
                            EDMD.Common.AddItem<EDMDItem>(ref outItems, i, "", false);
                        }
                    }
                }
            }
            return outItems;
        }
        /// <summary>
        /// Keeps only instances whose IsPlaced() is true and whose Item matches itemname
        /// case-insensitively. An empty itemname returns null.
        /// </summary>
        public EDMDItemInstance[] GetItemInstancesByItemName(string itemname, EDMDItem[] items)
        {
            EDMDItemInstance[] instances = null;
            int index = 0;
            if (items != null)
            {
                foreach (EDMDItem i in items)
                {
                    if (i.ItemInstance != null)
                    {
                        if (i.ItemInstance.IsPlaced() && i.ItemInstance.Item != "" && itemname != "")
                        {
                            if (i.ItemInstance.Item.ToUpper() == itemname.ToUpper())
                            {
                                System.Array.Resize(ref instances, index + 1);
                                instances[index] = i.ItemInstance;
                                index++;
                            }
                        }
                    }
                }
            }
            return instances;
        }
        /// <summary>
        /// Collects every non-null ItemInstance in array order, whether or not it is placed.
        /// </summary>
        public EDMDItemInstance[] GetItemInstances(EDMDItem[] items)
        {
            EDMDItemInstance[] instances = null;
            int index = 0;
            if (items != null)
            {
                foreach (EDMDItem i in items)
                {
                    if (i.ItemInstance != null)
                    {
                        System.Array.Resize(ref instances, index + 1);
                        instances[index] = i.ItemInstance;
                        index++;
                    }
                }
            }
            return instances;
        }
        /// <summary>
        /// Case-insensitive on Shape. Items with a null or empty Shape, or an empty shapeId, never
        /// match.
        /// </summary>
        public EDMDItem GetItemByShapeId(string shapeId, EDMDItem[] items)
        {
            if (items != null)
            {
                foreach (EDMDItem i in items)
                {
                    if (i.Shape != null && i.Shape != "" && shapeId != "")
                    {
                        if (i.Shape.ToUpper() == shapeId.ToUpper())
                        {
                            return i;
                        }
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// Only items with ItemType exactly "single" qualify, and the Identifier.Number match is
        /// case-sensitive. The list is turned into an array only when it is non-empty, so no match
        /// gives null, like the other searches here.
        /// </summary>
        public EDMDItem[] GetItemsByIdentifierNumber(string identifierID, EDMDItem[] items)
        {
            List<EDMDItem> outItems = new List<EDMDItem>();
            if (items != null)
            {
                foreach (EDMDItem i in items)
                {
                    if (i.ItemType == "single" && i.Identifier.Number == identifierID)
                    {
                        outItems.Add(i);
                    }
                }
            }
            if (outItems.Count > 0)
            {
                return outItems.ToArray();
            }
            return null;
        }
        /// <summary>
        /// When both the key and name are non-empty, they are compared case-insensitively.
        /// Otherwise they are compared exactly, so an empty name finds the first property whose key
        /// object name is also "".
        /// </summary>
        public EDMDUserProperty GetPropertyByName(string name, EDMDUserProperty[] props)
        {
            if (props != null)
            {
                foreach (EDMDUserProperty p in props)
                {
                    if (p.Key.ObjectName != "" && name != "")
                    {
                        if (p.Key.ObjectName.ToUpper() == name.ToUpper())
                        {
                            return p;
                        }
                    }
                    else if (p.Key.ObjectName == name)
                    {
                        return p;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Uses the same key rules as GetPropertyByName but only considers properties whose runtime
        /// type is exactly EDMDUserAnyProperty. The GetType test also excludes subclasses of that
        /// type.
        /// </summary>
        public EDMDUserAnyProperty GetAnyPropertyByName(string name, EDMDUserProperty[] props)
        {
            if (props != null)
            {
                foreach (EDMDUserProperty p in props)
                {
                    if (p.GetType() == typeof(EDMDUserAnyProperty))
                    {
                        if (p.Key.ObjectName != "" && name != "")
                        {
                            if (p.Key.ObjectName.ToUpper() == name.ToUpper())
                            {
                                return (EDMDUserAnyProperty)p;
                            }
                        }
                        else if (p.Key.ObjectName == name)
                        {
                            return (EDMDUserAnyProperty)p;
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Returns "" rather than null when no property has that key.
        /// </summary>
        public string GetPropertyValueByName(string name, EDMDUserProperty[] props)
        {
            EDMDUserProperty p = GetPropertyByName(name, props);
            if (p != null)
            {
                return p.GetValue();
            }
            return "";
        }

        /// <summary>
        /// Basic has no case of its own and falls to micron along with Metric, so converting Basic
        /// to IDF units and back yields Metric.
        /// </summary>
        public static cwUDTDEF.clsECADRevisions.IDFUnits UnitsEnumToIDFUnits(UnitsEnum units)
        {
            switch (units)
            {
                case UnitsEnum.Inches:
                    return cwUDTDEF.clsECADRevisions.IDFUnits.tenThousandInch;
                case UnitsEnum.Metric:
                    return cwUDTDEF.clsECADRevisions.IDFUnits.micron;
                case UnitsEnum.Mils:
                    return cwUDTDEF.clsECADRevisions.IDFUnits.thou;
                default:
                    return cwUDTDEF.clsECADRevisions.IDFUnits.micron;
            }
        }

        /// <summary>
        /// Reverse of UnitsEnumToIDFUnits. Any IDF unit not listed reads as Metric.
        /// </summary>
        public static UnitsEnum UnitsEnumFromIDFUnits(cwUDTDEF.clsECADRevisions.IDFUnits units)
        {
            switch (units)
            {
                case cwUDTDEF.clsECADRevisions.IDFUnits.tenThousandInch:
                    return UnitsEnum.Inches;
                case cwUDTDEF.clsECADRevisions.IDFUnits.micron:
                    return UnitsEnum.Metric;
                case cwUDTDEF.clsECADRevisions.IDFUnits.thou:
                    return UnitsEnum.Mils;
                default:
                    return UnitsEnum.Metric;
            }
        }
        /// <summary>
        /// 0 (mils) maps to Mils, 1 (same as the CAD host) and 2 (millimetres) to Metric. Any other
        /// byte falls back to Metric.
        /// </summary>
        public static UnitsEnum UnitsEnumFromExportUnits(byte units)
        {
            switch (units)
            {
                case (byte)0:
                    return UnitsEnum.Mils;
                case (byte)1:
                    return UnitsEnum.Metric;
                case (byte)2:
                    return UnitsEnum.Metric;
                default:
                    return UnitsEnum.Metric;
            }
        }
        /// <summary>
        /// Looks up the input unit, then the output unit, and multiplies by the matching factor.
        /// For example, 90 Degs to Rads gives π/2 ≈ 1.5708, and 900 TenthsDegs to Degs gives 90. A
        /// pair with no case returns valIn unchanged.
        /// </summary>
        public static double ConvertAngularUnits(double valIn, AngularUnitsEnum UnitsIn, AngularUnitsEnum UnitsOut)
        {
            switch (UnitsIn)
            {
                case AngularUnitsEnum.Degs:
                    switch (UnitsOut)
                    {
                        case AngularUnitsEnum.Degs:
                            return valIn;
                        case AngularUnitsEnum.Rads:
                            return valIn * (System.Math.PI / 180.0);
                        case AngularUnitsEnum.TenthsDegs:
                            return valIn * 10.0;
                    }
                    break;
                case AngularUnitsEnum.Rads:
                    switch (UnitsOut)
                    {
                        case AngularUnitsEnum.Degs:
                            return valIn * (180.0 / System.Math.PI);
                        case AngularUnitsEnum.Rads:
                            return valIn;
                        case AngularUnitsEnum.TenthsDegs:
                            // Goes through degrees, so 1 radian becomes about 57.296 degrees,
                            // which is 572.96 tenths.
                            return valIn * (180.0 / System.Math.PI) * 10.0;
                    }
                    break;
                case AngularUnitsEnum.TenthsDegs:
                    switch (UnitsOut)
                    {
                        case AngularUnitsEnum.Degs:
                            return valIn * UnitsArc;
                        case AngularUnitsEnum.Rads:
                            return valIn * UnitsArc * (System.Math.PI / 180.0);
                        case AngularUnitsEnum.TenthsDegs:
                            return valIn;
                    }
                    break;
            }
            return valIn;
        }
        /// <summary>
        /// Converts between the four length units using the millimetre factors above. Every result
        /// in Basic is rounded to a whole number with Math.Round, which rounds halves to even. A
        /// pair with no case returns valIn unchanged.
        /// </summary>
        public static double ConvertUnits(double valIn, UnitsEnum UnitsIn, UnitsEnum UnitsOut)
        {
            switch (UnitsIn)
            {
                case UnitsEnum.Inches:
                    switch (UnitsOut)
                    {
                        case UnitsEnum.Inches:
                            return valIn;
                        case UnitsEnum.Metric:
                            return valIn * UnitsInch;
                        case UnitsEnum.Mils:
                            // Dividing by 0.001 multiplies by 1000, so 2 inches becomes 2000 mils.
                            return valIn / 0.001;
                        case UnitsEnum.Basic:
                            // 1 inch becomes 25.4 / (25.4 / 38100), which is 38100 basic units.
                            return System.Math.Round((double)(valIn * UnitsInch / UnitsBasic), 0);
                    }
                    break;
                case UnitsEnum.Metric:
                    switch (UnitsOut)
                    {
                        case UnitsEnum.Inches:
                            return valIn / UnitsInch;
                        case UnitsEnum.Metric:
                            return valIn;
                        case UnitsEnum.Mils:
                            return valIn / UnitsMils;
                        case UnitsEnum.Basic:
                            // 1 mm becomes 1500 basic units exactly; 0.0007 mm becomes 1.05, which
                            // rounds to 1.
                            return System.Math.Round((double)(valIn / UnitsBasic), 0);
                    }
                    break;
                case UnitsEnum.Mils:
                    switch (UnitsOut)
                    {
                        case UnitsEnum.Inches:
                            return valIn * 0.001;
                        case UnitsEnum.Metric:
                            return valIn * UnitsMils;
                        case UnitsEnum.Mils:
                            return valIn;
                        case UnitsEnum.Basic:
                            // 1 mil is 38.1 basic units, which rounds to 38, so very small mil
                            // values lose precision in Basic.
                            return System.Math.Round((double)(valIn * UnitsMils / UnitsBasic), 0);
                    }
                    break;
                case UnitsEnum.Basic:
                    switch (UnitsOut)
                    {
                        case UnitsEnum.Inches:
                            // 38100 basic units become 25.4 mm, divided by 25.4, which is 1 inch.
                            return valIn * UnitsBasic / UnitsInch;
                        case UnitsEnum.Metric:
                            return valIn * UnitsBasic;
                        case UnitsEnum.Mils:
                            return valIn * UnitsBasic / UnitsMils;
                        case UnitsEnum.Basic:
                            // Basic to Basic still rounds, so 12.6 comes back as 13.
                            return System.Math.Round((double)valIn, 0);
                    }
                    break;
            }
            return valIn;
        }

        /// <summary>
        /// Matching is exact, so only the listed upper-case and lower-case spellings are
        /// recognised. Mixed case such as "Inches", unknown text and null all fall to Metric. Every
        /// string that UnitsToString produces maps back to its own unit.
        /// </summary>
        public static UnitsEnum UnitsFromString(string units)
        {
            switch (units)
            {
                case "IDX_DESIGN_SUMMARY_UNITS_BASIC": return UnitsEnum.Basic;
                case "BASIC": return UnitsEnum.Basic;
                case "basic": return UnitsEnum.Basic;
                case "IDX_DESIGN_SUMMARY_UNITS_INCHES": return UnitsEnum.Inches;
                case "IDX_DESIGN_SUMMARY_UNITS_INCH": return UnitsEnum.Inches;
                case "INCHES": return UnitsEnum.Inches;
                case "inches": return UnitsEnum.Inches;
                case "IN": return UnitsEnum.Inches;
                case "in": return UnitsEnum.Inches;
                case "IDX_DESIGN_SUMMARY_UNITS_MM": return UnitsEnum.Metric;
                case "MM": return UnitsEnum.Metric;
                case "mm": return UnitsEnum.Metric;
                case "IDX_DESIGN_SUMMARY_UNITS_MILS": return UnitsEnum.Mils;
                case "IDX_DESIGN_SUMMARY_UNITS_MIL": return UnitsEnum.Mils;
                case "MILS": return UnitsEnum.Mils;
                case "mils": return UnitsEnum.Mils;
                case "MIL": return UnitsEnum.Mils;
                case "mil": return UnitsEnum.Mils;
                default: return UnitsEnum.Metric;
            }
        }

        /// <summary>
        /// Only degrees and radians are recognised, in all upper-case or all lower-case; any other
        /// text, null included, reads as Degs. There is no string that yields TenthsDegs.
        /// </summary>
        public static AngularUnitsEnum AngularUnitsFromString(string units)
        {
            switch (units)
            {
                case "DEGREES": return AngularUnitsEnum.Degs;
                case "degrees": return AngularUnitsEnum.Degs;
                case "DEGS": return AngularUnitsEnum.Degs;
                case "degs": return AngularUnitsEnum.Degs;
                case "RADIANS": return AngularUnitsEnum.Rads;
                case "radians": return AngularUnitsEnum.Rads;
                case "RADS": return AngularUnitsEnum.Rads;
                case "rads": return AngularUnitsEnum.Rads;
                default: return AngularUnitsEnum.Degs;
            }
        }

        /// <summary>
        /// TenthsDegs has no name and gives "". The Degrees and euDegrees aliases give "degrees".
        /// </summary>
        public static string AngularUnitsToString(AngularUnitsEnum angUnits)
        {
            switch (angUnits)
            {
                case AngularUnitsEnum.Degs:
                    return "degrees";
                case AngularUnitsEnum.Rads:
                    return "radians";
                default: 
                    return "";
            }
        }

        public static string UnitsToString(UnitsEnum units)
        {
            switch (units)
            {
                // Big string is uppercase
                case UnitsEnum.Basic:
                    return "IDX_DESIGN_SUMMARY_UNITS_BASIC";
                case UnitsEnum.Inches:
                    return "IDX_DESIGN_SUMMARY_UNITS_INCH";
                case UnitsEnum.Metric:
                    return "IDX_DESIGN_SUMMARY_UNITS_MM";
                case UnitsEnum.Mils:
                    return "IDX_DESIGN_SUMMARY_UNITS_MIL";
                default:
                    return "";
            }
        }
        public static string UnitsToSmallString(UnitsEnum units)
        {
            switch (units)
            {
                // Small strings are lowercase
                case UnitsEnum.Basic:
                    return "basic";
                case UnitsEnum.Inches:
                    return "inch";
                case UnitsEnum.Metric:
                    return "mm";
                case UnitsEnum.Mils:
                    return "mil";
                default:
                    return "";
            }
        }
        /// <summary>
        /// Basic has no abbreviation, so it gives "" just like an unknown value.
        /// </summary>
        public static string UnitsToFundamentalString(UnitsEnum units)
        {
            switch (units)
            {
                // fundamental strings are abbreviations
                case UnitsEnum.Basic:
                    return "";
                case UnitsEnum.Inches:
                    return "in";
                case UnitsEnum.Metric:
                    return "mm";
                case UnitsEnum.Mils:
                    return "mil";
                default:
                    return "";
            }
        }
    }
    /// <summary>
    /// Text element placed by two corner points. The UpperLeft and LowerRight strings are
    /// serialized and hold point ids. The two XmlIgnore point fields hold the resolved points and
    /// are not written to the XML.
    /// </summary>
    public class EDMDSimpleText : EDMDBase
    {
        [System.Xml.Serialization.XmlElement()]
        public string TextValue;
        [System.Xml.Serialization.XmlElement()]
        public string UpperLeft;
        [System.Xml.Serialization.XmlElement()]
        public string LowerRight;
        [System.Xml.Serialization.XmlElement()]
        public string FontFace;
        [System.Xml.Serialization.XmlElement()]
        public string FontFamily;
        [System.Xml.Serialization.XmlElement()]
        public string FontStyle;
        [System.Xml.Serialization.XmlElement()]
        public string FontWeight;
        [System.Xml.Serialization.XmlElement()]
        public string TextDecoration;
        [System.Xml.Serialization.XmlElement()]
        public string VerticalAlignment;
        [System.Xml.Serialization.XmlElement()]
        public string HorizontalAlignment;
        [System.Xml.Serialization.XmlIgnore]
        public EDMDCartesianPoint UpperLeftPoint;
        [System.Xml.Serialization.XmlIgnore]
        public EDMDCartesianPoint LowerRightPoint;

        /// <summary>
        /// The note is in millimetres, with Ypos at its bottom edge. The upper-left corner is
        /// (Xpos, Ypos + Height) and the lower-right corner is (Xpos + Length, Ypos), both
        /// converted to units. For example, a note at (10, 20) mm with Height 5 and Length 30,
        /// converted to Mils, gives corners (393.70, 984.25) and (1574.80, 787.40). Only the point
        /// objects are filled, and the UpperLeft and LowerRight id strings stay unassigned here.
        /// </summary>
        public static EDMDSimpleText SimpleTextFromUDTNote(cwUDTDEF.clsNote note, EDMDBase.UnitsEnum units)
        {
            EDMDSimpleText txtOut = new EDMDSimpleText();
            txtOut.UpperLeftPoint = new EDMDCartesianPoint(EDMDBase.ConvertUnits(note.Xpos, EDMDBase.UnitsEnum.Metric, units),
                                                                EDMDBase.ConvertUnits(note.Ypos + note.Height,EDMDBase.UnitsEnum.Metric, units), units);
            txtOut.LowerRightPoint = new EDMDCartesianPoint(EDMDBase.ConvertUnits(note.Xpos + note.Length, EDMDBase.UnitsEnum.Metric, units),
                EDMDBase.ConvertUnits(note.Ypos, EDMDBase.UnitsEnum.Metric, units), units);
            txtOut.TextValue = note.Text;
            txtOut.FontFace = note.Font;
            // Font family, style and weight are fixed values; TextDecoration and both alignments
            // stay null.
            txtOut.FontFamily = EDMDSimpleText.EDMDFontFamily.Serif;
            txtOut.FontStyle = EDMDSimpleText.EDMDFontStyle.Normal;
            txtOut.FontWeight = EDMDSimpleText.EDMDFontWeight.Normal;
            return txtOut;
        }
        /// <summary>
        /// Inverse of SimpleTextFromUDTNote. It resolves the corner points by id, then rebuilds the
        /// note in millimetres from them. Xpos comes from the upper-left X and Ypos from the
        /// lower-right Y. Height is the upper-left Y minus the lower-right Y, and Length is the
        /// lower-right X minus the upper-left X.
        /// </summary>
        public cwUDTDEF.clsNote ToUDTNote(EDMDCartesianPoint[] points, EDMDBase.UnitsEnum unitsIn)
        {
            cwUDTDEF.clsNote noteOut = new cwUDTDEF.clsNote();
            if (points != null)
            {
                // The loop does not stop at a match, so if two points share an id the later one is
                // used. With a null array the point fields keep whatever they already hold.
                foreach (EDMDCartesianPoint p in points)
                {
                    if (p.id == this.UpperLeft)
                    {
                        this.UpperLeftPoint = p;
                    }
                    if (p.id == this.LowerRight)
                    {
                        this.LowerRightPoint = p;

                    }
                }
            }
            if (this.UpperLeftPoint != null)
            {
                // Coordinates are stored as text and parsed with StringToDouble, so an unparsable
                // value reads as 0 before the conversion.
                noteOut.Xpos = EDMDBase.ConvertUnits(this.StringToDouble(this.UpperLeftPoint.X.Value), unitsIn, EDMDBase.UnitsEnum.Metric);
                // This is only a fallback for a note with no lower-right point; in that case
                // Height and Length stay at their defaults.
                noteOut.Ypos = EDMDBase.ConvertUnits(this.StringToDouble(this.UpperLeftPoint.Y.Value), unitsIn, EDMDBase.UnitsEnum.Metric);
                if (this.LowerRightPoint != null)
                {
                    // Moves Ypos to the bottom edge so that Height comes out positive. Tracing the
                    // earlier example in Mils: Ypos is 787.40 mils, or 20 mm, and Height is 25 −
                    // 20 = 5 mm.
                    noteOut.Ypos = EDMDBase.ConvertUnits(this.StringToDouble(this.LowerRightPoint.Y.Value), unitsIn, EDMDBase.UnitsEnum.Metric);
                    noteOut.Height = EDMDBase.ConvertUnits(this.StringToDouble(this.UpperLeftPoint.Y.Value), unitsIn, EDMDBase.UnitsEnum.Metric) - noteOut.Ypos;
                    noteOut.Length = EDMDBase.ConvertUnits(this.StringToDouble(this.LowerRightPoint.X.Value), unitsIn, EDMDBase.UnitsEnum.Metric) - noteOut.Xpos;
                }
            }
            noteOut.Text = TextValue;
            return noteOut;
        }

        /// <summary>
        /// String constants for the TextDecoration field. The nested classes below hold values for
        /// the font and alignment fields in the same way.
        /// </summary>
        public class EDMDTextDecoration
        {
            public static string None = "None";
            public static string Underline = "Underline";
            public static string Overline = "Overline";
            public static string LineThrough = "LineThrough";
        }
        public class EDMDFontFamily
        {
            public static string Serif = "Serif";
            public static string SansSerif = "SansSerif";
            public static string Cursive = "Cursive";
            public static string Monospace = "Monospace";
        }
        public class EDMDFontStyle
        {
            public static string Normal = "Normal";
            public static string Italic = "Italic";
            public static string Oblique = "Oblique";
        }
        public class EDMDFontWeight
        {
            public static string Normal = "Normal";
            public static string Bold = "Bold";
            public static string Bolder = "Bolder";
            public static string Lighter = "Lighter";
        }
        /// <summary>
        /// The alignment values are lower-case, while the font and decoration values above are
        /// capitalised; they are written to the XML exactly as given.
        /// </summary>
        public class EDMDVerticalAlignment
        {
            public static string Top = "top";
            public static string Bottom = "bottom";
            public static string Middle = "middle";
            public static string Stretch = "stretch";
        }
        public class EDMDHorizontalAlignment
        {
            public static string Left = "left";
            public static string Right = "right";
            public static string Center = "center";
            public static string Stretch = "stretch";
        }
    }
}
