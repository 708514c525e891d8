/*
 * Holds the list of change transactions and answers queries over it. It locates a change by an id
 * number, reads that change's history records for notes and accept or reject status, extracts time
 * stamps and versions, and adds new changes. Id-number lookups go through GetChangeByIdNumber,
 * which also reports the owning transaction. History-based answers depend on the record order that
 * GetHistoryRecords returns, and AddChange is the only method here that adds to AbstractChanges.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace LORRELIO
{
	public class EDMDChanges
	{
		[EDMDElement("EDMDAbstractChange", "ws")]
		public EDMDTransaction[] AbstractChanges;

		/// <summary>
		/// compares to see if the transactions are the difference between the 2 sets
		///  basically if the transactions are new
		/// </summary>
		/// <param name="changes"></param>
		/// <returns></returns>
		public EDMDTransaction[] Compare(EDMDTransaction[] changes)
		{
			// Returns the transactions of this set that do not appear, by reference, in changes.
			// With this holding A, B, C and changes holding A, C, the result is [B]. A null
			// changes returns the whole array, and no differences give null.
			EDMDTransaction[] diffs = null;
			int newSz = 0;
			bool found = false;

			if (changes == null)
			{
				return AbstractChanges;
			}
			if (this.AbstractChanges != null)
			{
				foreach (EDMDTransaction AC1 in AbstractChanges)
				{
					found = false;
					foreach (EDMDTransaction AC2 in changes)
					{
						if ((object)AC1 == (object)AC2)
						{
							found = true;
						}
					}
					if (!found)
					{
						Array.Resize(ref diffs, newSz + 1);
						diffs[newSz] = AC1;
						newSz++;
					}
				}
			}

			return diffs;
		}

		/// <summary>
		/// Gets first available time stamp
		/// </summary>
		/// <param name="timeStamp"></param>
		/// <returns></returns>
		public bool GetTimeStamp(out DateTime timeStamp)
		{
			EDMDHistoryRecord hr = null;
			string organization = "";
			timeStamp = DateTime.MinValue;

			if (this.AbstractChanges != null)
			{
				foreach (EDMDTransaction EAC in AbstractChanges)
				{
					// The first transaction whose GetInfo succeeds supplies the stamp. Otherwise
					// the first transaction that has a history record decides, and the result is
					// whether its Date text parses; later transactions are not tried.
					if (EAC.GetInfo(out organization, out timeStamp))
					{
						return true;
					}
					hr = EAC.GetLatestHistoryRecord();
					if (hr != null)
					{
						return DateTime.TryParse(hr.Date, out timeStamp);
					}
				}
			}

			return false;
		}

		public EDMDHistoryRecord[] GetHistoryRecordsByIdNumber(string idNumber)
		{
			EDMDTransaction abstractChange = null;
			EDMDChange Chg = this.GetChangeByIdNumber(idNumber, out abstractChange);
			if (Chg != null)
			{
				return Chg.GetHistoryRecords();
			}
			return null;
		}

		public string GetNote(string changeId, bool response)
		{
			EDMDChange Chg = null;
			EDMDTransaction Abs = null;
			EDMDHistoryRecord[] HRs = null;
			Chg = this.GetChangeByIdNumber(changeId, out Abs);
			if (Chg != null)
			{
				HRs = Chg.GetHistoryRecords();
				if (HRs != null)
				{
					foreach (EDMDHistoryRecord HR in HRs)
					{
						if (!string.IsNullOrEmpty(HR.Comments))
						{
							// response true returns the first comment from a record past the
							// initial state, and response false returns the first initial-state
							// comment. With no such comment, the owning transaction's Description
							// is used.
							if (response)
							{
								if (HR.TransactionState != "ICMIDX_TRANSACTION_STATE_INITIAL")
								{
									return HR.Comments;
								}
							}
							else // so return the initial text
							{
								if (HR.TransactionState == "ICMIDX_TRANSACTION_STATE_INITIAL")
								{
									return HR.Comments;
								}
							}
						}
					}
				}
				if (Abs != null)
				{
					return Abs.Description;
				}
			}
			return "";
		}

		public bool GetAcceptedById(string id, out bool accepted)
		{
			EDMDHistoryRecord[] HRs = GetHistoryRecordsByIdNumber(id);
			accepted = false;

			// The return value says whether the change is decided, meaning accepted or rejected.
			// accepted is true only for an accept, and any other last state returns false.
			if (HRs != null)
			{
				// the last transaction Record has the most accurate info
				if (HRs[HRs.Length - 1].TransactionState == "ICMIDX_TRANSACTION_STATE_ACCEPT")
				{
					accepted = true;
					return true;
				}
				else if (HRs[HRs.Length - 1].TransactionState == "ICMIDX_TRANSACTION_STATE_REJECT")
				{
					return true;
				}
			}
			return false;
		}

		public EDMDChange GetChangeByIdNumber(string idNumber, out EDMDTransaction transaction)
		{
			if (this.AbstractChanges != null)
			{
				foreach (EDMDTransaction EAC in this.AbstractChanges)
				{
					// transaction is set to each transaction as it is scanned, so on a hit it
					// names the one holding the change; when nothing matches it is null.
					transaction = EAC;
					if (EAC.Change != null)
					{
						foreach (EDMDChange ch in EAC.Change)
						{
							// For each change, the new item's number, the deleted instance name
							// and the predecessor's number are tried in that order, each matched
							// exactly.
							if (ch.NewItem != null)
							{
								if (ch.NewItem.Number == idNumber)
								{
									return ch;
								}
							}
							if (ch.DeletedInstanceName != null)
							{
								if (ch.DeletedInstanceName.ObjectName == idNumber)
								{
									return ch;
								}
							}
							if (ch.PredecessorItem != null)
							{
								if (ch.PredecessorItem.Number == idNumber)
								{
									return ch;
								}
							}
						}
					}
				}
			}
			transaction = null;
			return null;
		}

		public long GetVersionFromHistory(int index)
		{
			long rev = 0;
			if (this.AbstractChanges != null)
			{
				foreach (EDMDTransaction Tran in this.AbstractChanges)
				{
					if (Tran.Change != null)
					{
						// Only each transaction's first change is asked. The first positive
						// version wins, and 0 means none was found.
						rev = Tran.GetFirstChange().GetVersionFromHistory(index);
						if (rev > 0)
						{
							return rev;
						}
					}
				}
			}
			return 0;
		}

		public void SetActor(cwUDTDEF.clsRevision.RevisionOwner actor)
		{
			if (this.AbstractChanges != null)
			{
				// foreach casts each stored transaction to EDMDAbstractChange. The MCAD owner sets
				// "MCADSYSTEM" and any other owner sets "ECADSYSTEM".
				foreach (EDMDAbstractChange Change in this.AbstractChanges)
				{
					if (actor == cwUDTDEF.clsRevision.RevisionOwner.MCAD)
					{
						Change.SetActor("MCADSYSTEM");
					}
					else
					{
						Change.SetActor("ECADSYSTEM");
					}
				}
			}
		}
		public EDMDChange FindChangeByIdentifier(string number)
		{
			// Wraps the bare number in an identifier with an empty first field and zero numeric
			// fields, so matching rests on HasIdentifier.
			EDMDIdentifier ident = new EDMDIdentifier("", number, 0, 0, 0);
			return FindChangeByIdentifier(ident);
		}

		public EDMDChange FindChangeByIdentifier(EDMDIdentifier ident)
		{
			EDMDAbstractChange AC = FindAbstractChangeByIdentifier(ident);
			if (AC != null)
			{
				// Returns only the first change of the matching abstract change.
				return AC.Change[0];
			}
			return null;
		}

		public EDMDAbstractChange FindAbstractChangeByIdentifier(string number)
		{
			EDMDIdentifier ident = new EDMDIdentifier("", number, 0, 0, 0);
			return FindAbstractChangeByIdentifier(ident);
		}

		public EDMDAbstractChange FindAbstractChangeByIdentifier(EDMDIdentifier ident)
		{
			if (this.AbstractChanges != null)
			{
				foreach (EDMDAbstractChange Change in this.AbstractChanges)
				{
					if (Change.HasIdentifier(ident))
					{
						return Change;
					}
				}
			}
			return null;
		}

		public EDMDAbstractChange AddChange(string name, string actor, EDMDIdentifier identifier, cwUDTDEF.clsInstance objCompInst = null, bool isChild = false)
		{
			if (name == "")
			{
				// The default name is the OS user name, "::", and the current local time formatted
				// with en-US culture, so the text does not vary with the machine's culture.
				name = System.Environment.UserName + "::" + DateTime.Now.ToString(System.Globalization.CultureInfo.CreateSpecificCulture("en-US"));
			}
			if (actor == "")
			{
				actor = "MCADSYSTEM";
			}
			EDMDAbstractChange change = new EDMDAbstractChange("", "", name, actor, identifier);
			// A child change goes onto the component instance's compAssociatedChanges list instead
			// of AbstractChanges. Without an instance it is returned but stored nowhere.
			if (isChild)
			{
				if (objCompInst != null)
				{
					((System.Collections.Generic.List<object>)objCompInst.compAssociatedChanges).Add(change);
				}
				return change;
			}
			// Top-level changes are added to AbstractChanges through AddItem with the
			// "TRANSACTION" tag.
			EDMD.Common.AddItem(ref this.AbstractChanges, (EDMDTransaction)change, "TRANSACTION", true);
			return change;
		}
	}
}
