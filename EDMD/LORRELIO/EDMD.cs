/*
 * Holds the XML-serializable classes for EDMD data-set elements, and converts between them and the
 * cwUDTDEF revision, component and instance objects. The data-set body rebuilds deleted components
 * from the change history and sets their status from assembly items' Accept values. Items keep an
 * Accept flag plus a "SolidWorksRevisionStatus" user property: SetAccept writes it as a byte and
 * GetRevisionStatus parses it back. External sources store a path as a directory in Location plus
 * an IDX_DESIGN_FILE property. Transformations keep a rotation matrix as strings, with the bottom
 * side marked by a negated second row. The numbered subclasses only carry a different EDMDType
 * tag.
 */
using belbeLor;
using cwOPTDEF;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Serialization;
using static LORRELIO.EDMDBase;
using static LORRELIO.EDMDMain;

namespace LORRELIO
{
    public partial class EDMDDataSetBody : EDMDBase
    {
        /// <summary>
        /// Static, so one value is shared by every data-set body. It is excluded from XML
        /// serialization.
        /// </summary>
        [XmlIgnore]
        public static string ECADSystemName = "";

        /// <summary>
        /// Groups three independent flags for an instance. Nothing in this class sets them.
        /// </summary>
        public class InstanceChanged { 
            public bool IsAdded;
            public bool IsDeleted;
            public bool IsMoved;
        }


        /// <summary>
        /// Handles adding deleted components from the history record to the 
        /// components collection
        /// </summary>
        /// <param name="prevRevs">clsECADRevisions object containing previous
        /// revisions from clsScratchSolution object </param>
        /// <param name="retParts">Array of clsComponent objects representing
        /// the components collection</param>
        /// <param name="partsCount">integer representing the number of components
        /// in the retParts collection</param>
        private void AddDeletedComponentFromECADChangeFile(ref cwUDTDEF.clsECADRevisions prevRevs, ref cwUDTDEF.clsComponent[] retParts, int partsCount, string msgType)
        {
            // Only changes that have a user property whose key name contains
            // IDX_TRANSACTION_SUBTYPE2 (compared in upper case) and whose value is
            // IDX_OBJECT_COMPONENT are handled. The change must also have a deleted instance name
            // and a NewItem with Sequence of at least 1. Each such change contributes at most one
            // restored instance, because every path out of a handled property breaks the property
            // loop.
            if (mChanges != null && mChanges.AbstractChanges != null)
            {
                foreach (var trans in mChanges.AbstractChanges)
                {
                    if (trans.Change != null)
                    {
                        foreach (var change in trans.Change)
                        {
                            foreach (var prop in change.UserProperty)
                            {
                                if (prop.Key.ObjectName.ToUpper().Contains("IDX_TRANSACTION_SUBTYPE2") &&
                                    prop.GetValue() == "IDX_OBJECT_COMPONENT" &&
                                    change.DeletedInstanceName != null && change.NewItem != null && change.NewItem.Sequence >= 1)
                                {

                                    // These locals are reset for every matching property, so the
                                    // lookups of different changes never share state.
                                    bool retNoRefDes = false;
                                    bool instanceFound = false;
                                    string refDes = "";
                                    cwUDTDEF.clsComponent retComp = null;
                                    string deletedItemNum = change.DeletedInstanceName.ObjectName;

                                    // Takes the first property whose key is "refdes", compared
                                    // without regard to case. If none exists, refDes stays empty.
                                    if (change.DeletedInstanceName.UserProperty != null)
                                    {
                                        foreach (EDMDUserProperty p in change.DeletedInstanceName.UserProperty)
                                        {
                                            if (string.Compare(p.Key.ObjectName, "refdes", true) == 0)
                                            {
                                                refDes = p.GetValue();
                                                break;
                                            }
                                        }
                                    }

                                    // With no reference designator but a deleted item name,
                                    // matching falls back to the instance ID. Because the RefDes
                                    // comparison is still tried first, an instance whose RefDes is
                                    // empty also matches when refDes is empty.
                                    if (refDes == "" && deletedItemNum != "")
                                    {
                                        retNoRefDes = true;
                                    }

                                    //check components list to see if instance has already been added 
                                    for (int i = 0; i < partsCount; i++)
                                    {
                                        for (int j = 0; j < retParts[i].nInstances; j++)
                                        {
                                            if (string.Compare(retParts[i].Instances[j].RefDes, refDes, true) == 0 ||
                                                (retNoRefDes && string.Compare(retParts[i].Instances[j].ID, deletedItemNum, true) == 0))
                                            {
                                                instanceFound = true;
                                                break;
                                            }
                                        }
                                        if (instanceFound)
                                        {
                                            break;
                                        }
                                    }

                                    // This break leaves the property loop, so processing moves on
                                    // to the next change.
                                    if (instanceFound)
                                    {
                                        break;
                                    }

                                    // Searches the revisions from the last index back to the
                                    // first, and only their first board. The first hit wins, so
                                    // with revisions [A, B] both holding the instance, the copy
                                    // comes from B.
                                    for (int i = prevRevs.Revisions.Length - 1; i >= 0; i--)
                                    {
                                        cwUDTDEF.clsRevision checkRev = prevRevs.Revisions[i];

                                        for (int j = 0; j < checkRev.objECAD.Boards[0].nComponents; j++)
                                        {
                                            for (int k = 0; k < checkRev.objECAD.Boards[0].Components[j].nInstances; k++)
                                            {
                                                if (string.Compare(checkRev.objECAD.Boards[0].Components[j].Instances[k].RefDes, refDes, true) == 0 ||
                                                    (retNoRefDes && string.Compare(checkRev.objECAD.Boards[0].Components[j].Instances[k].ID, deletedItemNum, true) == 0))
                                                {
                                                    // The whole component is copied, then cut down to
                                                    // the one matched instance. This keeps the caller's
                                                    // revision history untouched and gives a
                                                    // one-instance component ready to merge.
                                                    retComp = checkRev.objECAD.Boards[0].Components[j].CopyNoSerialise();
                                                    cwUDTDEF.clsInstance tmp = new cwUDTDEF.clsInstance();

                                                    // Finds the same instance again in the copy, so that
                                                    // the kept instance is a copy as well. If nothing
                                                    // matched, tmp stays a new empty instance.
                                                    for (int l = 0; l < retComp.Instances.Length; l++)
                                                    {
                                                        if (string.Compare(retComp.Instances[l].RefDes, refDes, true) == 0 ||
                                                            (retNoRefDes && string.Compare(retComp.Instances[l].ID, deletedItemNum, true) == 0))
                                                        {
                                                            tmp = retComp.Instances[l].CopyNoSerialise();
                                                            break;
                                                        }
                                                    }

                                                    Array.Resize(ref retComp.Instances, 1);
                                                    retComp.Instances[0] = tmp;
                                                    retComp.nInstances = 1;
                                                    // For a "Response" message the status comes from the
                                                    // Accept value of the assembly item named by the
                                                    // change's NewItem number. This also updates the
                                                    // shared hasRejections and revStatus fields. Any
                                                    // other message type marks the instance IN_PROCESS.
                                                    if (msgType == "Response")
                                                    {
                                                        retComp.Instances[0].Status = GetStatusFromAssemblyItem(change.NewItem.Number);

                                                        if (retComp.Instances[0].Status == cwUDTDEF.clsInstance.RevisionStatus.Rejected)
                                                        {
                                                            hasRejections = true;
                                                        }

                                                        revStatus = cwUDTDEF.clsRevision.RevisionStatus.COMPLIANT;
                                                    }
                                                    else
                                                    {
                                                        retComp.Instances[0].Status = cwUDTDEF.clsInstance.RevisionStatus.IN_PROCESS;
                                                    }
                                                    retComp.Instances[0].Changed = cwUDTDEF.clsInstance.InstanceChanged.Deleted;
                                                    // The note is taken from the history record with
                                                    // false as the second argument. The same call is
                                                    // repeated when the instance is merged into an
                                                    // existing part.
                                                    retComp.Instances[0].EDMDChangeNote = GetChangeNoteFromHistoryRecord(change, false);
                                                    break;
                                                }
                                            }
                                            if (retComp != null)
                                            {
                                                break;
                                            }
                                        }

                                        if (retComp != null)
                                        {
                                            break;
                                        }
                                    }

                                    // Merging: an existing part with the same Name and CADPath,
                                    // compared without regard to case, gets the instance appended.
                                    // Otherwise the whole one-instance component is appended as a
                                    // new part.
                                    if (retComp != null)
                                    {
                                        bool found = false;

                                        for (int m = 0; m < partsCount; m++)
                                        {
                                            if (string.Compare(retParts[m].Name, retComp.Name, true) == 0 &&
                                                string.Compare(retParts[m].CADPath, retComp.CADPath, true) == 0)
                                            {
                                                // The array grows by one and the new instance goes
                                                // at the old count index before nInstances is
                                                // raised. For example, with nInstances 2 the
                                                // instance lands at index 2 and the count becomes 3.
                                                Array.Resize(ref retParts[m].Instances, retParts[m].nInstances + 1);
                                                retParts[m].Instances[retParts[m].nInstances] = retComp.Instances[0].CopyNoSerialise();
                                                if (msgType == "Response")
                                                {
                                                    retParts[m].Instances[retParts[m].nInstances].Status = retComp.Instances[0].Status;
                                                }
                                                else
                                                {
                                                    retParts[m].Instances[retParts[m].nInstances].Status = cwUDTDEF.clsInstance.RevisionStatus.IN_PROCESS;
                                                }
                                                retParts[m].Instances[retParts[m].nInstances].Changed = cwUDTDEF.clsInstance.InstanceChanged.Deleted;
                                                retParts[m].Instances[retParts[m].nInstances].EDMDChangeNote = GetChangeNoteFromHistoryRecord(change, false);
                                                retParts[m].nInstances += 1;
                                                found = true;
                                                break;
                                            }
                                        }

                                        if (found)
                                        {
                                            break;
                                        }

                                        if (!found)
                                        {
                                            // partsCount is passed by value, so raising it here
                                            // only matters inside this call. The caller sees the
                                            // new part through the ref array's length. For
                                            // example, with partsCount 3 the array becomes length
                                            // 4 and the copy goes at index 3.
                                            Array.Resize(ref retParts, partsCount + 1);
                                            retParts[partsCount] = retComp.CopyNoSerialise();
                                            partsCount += 1;
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Looks only at items of type "assembly" and stops at the first whose Identifier.Number
        /// equals the given number. Accept "true" gives COMPLIANT and "false" gives Rejected. A
        /// missing Accept, any other value, or no match leaves the COMPLIANT default.
        /// </summary>
        private cwUDTDEF.clsInstance.RevisionStatus GetStatusFromAssemblyItem(string assemItemNumber)
        {
            cwUDTDEF.clsInstance.RevisionStatus retStatus = cwUDTDEF.clsInstance.RevisionStatus.COMPLIANT;

            EDMDItem[] items = GetItemsByType("assembly", Items());

            foreach (EDMDItem item in items)
            {
                if (item.Identifier != null && item.Identifier.Number == assemItemNumber)
                {
                    if (item.Accept?.Value == "true")
                    {
                        retStatus = cwUDTDEF.clsInstance.RevisionStatus.COMPLIANT;
                        break;
                    }
                    else if (item.Accept?.Value == "false")
                    {
                        retStatus = cwUDTDEF.clsInstance.RevisionStatus.Rejected;
                        break;
                    }
                    break;
                }
            }

            return retStatus;
        }
    }

    [EDMDType(Namespaces.NS_FOUNDATION, "EDMDDataSetBody")]
    public class EDMDDataSetBody5 : EDMDDataSetBody { }

    public class EDMDRole : EDMDBase
    {
        [EDMDElement("Actor", "administration")]
        public string Actor;

        [EDMDElement("RoleName", "administration")]
        public EDMDName RoleName;

        [EDMDElement("RoleType", "administration")]
        public string RoleType;

        [EDMDElement("Category", "administration")]
        public string Category;

        [EDMDElement("Function", "administration")]
        public string Function;

        [EDMDElement("Context", "administration")]
        public string Context;
    }

    public class EDMDPerson : EDMDBase
    {
        /// <summary>
        /// Written as an XML attribute rather than an element.
        /// </summary>
        [XmlAttribute]
        public string id;

        [EDMDElement("GivenName", "administration")]
        public string GivenName;

        [EDMDElement("Initials", "administration")]
        public string Initials;

        [EDMDElement("EMailAddress", "administration")]
        public string EmailAddress;

        [EDMDElement("PhoneNumber", "administration")]
        public string PhoneNumber;

        [EDMDElement("FaxNumber", "administration")]
        public string FaxNumber;

        /// <summary>
        /// Starts empty instead of null.
        /// </summary>
        [EDMDElement("SurName", "administration")]
        public string SurName = "";
    }

    /// <summary>
    /// Base type for the versioned EDMDSystem5. The XmlInclude lets the serializer accept the
    /// subclass where this type is declared.
    /// </summary>
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    [XmlInclude(typeof(EDMDSystem5))]
    public class EDMDSystem : EDMDExtensibleObject
    {
        public string GlobalName;

        public EDMDSystem() { }

        /// <summary>
        /// Sets only the id and global name. Every other field keeps its default.
        /// </summary>
        public EDMDSystem(string id, string globalName)
        {
            this.id = id;
            this.GlobalName = globalName;
        }
    }

    [EDMDType(Namespaces.NS_FOUNDATION, "EDMDSystem")]
    public class EDMDSystem5 : EDMDSystem { }


    [EDMDType(Namespaces.NS_EXTERNAL, "EDMDExternalGeometricModel")]
    public class EDMDExternalGeometricModel : EDMDExtensibleObject
    {
        [EDMDElement("ShapeDescriptionType", "foundation")]
        public string ShapeDescriptionType;

        [EDMDElement("ExternalSource", "external")]
        public string ExternalSource;

        public EDMDExternalGeometricModel() { }

        public EDMDExternalGeometricModel(string id, string shapedesc, string externalsrc)
        {
            this.id = id;
            this.ShapeDescriptionType = shapedesc;
            this.ExternalSource = externalsrc;
        }
    }

    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    [XmlInclude(typeof(EDMDExternalSource4))]
    [XmlInclude(typeof(EDMDExternalSource5))]
    public class EDMDExternalSource : EDMDExtensibleObject
    {
        [EDMDElement("Location", "external")]
        public string Location;

        public EDMDExternalSource() { }

        /// <summary>
        /// Joins Location and the IDX_DESIGN_FILE property value with the platform's directory
        /// separator, so it undoes SetLocation's split. Without that property, only Location is
        /// returned.
        /// </summary>
        public string GetExternalPath()
        {
            string path = Location;
            EDMDUserProperty prop = GetPropertyByName("IDX_DESIGN_FILE", UserProperty);

            if (prop != null)
            {
                path += System.IO.Path.DirectorySeparatorChar + prop.GetValue();
            }

            return path;
        }

        public EDMDExternalSource(string id, string Name, string Location, EDMDUserSimpleProperty[] props)
        {
            this.id = id;
            this.Name = Name;
            this.Location = Location;
            this.UserProperty = props;
        }
        


        /// <summary>
        /// Only the first property with a non-empty SystemScope decides the result; later
        /// properties are ignored. The result is true when that scope starts with "MCAD" in any
        /// case. With no properties, or no scope set, it returns false.
        /// </summary>
        public bool IsMCAD()
        {
            if(this.UserProperty != null) {
                foreach (var prop in this.UserProperty)
                {
                    if (!string.IsNullOrEmpty(prop.Key.SystemScope))
                    {
                        return prop.Key.SystemScope.ToUpper().StartsWith("MCAD");
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Location is always cleared first. An empty location therefore clears it and leaves any
        /// existing file property unchanged. Otherwise the path is split: a path ending in
        /// board.idx under a folder stores the folder in Location and "board.idx" in
        /// IDX_DESIGN_FILE. The scope is used only when that property has to be created.
        /// </summary>
        public void SetLocation(string location, string scope)
        {
            EDMDUserProperty fileProp = GetPropertyByName("IDX_DESIGN_FILE", UserProperty);
            string file = "";
            string path = "";
            Location = "";

            if (location != "")
            {
                file = Path.GetFileName(location);
                path = Path.GetDirectoryName(location);
                this.Location = path;

                if (fileProp == null)
                {
                    fileProp = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_DESIGN_FILE"), file);
                    EDMD.Common.AddItem(ref UserProperty, fileProp, "", false);
                }
                else
                {
                    fileProp.SetValue(file);
                }
            }
        }

        /// <summary>
        /// Builds a version-4 external source with six scoped properties: design type, units,
        /// design id, file, board name and release assembly id. The title and assembly id default
        /// to empty strings.
        /// </summary>
        public static EDMDExternalSource4 GetDefault(string id, string name, string location, EDMDBase.UnitsEnum units, string scope, string title = "", string engReleaseAssemID = "")
        {
            string file = "";
            string path = "";
            
            EDMDExternalSource4 source = new EDMDExternalSource4() {
                id = id,
                Name = name,
                Location = ""
            };

            // An empty location leaves both Location and the file property empty. A bare file name
            // has no directory part, so Location also ends up empty.
            if (location != "")
            {
                file = Path.GetFileName(location);
                path = Path.GetDirectoryName(location);
                source.Location = path;
            }



            source.UserProperty = new EDMDUserSimpleProperty10[]{
                new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_DESIGN_TYPE"), "IDX_DESIGN_SUMMARY_TYPE_PCBLAYOUT"),
                new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_DESIGN_UNITS"), UnitsToString(units)),
                new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_DESIGN_ID"), "IDX_DESIGN_CURRENT"),
                new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_DESIGN_FILE"), file),
                new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_BOARD_NAME"), title),
                new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "IDX_ENG_RELEASE_ASSEM_ID"), engReleaseAssemID)
            };

            return source;
        }

        
    }
    
    [EDMDType(Namespaces.NS_EXTERNAL, "EDMDExternalSource")]
    public class EDMDExternalSource4 : EDMDExternalSource
    {
        /// <summary>
        /// Passes everything to the base constructor.
        /// </summary>
        public EDMDExternalSource4(string id, string Name, string Location, EDMDUserSimpleProperty[] props) : base(id, Name, Location, props) { }
        public EDMDExternalSource4() { }
    }
    /// <summary>
    /// Derives from the version-4 type, so it keeps its constructors' behaviour but carries the
    /// foundation namespace tag.
    /// </summary>
    [EDMDType(Namespaces.NS_FOUNDATION, "EDMDExternalSource")]
    public class EDMDExternalSource5 : EDMDExternalSource4 { }


    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    [XmlInclude(typeof(EDMDItem5))]
    [XmlInclude(typeof(EDMDItem9))]
    public class EDMDItem : EDMDExtensibleObject
    {
        [EDMDElement(Namespaces.NS_PDM)]
        public string ItemType;

        /// <summary>
        /// Holds every serialized ItemInstance element. The ItemInstance property below exposes
        /// only the first one.
        /// </summary>
        [EDMDElement("ItemInstance", Namespaces.NS_PDM)]
        public List<EDMDItemInstance> nItemInstances = new List<EDMDItemInstance>();

        [EDMDElement(Namespaces.NS_PDM)]
        public EDMDIdentifier Identifier;

        [EDMDElement(Namespaces.NS_PDM)]
        public EDMDName PackageName;

        /// <summary>
        /// The getter returns the first instance, or null when the list is empty. The setter
        /// replaces the whole list, and assigning null clears it.
        /// </summary>
        [XmlIgnore]
        public EDMDItemInstance ItemInstance { get { return nItemInstances.Count == 0 ? null : nItemInstances[0]; } set { nItemInstances.Clear(); if (value != null) nItemInstances.Add(value); } }

        [EDMDElement(Namespaces.NS_PDM)]
        public string Shape;

        [EDMDElement(Namespaces.NS_PDM)]
        public string ReferenceName;

        [EDMDElement("BaseLine", Namespaces.NS_PDM)]
        public EDMDLogicProperty BaseLine;

        [EDMDElement(Namespaces.NS_PDM)]
        public string AssembleToName;

        [EDMDElement("Accept", Namespaces.NS_PDM)]
        public EDMDAccept Accept;

        /// <summary>
        /// Counts calls to IncrementNumber on this item. It is never reset, so each copy gets a
        /// larger offset than the one before.
        /// </summary>
        private int mCopyCount = 0;

        /// <summary>
        /// Does nothing for VERSION_4. Other versions update the PARTNUM property, or add it under
        /// the given scope if it is missing, and always replace PackageName.
        /// </summary>
        public void SetProperties(string partNum, string pkgName, string scope, Namespaces.EDMDSchemaVersion version)
        {
            if (version != Namespaces.EDMDSchemaVersion.VERSION_4)
            {


                EDMDUserProperty prop = GetPropertyByName("PARTNUM", UserProperty);
                if (prop != null)
                {
                    prop.SetValue(partNum);
                }
                else
                {
                    prop = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PARTNUM"), partNum);
                    EDMD.Common.AddItem(ref UserProperty, prop, "", false);
                }

                this.PackageName = new EDMDName(scope, pkgName);
            }
        }

        /// <summary>
        /// A newly created status property stores revStatus, and an existing one is overwritten
        /// with revStatus too. IN_PROCESS returns before Accept is set, so any earlier Accept value stays.
        /// </summary>
        public void SetAccept(cwUDTDEF.clsInstance.RevisionStatus status, cwUDTDEF.clsRevision.RevisionStatus revStatus)
        {
            // The status is stored as the enum's byte value in decimal text. The private
            // GetRevisionStatus parses it back with byte.Parse.
            EDMDUserProperty prop = GetPropertyByName("SolidWorksRevisionStatus", UserProperty);

            if (prop == null)
            {
                prop = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "SolidWorksRevisionStatus"), ((byte)revStatus).ToString());
                EDMD.Common.AddItem(ref UserProperty, prop, "", false);
            }
            else
            {
                prop.SetValue(((byte)revStatus).ToString());
            }

            if (status == cwUDTDEF.clsInstance.RevisionStatus.IN_PROCESS)
            {
                return;
            }

            bool isAccepted = (status == cwUDTDEF.clsInstance.RevisionStatus.COMPLIANT);
            Accept = new EDMDAccept(isAccepted);
        }

        public void SetAccept(bool accept)
        {
            this.Accept = new EDMDAccept(accept);
        }

        /// <summary>
        /// An Accept value on the item itself takes priority. Only without one is the change list
        /// asked by the identifier number; that branch needs Identifier to be non-null. With
        /// neither source, the result is IN_PROCESS.
        /// </summary>
        public cwUDTDEF.clsInstance.RevisionStatus GetInstanceStatus(EDMDChanges changes)
        {
            bool refIsAccept = false;
            cwUDTDEF.clsInstance.RevisionStatus retStatus = cwUDTDEF.clsInstance.RevisionStatus.IN_PROCESS;

            if (this.Accept != null)
            {
                // bool.Parse accepts "true" or "false" in any case and throws on any other text.
                if (bool.Parse(Accept.Value))
                {
                    retStatus = cwUDTDEF.clsInstance.RevisionStatus.COMPLIANT;
                }
                else
                {
                    retStatus = cwUDTDEF.clsInstance.RevisionStatus.Rejected;
                }
            }
            else if (changes != null && changes.GetAcceptedById(this.Identifier.Number, out refIsAccept))
            {
                if (refIsAccept)
                {
                    retStatus = cwUDTDEF.clsInstance.RevisionStatus.COMPLIANT;
                }
                else
                {
                    retStatus = cwUDTDEF.clsInstance.RevisionStatus.Rejected;
                }
            }

            return retStatus;
        }

        /// <summary>
        /// An item without Accept counts as IN_PROCESS. With Accept set, a stored byte value is
        /// returned, except that a stored IN_PROCESS is reported as Rejected. With Accept set but
        /// no stored property, the result is COMPLIANT.
        /// </summary>
        private cwUDTDEF.clsRevision.RevisionStatus GetRevisionStatus()
        {
            cwUDTDEF.clsRevision.RevisionStatus retStatus = cwUDTDEF.clsRevision.RevisionStatus.IN_PROCESS;
            EDMDUserProperty prop = null;

            if (this.Accept != null)
            {
                prop = GetPropertyByName("SolidWorksRevisionStatus", UserProperty);

                if (prop != null)
                {
                    retStatus = (cwUDTDEF.clsRevision.RevisionStatus)byte.Parse(prop.GetValue());
                    if (retStatus == cwUDTDEF.clsRevision.RevisionStatus.IN_PROCESS)
                    {
                        retStatus = cwUDTDEF.clsRevision.RevisionStatus.Rejected;
                    }
                }
                else
                {
                    retStatus = cwUDTDEF.clsRevision.RevisionStatus.COMPLIANT;
                }
            }

            return retStatus;
        }

        /// <summary>
        /// The first item in the array with the same identifier number and a non-null Accept
        /// decides the status. Otherwise this item's own value is used. A null array falls straight
        /// through to the item's own status.
        /// </summary>
        public cwUDTDEF.clsRevision.RevisionStatus GetRevisionStatus(EDMDItem[] items)
        {
            if (items != null)
            {
                foreach (EDMDItem item in items)
                {
                    if (item.Identifier.Number == this.Identifier.Number && item.Accept != null)
                    {
                        return item.GetRevisionStatus();
                    }
                }
            }

            return this.GetRevisionStatus();
        }

        /// <summary>
        /// Returns false when Accept is missing. Otherwise it parses the stored text, which throws
        /// on anything other than a boolean string.
        /// </summary>
        public bool GetAccept()
        {
            bool retVal = false;
            if(Accept != null)
            {
                retVal = bool.Parse(Accept.Value);
            }
            return retVal;
        }

        public EDMDItem() { }
        /// <summary>
        /// With the UseNewIDX3Project option on, a null or empty shape leaves Shape null. With the
        /// option off, any value is stored. BaseLine is created only for true, so false leaves it
        /// null.
        /// </summary>
        public EDMDItem(string id, string name, string description, string itemType, EDMDIdentifier identifier, string shape, bool baseline)
        {
            this.id = id;
            this.Name = name;
            this.Description = description;
            this.ItemType = itemType;
            this.Identifier = identifier;

            if (!clsOptions.Instance.UseNewIDX3Project)
            {
                this.Shape = shape;
            } else if (shape != null && shape.Length > 0)
            {
                this.Shape = shape;
            }

            if (baseline)
            {
                this.BaseLine = new EDMDLogicProperty(baseline);
            }
        }



        /// <summary>
        /// The counter advances even when the number is empty or null, and such a number is
        /// returned unchanged. Otherwise the version part parsed by EDMDBoardInfo goes up by the
        /// running count. For example, version 3 becomes 4 on the first copy and 5 on the second,
        /// since both are computed from the original number.
        /// </summary>
        private string IncrementNumber(string number)
        {
            mCopyCount++;
            if (number != "" && number != null)
            {
                EDMDBoardInfo info = new EDMDBoardInfo(number);
                info.version = (long.Parse(info.version) + mCopyCount).ToString();
                return info.ToString();
            }
            else
            {
                return number;
            }
        }

        /// <summary>
        /// With the option off, an incremented number is always computed, which advances the copy
        /// counter, and it is used only when newId is empty. With the option on, the counter moves
        /// only when newId is empty. The copy keeps the original id, and the scope, version,
        /// revision and sequence of the identifier.
        /// </summary>
        public EDMDItem Copy(string newId)
        {
            bool baseline = false;
            string itemTypeNo = "";
            if (!cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
            {
                itemTypeNo = IncrementNumber(this.Identifier.Number);
                
                if (this.BaseLine != null)
                {
                    baseline = this.BaseLine.GetValue();
                }

                if (newId == "")
                {
                    newId = itemTypeNo;
                }
            }
            else
            {
                if (this.BaseLine != null)
                {
                    baseline = this.BaseLine.GetValue();
                }

                if (newId == "")
                {
                    newId = IncrementNumber(this.Identifier.Number);
                }
                
            }
            EDMDIdentifier newIdentifier = new EDMDIdentifier(
                this.Identifier.SystemScope,
                newId,
                this.Identifier.Version,
                this.Identifier.Revision,
                this.Identifier.Sequence);

            // Only the constructor's fields are carried over. Accept, PackageName, ReferenceName,
            // AssembleToName and the item instances are not set on the copy.
            return new EDMDItem(this.id, this.Name, this.Description, this.ItemType, newIdentifier, this.Shape, baseline);

        }
    }

    /// <summary>
    /// Same item data tagged for the foundation namespace. The version 9 subclass below is tagged
    /// for the PDM namespace.
    /// </summary>
    [EDMDType(Namespaces.NS_FOUNDATION, "EDMDItem")]
    public class EDMDItem5 : EDMDItem { }

    [EDMDType(Namespaces.NS_PDM, "EDMDItem")]
    public class EDMDItem9 : EDMDItem { }

    public class EDMDLogicProperty
    {
        [EDMDElement(Namespaces.NS_PROP)]
        public string Value;

        /// <summary>
        /// Compares exactly with lower-case "true", so a stored "True" reads as false.
        /// </summary>
        public bool GetValue()
        {
            return Value == bool.TrueString.ToLower();
        }

        public EDMDLogicProperty() { }
        public EDMDLogicProperty(bool value)
        {
            // Stores "true" or "false" in lower case, which matches what GetValue compares
            // against.
            this.Value = value.ToString().ToLower();
        }
    }

    public class EDMDValue
    {
        [EDMDElement("Value", Namespaces.NS_PROP)]
        public string Value;

        public EDMDValue() { }

        public EDMDValue(string value)
        {
            this.Value = value;
        }
    }

    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    [XmlInclude(typeof(EDMDTransformation5))]
    [XmlInclude(typeof(EDMDTransformation9))]
    public class EDMDTransformation : EDMDBase
    {
        [EDMDElement("pdm")]
        public string xx;

        [EDMDElement("pdm")]
        public string xy;

        [EDMDElement("pdm")]
        public string xz;

        [EDMDElement("pdm")]
        public string yx;

        [EDMDElement("pdm")]
        public string yy;

        [EDMDElement("pdm")]
        public string yz;

        [EDMDElement("pdm")]
        public string zx;

        [EDMDElement("pdm")]
        public string zy;

        [EDMDElement("pdm")]
        public string zz;

        [EDMDElement("tx", "pdm")]
        public EDMDLengthProperty dx;

        [EDMDElement("ty", "pdm")]
        public EDMDLengthProperty dy;

        [EDMDElement("tz", "pdm")]
        public EDMDLengthProperty dz;

        /// <summary>
        /// Starts as "d2", the string value of Transform2D. No constructor here changes it.
        /// </summary>
        [EDMDElement("pdm")]
        public string TransformationType = StringEnum.GetStringValue(TransformationTypeEnum.Transform2D);
        /// <summary>
        /// Missing translations read as 0. The stored text is converted with StringToDouble.
        /// </summary>
        public double GetX()
        {
            if (dx != null)
            {
                return StringToDouble(dx.Value);
            }
            return 0;
        }

        public double GetY()
        {
            if (dy != null)
            {
                return StringToDouble(dy.Value);
            }
            return 0;
        }

        public double GetZ()
        {
            if (dz != null)
            {
                return StringToDouble(dz.Value);
            }
            return 0;
        }

        public void SetX(double x)
        {
            dx = new EDMDLengthProperty(x);
        }

        public void SetY(double y)
        {
            dy = new EDMDLengthProperty(y);
        }

        public void SetZ(double z)
        {
            dz = new EDMDLengthProperty(z);
        }

        public enum TransformationTypeEnum
        {
            [StringValue("d2")]
            Transform2D,
            [StringValue("d3")]
            Transform3D
        }

        public EDMDTransformation() { }

        /// <summary>
        /// Rotation is set first and the X and Y translations after it. Any side other than on top
        /// is passed as "BOTTOM", which makes SetRotation apply the reflection.
        /// </summary>
        public EDMDTransformation(bool onTop, double x, double y, double rotation, AngularUnitsEnum angUnits)
        {
            string side = "TOP";
            if (!onTop)
            {
                side = "BOTTOM";
            }
            SetRotation(rotation, side, angUnits);
            SetX(x);
            SetY(y);
        }

        /// <summary>
        /// Chains to the 2D constructor for the first two rows and the X and Y translations, then
        /// fills in the z column, the z row and the Z translation.
        /// </summary>
        public EDMDTransformation(string xx, string xy, string xz,
                                  string yx, string yy, string yz,
                                  string zx, string zy, string zz,
                                  EDMDLengthProperty tx, EDMDLengthProperty ty, EDMDLengthProperty tz) : this(xx, xy, yx, yy, tx, ty)
        {
            this.xz = xz;
            this.yz = yz;
            this.zx = zx;
            this.zy = zy;
            this.zz = zz;
            this.dz = tz;
        }

        public EDMDTransformation(string xx, string xy,
                                  string yx, string yy,
                                  EDMDLengthProperty tx, EDMDLengthProperty ty) : this()
        {
            this.xx = xx;
            this.xy = xy;
            this.yx = yx;
            this.yy = yy;
            this.dx = tx;
            this.dy = ty;
        }



        /// <summary>
        /// Multiplies by the reflection [[1,0],[0,-1]], which leaves the first row and negates the
        /// second. For example, a 90 degree matrix of xx 0, xy -1, yx 1, yy 0 becomes yx -1, yy 0.
        /// The fields must already hold numbers that double.Parse can read.
        /// </summary>
        private void ApplyReflectThenRotate()
        {

            double tempXx = double.Parse(xx);
            double tempXy = double.Parse(xy);
            double tempYx = double.Parse(yx);
            double tempYy = double.Parse(yy);


            tempXx = 1 * tempXx + 0 * tempYx;
            tempXy = 1 * tempXy + 0 * tempYy;
            tempYx = 0 * tempXx + -1 * tempYx;
            tempYy = 0 * tempXy + -1 * tempYy;

            xx = Math.Round(tempXx, RoundAccuracy).ToString();
            xy = Math.Round(tempXy, RoundAccuracy).ToString();
            yx = Math.Round(tempYx, RoundAccuracy).ToString();
            yy = Math.Round(tempYy, RoundAccuracy).ToString();
        }

        /// <summary>
        /// Brings an angle into the range from 0 up to, but not including, one full turn in the
        /// given units. For example, 370 degrees becomes 10 and -30 degrees becomes 330.
        /// </summary>
        public static double GetAbsRotation(double rotation, AngularUnitsEnum units)
        {
            while (rotation >= ConvertAngularUnits(360.0, AngularUnitsEnum.Degs, units))
            {
                rotation -= ConvertAngularUnits(360.0, AngularUnitsEnum.Degs, units);
            }
            while (rotation < 0.0)
            {
                rotation += ConvertAngularUnits(360.0, AngularUnitsEnum.Degs, units);
            }

            return rotation;
        }

        /// <summary>
        /// An empty side counts as TOP. The matrix is stored as cos, -sin, sin, cos of the angle,
        /// each rounded to RoundAccuracy. For 90 degrees this gives xx 0, xy -1, yx 1, yy 0. BOTTOM
        /// then negates the second row.
        /// </summary>
        public void SetRotation(double rotation, string side, AngularUnitsEnum units)
        {
            double radRotation = 0;

            if (side == "")
            {
                side = "TOP";
            }

            radRotation = EDMDBase.ConvertAngularUnits(rotation, units, AngularUnitsEnum.Rads);
            xx = Math.Round(Math.Cos(radRotation), RoundAccuracy).ToString();
            xy = Math.Round(-Math.Sin(radRotation), RoundAccuracy).ToString();
            yx = Math.Round(Math.Sin(radRotation), RoundAccuracy).ToString();
            yy = Math.Round(Math.Cos(radRotation), RoundAccuracy).ToString();

            if (side.ToUpper() == "BOTTOM")
            {
                ApplyReflectThenRotate();
            }

            radRotation = GetClockwiseRotation(radRotation, AngularUnitsEnum.Rads);
        }



        /// <summary>
        /// An angle equal to one full turn, compared after rounding to 4 places, becomes 0.
        /// Negative angles are raised by full turns. For example, 360 degrees gives 0 and -90 gives
        /// 270, while 720 is returned unchanged.
        /// </summary>
        public static double GetClockwiseRotation(double rotation, AngularUnitsEnum units)
        {
            if (Math.Round(rotation, 4) == Math.Round(EDMDBase.ConvertAngularUnits(360, AngularUnitsEnum.Degs, units), 4))
            {
                rotation = 0;
            }
            else
            {
                while (rotation < 0.0)
                {
                    rotation += ConvertAngularUnits(360.0, AngularUnitsEnum.Degs, units);
                }
            }

            return rotation;
        }

        /// <summary>
        /// Acos of xx gives an angle between 0 and pi. When its sine matches xy to 4 places, the
        /// angle is negated, and the result is then normalized. For example, a 270 degree matrix
        /// has xx about 0 and xy 1: acos gives 90 degrees, sin 90 equals 1, so the angle becomes
        /// -90 and normalizes to 270.
        /// </summary>
        public double GetRotation(AngularUnitsEnum units)
        {
            double rotation = 0.00;

            rotation = Math.Acos(double.Parse(xx));
            if (Math.Round(Math.Sin(rotation), 4) == Math.Round(double.Parse(xy), 4))
            {
                rotation = -rotation;
            }

            return GetAbsRotation(ConvertAngularUnits(rotation, AngularUnitsEnum.Rads, units), units);
        }

        /// <summary>
        /// A matrix counts as TOP when xx equals yy and yx is the negative of xy, which is the
        /// pattern SetRotation produces. A reflected matrix breaks this pattern. For example, 0
        /// degrees on the bottom has xx 1 and yy -1, so it reports BOTTOM.
        /// </summary>
        public string GetSide()
        {
            string retVal = "";
            if ((double.Parse(xx) == double.Parse(yy)) && ((double.Parse(yx) == (double.Parse(xy) * -1))))
            {
                retVal = "TOP";
            }
            else
            {
                retVal = "BOTTOM";
            }
            return retVal;
        }

        /// <summary>
        /// Applies the first matrix row to the translation (xx*dx + xy*dy). CalculateY uses the
        /// second row. Both need dx and dy to be set and parse them with double.Parse.
        /// </summary>
        public double CalculateX()
        {
            return double.Parse(xx) * double.Parse(dx.Value) + double.Parse(xy) * double.Parse(dy.Value);
        }

        public double CalculateY()
        {
            return double.Parse(yx) * double.Parse(dx.Value) + double.Parse(yy) * double.Parse(dy.Value);
        }



    }

    /// <summary>
    /// Exposes the same translation fields under the names tx, ty and tz, tagged "d2", for this
    /// schema version. Reading or writing them goes straight to dx, dy and dz.
    /// </summary>
    [EDMDType(Namespaces.NS_FOUNDATION, "EDMDTransformation")]
    public class EDMDTransformation5 : EDMDTransformation
    {
        [EDMDElement("d2")]
        public EDMDLengthProperty tx
        {
            get
            {
                return dx;
            }
            set
            {
                dx = value;
            }
        }

        [EDMDElement("d2")]
        public EDMDLengthProperty ty
        {
            get
            {
                return dy;
            }
            set
            {
                dy = value;
            }
        }

        [EDMDElement("d2")]
        public EDMDLengthProperty tz
        {
            get
            {
                return dz;
            }
            set
            {
                dz = value;
            }
        }

        public EDMDTransformation5() { }
    }

    [EDMDType(Namespaces.NS_PDM, "EDMDTransformation")]
    public class EDMDTransformation9 : EDMDTransformation { }

}
