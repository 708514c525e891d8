/*
 * Describes one EDMD item: its type, identifier, package name, shape reference, item instance,
 * baseline flag and accept decision, each bound to a pdm element. SetAccept stores a revision
 * status as a byte in a user property, and GetRevisionStatus parses it back for items that carry
 * an Accept element. GetInstanceStatus turns the Accept element, or failing that the changes list,
 * into an added, deleted or unchanged status. Copy builds a new item whose identifier gets either
 * a given id or the old number with its version raised by a running copy count.
 */
using System;
using System.Xml.Serialization;

namespace EDMD {
[System.Xml.Serialization.XmlInclude(typeof(EDMDItem5))]
[System.Xml.Serialization.XmlInclude(typeof(EDMDItem9))]
[System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, IncludeInSchema=false)]
public class EDMDItem : EDMDExtensibleObject {
    #region Public Instance Properties
    #region EDMDElement
    #region pdm
    [EDMDElementAttribute("pdm")]
    public string ItemType;
    
    [EDMDElementAttribute("pdm")]
    public EDMDIdentifier Identifier;
    
    [EDMDElementAttribute("pdm")]
    public EDMDName PackageName;
    
    [EDMDElementAttribute("pdm")]
    public string Shape;
    
    [EDMDElementAttribute("pdm")]
    public EDMDItemInstance ItemInstance;
    #endregion // pdm
    #region pdm
    [EDMDElementAttribute("BaseLine", "pdm")]
    public EDMDLogicProperty BaseLine;
    #endregion // pdm
    #region pdm
	[EDMDElementAttribute("Accept", "pdm")]
	public EDMDAccept Accept;
	#endregion // pdm
	#endregion // EDMDElement
	#endregion

	/// <summary>
	/// Counts the IncrementNumber calls on this item, including those for an empty number, so
	/// successive copies get distinct versions.
	/// </summary>
	private int mCopyCount;

	#region Public Instance Methods
	/// <summary>
	/// Does nothing for ISO10303_442_2_Edition_1. For any other schema it updates or adds PARTNUM
	/// and replaces PackageName. The scope is applied to PARTNUM only when that property is new.
	/// </summary>
	public void SetProperties(string partNum, string pkgName, string scope, Namespaces.EDMDSchemaVersion version) {
        if (version != Namespaces.EDMDSchemaVersion.ISO10303_442_2_Edition_1) {
            EDMDUserProperty prop = GetPropertyByName("PARTNUM", this.UserProperty);
            if (prop != null) {
                prop.SetValue(partNum);
            }
            else {
                prop = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PARTNUM"), partNum);
                Common.AddItem(ref this.UserProperty, prop);
            }
            this.PackageName = new EDMDName(scope, pkgName);
        }
    }

	public void SetAccept(cwUDTDEF.clsInstance.RevisionStatus status, cwUDTDEF.clsRevision.RevisionStatus revStatus) {
		// A newly created property stores revStatus, and an existing one is overwritten with
		// revStatus too, so both paths write the same enum.
		EDMDUserProperty prop = GetPropertyByName("SolidWorksRevisionStatus", this.UserProperty);
		if (prop == null) {
			prop = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "SolidWorksRevisionStatus"), ((byte)revStatus).ToString());
			Common.AddItem(ref this.UserProperty, prop);
		}
        else {
            prop.SetValue(((byte)revStatus).ToString());
        }

        // NoChange keeps any existing Accept element. Added writes an accepted Accept, and every
        // other status writes a rejected one.
        if(cwUDTDEF.clsInstance.RevisionStatus.NoChange == status)
            return;

		bool accepted = (cwUDTDEF.clsInstance.RevisionStatus.Added == status);

		this.Accept = new EDMDAccept(accepted);
	}

	public void SetAccept(bool accept) {
		this.Accept = new EDMDAccept(accept);
	}

	/// <summary>
	/// The Accept element decides first: text that bool.Parse reads as true means Added, text it
	/// reads as false means Deleted, and text it cannot parse throws. Without Accept, an entry in
	/// changes for this item's Identifier.Number decides the same way. With neither, the status is
	/// NoChange.
	/// </summary>
	public cwUDTDEF.clsInstance.RevisionStatus GetInstanceStatus(EDMDChanges changes) {
        bool accepted = false;
        cwUDTDEF.clsInstance.RevisionStatus status = cwUDTDEF.clsInstance.RevisionStatus.NoChange;
        if (Accept != null) {
			if (bool.Parse(Accept.Value)) {
				status = cwUDTDEF.clsInstance.RevisionStatus.Added;
			} else {
				status = cwUDTDEF.clsInstance.RevisionStatus.Deleted;
			}
		} else if (changes != null && changes.GetAcceptedById(this.Identifier.Number, out accepted)) {
			if (accepted) {
				status = cwUDTDEF.clsInstance.RevisionStatus.Added;
			} else {
				status = cwUDTDEF.clsInstance.RevisionStatus.Deleted;
			}
		}

		return status;
	}

	/// <summary>
	/// Only items that carry Accept have a revision status. The stored byte is cast back to the
	/// enum, and a stored NoChange is read as Deleted. A missing property gives Imported, and no
	/// Accept gives NoChange.
	/// </summary>
	private cwUDTDEF.clsRevision.RevisionStatus GetRevisionStatus() {
		cwUDTDEF.clsRevision.RevisionStatus revStat = cwUDTDEF.clsRevision.RevisionStatus.NoChange;
        EDMDUserProperty prop = null;
		if (this.Accept != null) {
            prop = GetPropertyByName("SolidWorksRevisionStatus", this.UserProperty);
			if (prop != null) {
                revStat = (cwUDTDEF.clsRevision.RevisionStatus)byte.Parse(prop.GetValue());
                if (cwUDTDEF.clsRevision.RevisionStatus.NoChange == revStat) {
                    revStat = cwUDTDEF.clsRevision.RevisionStatus.Deleted;
                }
			} else {
				revStat = cwUDTDEF.clsRevision.RevisionStatus.Imported;
			} 
		}
		return revStat;
    }

    /// <summary>
    /// The first item in items with the same Identifier.Number and an Accept element answers. If
    /// none does, this item answers for itself, which gives NoChange unless it has Accept.
    /// </summary>
    public cwUDTDEF.clsRevision.RevisionStatus GetRevisionStatus(EDMDItem[] items) {
        if (items != null) {
            foreach (EDMDItem item in items) {
                if (item.Identifier.Number == this.Identifier.Number && item.Accept != null) {
                    return item.GetRevisionStatus();
                }
            }
        }

        return this.GetRevisionStatus();
    }

    /// <summary>
    /// False both when Accept is absent and when its value parses as false.
    /// </summary>
    public bool GetAccept() {
		return (this.Accept != null && bool.Parse(this.Accept.Value));
	}
	#endregion

	#region Public Instance Constructors
	public EDMDItem() { }
    
    public EDMDItem(string id, string name, string description, string itemType, EDMDIdentifier identifier, string shape, bool baseline) : 
            base() {
        this.id                                  = id as string;
        this.Name                                = name;
        this.Description                         = description;
        this.ItemType                            = itemType as string;
        this.Identifier                          = identifier;
        this.Shape                               = shape as string;

        // BaseLine is written only when true, so an absent element reads back as false in Copy.
        if (baseline) {
            this.BaseLine                      = new EDMDLogicProperty(baseline);
        }
    }
    #endregion
    
    /// <summary>
    /// Raises the version part of a board-info number by the running copy count: with version 3,
    /// the first call gives 4 and the second gives 5. An empty or null number comes back unchanged
    /// but still advances the count, and a non-numeric version makes long.Parse throw.
    /// </summary>
    private string IncrementNumber(string number) { 
        mCopyCount++;
        if (number != "" && number != null) {
            EDMDMain.EDMDBoardInfo bi = new EDMDMain.EDMDBoardInfo(number);
            long tnum = long.Parse(bi.version);
            tnum+= mCopyCount;
            bi.version = tnum.ToString();
            return bi.ToString();
        }
        else
            return number;
    }

    /// <summary>
    /// The copy keeps this item's element id, name, description, type, shape and baseline. newId,
    /// or the incremented number when newId is empty, goes into a new identifier along with the old
    /// scope, version, revision and sequence. The count advances even when newId is supplied. User
    /// properties, package name, item instance and Accept are not carried over.
    /// </summary>
    public EDMDItem Copy(string newId) { 
        bool baseLine                        = false;
        string myNumber                       = IncrementNumber(this.Identifier.Number);

        if (this.BaseLine != null) {
            baseLine                           = this.BaseLine.GetValue();
        }

        if (newId == "")
            newId = myNumber;

        EDMDIdentifier id = new EDMDIdentifier(this.Identifier.SystemScope, newId, this.Identifier.Version,
            this.Identifier.Revision, this.Identifier.Sequence);
        return new EDMDItem(this.id, this.Name, this.Description, this.ItemType, id, this.Shape, baseLine);
    }
}
}
