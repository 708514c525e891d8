/*
 * Models a product-data item with its identifier, package, baseline flag and acceptance state,
 * together with the logic and value wrapper types it uses. Acceptance is kept in two places: the
 * Accept element holds the yes/no decision, and a SolidWorksRevisionStatus user property holds a
 * revision status as a decimal byte. SetAccept writes both, and GetInstanceStatus and
 * GetRevisionStatus read them back. Those readers fall back to an EDMDChanges lookup or to other
 * items matched by identifier number. Copy builds a new item whose identifier number comes from
 * the caller or from a bumped version.
 */
using System;
using System.Windows.Forms;

namespace EDMD30
{
    [System.Xml.Serialization.XmlInclude(typeof(EDMDItem5))]
    [System.Xml.Serialization.XmlInclude(typeof(EDMDItem9))]
    [System.Xml.Serialization.XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDItem : EDMDExtensibleObject
    {
        [EDMD.Attributes.EDMDElement("pdm")]
        public string ItemType;

        [EDMD.Attributes.EDMDElement("pdm")]
        public EDMDIdentifier Identifier;

        [EDMD.Attributes.EDMDElement("pdm")]
        public EDMDName PackageName;

        [EDMD.Attributes.EDMDElement("pdm")]
        public string Shape;

        [EDMD.Attributes.EDMDElement("pdm")]
        public EDMDItemInstance ItemInstance;

        [EDMD.Attributes.EDMDElement("BaseLine", "pdm")]
        public EDMDLogicProperty BaseLine;

        [EDMD.Attributes.EDMDElement("Accept", "pdm")]
        public EDMDAccept Accept;

		/// <summary>
		/// Does nothing for schema version 2.0. For any other version it sets or adds the PARTNUM
		/// property and replaces PackageName, both under the given scope.
		/// </summary>
		public void SetProperties(string partNum,string pkgName,string scope,Namespaces.EDMDSchemaVersion version)
        {
            if (version != Namespaces.EDMDSchemaVersion._2_0)
            {
                EDMDUserProperty prop = this.GetPropertyByName("PARTNUM", UserProperty);
                if (prop != null)
                {
					prop.SetValue(partNum);
				}
				else
				{
					prop = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PARTNUM"), partNum);
					EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, prop);
				}

				PackageName = new EDMDName(scope, pkgName);
			}
        }

        /// <summary>
        /// A new SolidWorksRevisionStatus property stores revStatus, and an existing one is
        /// overwritten with revStatus. Both are stored as the enum's byte value in
        /// decimal.
        /// </summary>
        public void SetAccept(cwUDTDEF.clsInstance.RevisionStatus status, cwUDTDEF.clsRevision.RevisionStatus revStatus)
        {
            EDMDUserProperty prop = GetPropertyByName("SolidWorksRevisionStatus", UserProperty);
            if (prop == null)
			{
				// The property goes under the MCADSYSTEM scope, which IsMCAD on an external source
				// would read as MCAD.
				prop = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "SolidWorksRevisionStatus"), 
						((byte)revStatus).ToString());
				EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty, prop);
            }
            else
            {
                prop.SetValue(((byte)revStatus).ToString());
            }

            // A Pending status leaves Accept as it was, so an earlier decision survives. Any other
            // status writes Accept, true only for Accepted.
            if (status == cwUDTDEF.clsInstance.RevisionStatus.Pending)
            {
                return;
            }
            bool bStatus = status == cwUDTDEF.clsInstance.RevisionStatus.Accepted;
            Accept = new EDMDAccept(bStatus);
		}

		public void SetAccept(bool accept)
		{
			Accept = new EDMDAccept(accept);
		}

		/// <summary>
		/// The Accept element wins when present. Only without it is changes asked by
		/// Identifier.Number, and with neither the result stays Pending. bool.Parse throws unless
		/// Accept.Value is true or false text in any case.
		/// </summary>
		public cwUDTDEF.clsInstance.RevisionStatus GetInstanceStatus(EDMDChanges changes)
        {
            bool accept = false;
            cwUDTDEF.clsInstance.RevisionStatus status = cwUDTDEF.clsInstance.RevisionStatus.Pending;
            
            if (Accept != null)
            {
                if (bool.Parse(Accept.Value))
                {
                    status = cwUDTDEF.clsInstance.RevisionStatus.Accepted;
                }
                else
                {
                    status = cwUDTDEF.clsInstance.RevisionStatus.Rejected;
                }
            }
            else if (changes != null && changes.GetAcceptedById(Identifier.Number, out accept))
            {
                if (accept)
                {
                    status = cwUDTDEF.clsInstance.RevisionStatus.Accepted;
                }
                else
                {
                    status = cwUDTDEF.clsInstance.RevisionStatus.Rejected;
                }
            }
            return status;
        }

        /// <summary>
        /// Reads the stored revision status only when Accept is set; otherwise it returns Pending.
        /// A stored Adopted is reported as Rejected, while a missing property is reported as
        /// Adopted. byte.Parse throws if the stored text is not a byte.
        /// </summary>
        cwUDTDEF.clsRevision.RevisionStatus GetRevisionStatus()
        {
            cwUDTDEF.clsRevision.RevisionStatus status = cwUDTDEF.clsRevision.RevisionStatus.Pending;
            EDMDUserProperty prop = null;

            if (Accept != null)
            {
                prop = GetPropertyByName("SolidWorksRevisionStatus", UserProperty);
                if (prop != null)
                {
                    status = (cwUDTDEF.clsRevision.RevisionStatus)byte.Parse(prop.GetValue());
                    if (status == cwUDTDEF.clsRevision.RevisionStatus.Adopted)
                    {
                        status = cwUDTDEF.clsRevision.RevisionStatus.Rejected;
                    }
                }
                else
                {
                    status = cwUDTDEF.clsRevision.RevisionStatus.Adopted;
                }
            }
            return status;
        }

		/// <summary>
		/// The first item with the same identifier number and an Accept element supplies the
		/// status. With no such item, or a null array, this item's own state is used. Every listed
		/// item must have an Identifier.
		/// </summary>
		public cwUDTDEF.clsRevision.RevisionStatus GetRevisionStatus(EDMDItem[] items)
        {
            if (items != null)
            {
                foreach (EDMDItem item in items)
                {
                    if (item.Identifier.Number == Identifier.Number)
                    {
                        if (item.Accept != null)
                        {
                            return item.GetRevisionStatus();
                        }
                    }
                }
            }
            return GetRevisionStatus();
        }

        /// <summary>
        /// True only when Accept is present and parses as true; other non-boolean text throws as in
        /// GetInstanceStatus.
        /// </summary>
        public bool GetAccept()
        {
            bool status = false;

            if (Accept != null)
            {
                if (bool.Parse(Accept.Value))
                {
                    status = true;
                }
            }
            return status;
        }

        #region Constructors
        public EDMDItem()
        {
        }

        /// <summary>
        /// A BaseLine element is created only when baseline is true; false leaves BaseLine null
        /// rather than writing a false value.
        /// </summary>
        public EDMDItem(string id, string name, string description, string itemType, EDMDIdentifier identifier, string shape, bool baseline)
        {
            this.id = id;
            this.Name = name;
            this.Description = description;
            this.ItemType = itemType;
            this.Identifier = identifier;
            this.Shape = shape;
            if (baseline)
            {
                this.BaseLine = new EDMDLogicProperty(baseline);
            }
        }

        #endregion

        /// <summary>
        /// Counts calls to IncrementNumber on this instance, so each later copy moves one step
        /// further from the original version.
        /// </summary>
        private int mCopyCount;
        /// <summary>
        /// Adds the running copy count to the version part of number, parsed through
        /// EDMDMain.EDMDBoardInfo, and that part must parse as a long. Example: with version 3, the
        /// first call gives version 4 and the second gives 5. The counter still rises for an empty
        /// or null number, which is returned unchanged.
        /// </summary>
        private string IncrementNumber(string number)
        {
            mCopyCount++;
            if (number != "" && number != null)
            {
                EDMDMain.EDMDBoardInfo sBoardInfo = new EDMDMain.EDMDBoardInfo(number);
                long nRev = long.Parse(sBoardInfo.version) + mCopyCount;
                sBoardInfo.version = nRev.ToString();
                return sBoardInfo.ToString();
            }
            return number;
        }

        /// <summary>
        /// The counter advances on every call, even when newId is given, because the incremented
        /// number is used only when newId is empty. newId becomes the new identifier's number,
        /// while id, scope, version, revision and sequence are kept. Only the values passed to the
        /// constructor carry over, so ItemInstance, PackageName and Accept are not passed on.
        /// </summary>
        public EDMDItem Copy(string newId)
        {
            bool baseLine = false;
            string nextNumber = IncrementNumber(Identifier.Number);
            if (this.BaseLine != null)
            {
                baseLine = BaseLine.GetValue();
            }
            if (newId == "")
            {
                newId = nextNumber;
            }
            EDMDIdentifier newIdentifier = new EDMDIdentifier(Identifier.SystemScope, newId, Identifier.Version, Identifier.Revision, Identifier.Sequence);
            return new EDMDItem(id, Name, Description, ItemType, newIdentifier, Shape, baseLine);
        }
    }

    [EDMDType("foundation", "EDMDItem")]
    public class EDMDItem5 : EDMDItem
    {
        #region Constructors
        public EDMDItem5()
        {
        }

        #endregion
    }

    [EDMDType("pdm", "EDMDItem")]
    public class EDMDItem9 : EDMDItem
    {
        #region Constructors
        public EDMDItem9()
        {
        }

        #endregion
    }

    /// <summary>
    /// Stores a boolean as lowercase text, "true" or "false".
    /// </summary>
    public class EDMDLogicProperty
    {
        [EDMD.Attributes.EDMDElement("prop")]
        public String Value;

        /// <summary>
        /// Compares exactly against "true", so "True", "1" or null all read as false.
        /// </summary>
        public bool GetValue()
        {
            return Value == bool.TrueString.ToLower();
        }

        public EDMDLogicProperty()
        {
        }

        public EDMDLogicProperty(bool value)
        {
            Value = value.ToString().ToLower();
        }
    }

    /// <summary>
    /// Wraps one text value with no parsing or checking.
    /// </summary>
    public class EDMDValue
    {
        [EDMD.Attributes.EDMDElement("Value", "prop")]
        public String Value;

        public EDMDValue()
        {
        }

        public EDMDValue(string value)
        {
            Value = value;
        }
    }
}
