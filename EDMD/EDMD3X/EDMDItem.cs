/*
 * Models an exchanged item record: identity, type, package name, shape, baseline and accept flags,
 * and a list of item instances that ItemInstance views as a single entry. SetProperties and
 * SetAccept write values into the inherited UserProperty array (PARTNUM, SolidWorksRevisionStatus)
 * and into Accept. GetInstanceStatus and the GetRevisionStatus pair read those values back into
 * the cwUDTDEF revision enums. Copy builds a new item whose identifier version is raised by a
 * per-item copy counter. EDMDLogicProperty stores a boolean as lowercase text.
 */
using System;
using cwUDTDEF;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace EDMD3X
{
    [XmlInclude(typeof(EDMDItem5))]
    [XmlInclude(typeof(EDMDItem9))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
	public class EDMDItem : EDMDExtensibleObject
	{        
        [EDMDElement("pdm")]
		public string ItemType;
        [EDMDElement("pdm")]
        public EDMDIdentifier Identifier;        
        [EDMDElement("pdm")]
        public EDMDName PackageName;
        /// <summary>
        /// Reads the first entry of nItemInstances, or null when the list is empty. Assigning
        /// clears the whole list first, so setting one instance drops any others and setting null
        /// leaves the list empty. XmlIgnore keeps this view out of XmlSerializer output.
        /// </summary>
        [XmlIgnore]
        public EDMDItemInstance ItemInstance { get { return nItemInstances.Count == 0 ? null : nItemInstances[0]; } set { nItemInstances.Clear(); if (value != null) nItemInstances.Add(value); } }
        [EDMDElement("pdm")]
        public string Shape;
        [EDMDElement("pdm")]
        public string ReferenceName;
        [EDMDElement("BaseLine", "pdm")]
        public EDMDLogicProperty BaseLine;
        [EDMDElement("pdm")]
        public string AssembleToName;
        [EDMDElement("Accept", "pdm")]
        public EDMDAccept Accept;
        [EDMDElement("ItemInstance", "pdm")]
        public List<EDMDItemInstance> nItemInstances = new List<EDMDItemInstance>();
		/// <summary>
		/// For version1 nothing is written. For later versions, an existing PARTNUM property keeps
		/// its scope and only takes the new value, while a missing one is created under scope and
		/// appended through the ref array. PackageName is always replaced.
		/// </summary>
		public void SetProperties(string partNum, string pkgName, string scope, Namespaces.EDMDSchemaVersion version)
        {
            if (version != Namespaces.EDMDSchemaVersion.version1)
            {
                EDMDUserProperty partNumProp = GetPropertyByName("PARTNUM", this.UserProperty);
                if (partNumProp != null)
                {
                    partNumProp.SetValue(partNum);
                }
                else
                {
                    partNumProp = new EDMDUserSimpleProperty10(false, false,
                        new EDMDName(scope, "PARTNUM"), partNum);
                    EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty, partNumProp, "", false);
                }
                PackageName = new EDMDName(scope, pkgName);
            }
        }
        
        /// <summary>
        /// The revision status is always stored as the numeric byte value of revStatus in text, so
        /// an enum value of 2 becomes "2". Accept is replaced only when status is not notdefined;
        /// otherwise any earlier Accept stays as it was.
        /// </summary>
        public void SetAccept(cwUDTDEF.clsInstance.RevisionStatus status, cwUDTDEF.clsRevision.RevisionStatus revStatus)
        {
           bool accept;
           EDMDUserProperty rs = null;
           rs = GetPropertyByName("SolidWorksRevisionStatus", this.UserProperty);
            if(rs == null)
            {
                rs = new EDMDUserSimpleProperty10(false, false,
                        new EDMDName("MCADSYSTEM", "SolidWorksRevisionStatus"), ((Byte)revStatus).ToString());
                EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty, rs, "", false);
            }
            else
            {
                rs.SetValue(((Byte)revStatus).ToString());
            }           

            if(status != clsInstance.RevisionStatus.notdefined)
            {
                if (status == clsInstance.RevisionStatus.Accepted)
                    accept = true;
                else
                    accept = false;
                Accept = new EDMDAccept(accept);
            }
        }
        public void SetAccept(bool accept)
        {
            Accept = new EDMDAccept(accept);
        }
        /// <summary>
        /// An Accept element on the item takes precedence; only without it is changes searched by
        /// this identifier number. With neither, the result is notdefined. bool.Parse throws if the
        /// Accept text is not true or false.
        /// </summary>
        public cwUDTDEF.clsInstance.RevisionStatus GetInstanceStatus(EDMDChanges changes)
        {
            bool accept = false;
            cwUDTDEF.clsInstance.RevisionStatus status = cwUDTDEF.clsInstance.RevisionStatus.notdefined;
            if (this.Accept != null)
            {
                if (bool.Parse(this.Accept.Value))
                    status = cwUDTDEF.clsInstance.RevisionStatus.Accepted;
                else
                    status = cwUDTDEF.clsInstance.RevisionStatus.Rejected;
            }
            else if(changes != null && changes.GetAcceptedById(this.Identifier.Number, out accept))
            {
                if (accept)
                    status = cwUDTDEF.clsInstance.RevisionStatus.Accepted;
                else
                    status = cwUDTDEF.clsInstance.RevisionStatus.Rejected;
            }
            return status;
        }
        
        /// <summary>
        /// Only items with Accept get a status. A stored notdefined is read back as Deleted, and
        /// Accept without a SolidWorksRevisionStatus property counts as added.
        /// </summary>
        private cwUDTDEF.clsRevision.RevisionStatus GetRevisionStatus()
        {
            cwUDTDEF.clsRevision.RevisionStatus status = cwUDTDEF.clsRevision.RevisionStatus.notdefined;
            EDMDUserProperty rs = null;
            if(this.Accept != null)
            {
                rs = GetPropertyByName("SolidWorksRevisionStatus", this.UserProperty);
                if(rs != null)
                {
                    status = (clsRevision.RevisionStatus)Byte.Parse(rs.GetValue());
                    if(status == clsRevision.RevisionStatus.notdefined)
                        status = cwUDTDEF.clsRevision.RevisionStatus.Deleted;
                }
                else
                {
                    status = cwUDTDEF.clsRevision.RevisionStatus.added;
                }
            }
            return status;
        }
        /// <summary>
        /// Returns the stored status of the first item with the same identifier number that also
        /// has Accept, skipping matches without it. With no such item, or a null array, this item's
        /// own status is used.
        /// </summary>
        public cwUDTDEF.clsRevision.RevisionStatus GetRevisionStatus(EDMDItem[] items)
        {
            if (items != null)
            {
                foreach (EDMDItem item in items)
                {
                    if (item.Identifier.Number == Identifier.Number)
                    {
                        if(item.Accept != null)
                            return item.GetRevisionStatus();
                    }
                }
            }
            return GetRevisionStatus();
        }
        public bool GetAccept()
        {
            return Accept != null && bool.Parse(Accept.Value);
        }

        public EDMDItem()
            : base()
        {

        }	
		/// <summary>
		/// With UseNewIDX3Project off, shape is stored as given, even null or empty; with it on, an
		/// empty shape leaves Shape null. BaseLine is created only for true, so false leaves it
		/// out.
		/// </summary>
		public EDMDItem(string id, string name, string description, string itemType, 
            EDMDIdentifier identifier, string shape, bool baseline)
		{
			this.id = id;
			this.Name = name;
			this.Description = description;
			this.ItemType = itemType;
			this.Identifier = identifier;                    
			if (!cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
				this.Shape = shape;
			else if (shape != null && shape.Length > 0)
				this.Shape = shape;
			if(baseline)
                this.BaseLine = new EDMDLogicProperty(baseline);               			
		}
        /// <summary>
        /// Adds the running copy count to the version parsed by EDMDBoardInfo: a version of 3
        /// becomes 4 on the first call and 5 on the second. The counter grows even when number is
        /// null or empty, which are returned unchanged.
        /// </summary>
        private string IncrementNumber(string number)
        {
            mCopyCount++;
            if (number != "" && number != null)
            {
				EDMDMain.EDMDBoardInfo board_info = new EDMDMain.EDMDBoardInfo(number);
                board_info.version = (long.Parse(board_info.version) + mCopyCount).ToString();
                return board_info.ToString();
            }
            return number;
        }
        /// <summary>
        /// Per item and not passed on, so each item made by Copy starts counting at zero.
        /// </summary>
        int mCopyCount = 0;
        /// <summary>
        /// With UseNewIDX3Project off, the number is always incremented, bumping mCopyCount even
        /// when newId is supplied. With it on, the increment happens only for an empty newId. User
        /// properties, Accept, PackageName and instances are not carried over.
        /// </summary>
        public EDMDItem Copy(string newId)
        {
            bool b = false;
            if(!cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
            {
				string incremented = IncrementNumber(Identifier.Number);
                if(newId == "")
                    newId = incremented;
            }
            else if(newId == "")
            {
                newId = IncrementNumber(Identifier.Number);
            }
            if(BaseLine != null)
                b = BaseLine.GetValue();
            return new EDMDItem(id, Name, Description, ItemType, 
                new EDMDIdentifier(Identifier.SystemScope, newId, Identifier.Version, Identifier.Revision, Identifier.Sequence), Shape, b);                        		
		}       
	}
    [EDMDType("foundation", "EDMDItem")]
    public class EDMDItem5 : EDMDItem
    {
        public EDMDItem5(): base() {}
    }

    [EDMDType("pdm", "EDMDItem")]
    public class EDMDItem9 : EDMDItem
    {
        public EDMDItem9(): base() {}
    }

    /// <summary>
    /// GetValue matches only the exact lowercase "true" that the bool constructor writes, so "True"
    /// or "1" read as false.
    /// </summary>
    public class EDMDLogicProperty
    {
        [EDMDElement("prop")]
        public string Value;
        public bool GetValue()
        {
            return Value == bool.TrueString.ToLower();
        }
        public EDMDLogicProperty() { }
        public EDMDLogicProperty(bool value) 
        { 
            Value = value.ToString().ToLower();            
        }
    }
    public class EDMDValue
    {
        [EDMDElement("Value", "prop")]
        public string Value;       
        public EDMDValue() { }
        public EDMDValue(string value) 
        { 
            Value = value;            
        }
    }
}
