/*
 * Keeps a list of change transactions and answers questions about it. It finds which transactions
 * are missing from another list, the time of the exchange, the note and the accept or reject state
 * of one change, and a version number. Lookups by id go through GetChangeByIdNumber, which scans
 * every change of every transaction in order. AddChange appends a new abstract change, and
 * SetActor stamps all of them with MCAD or ECAD.
 */
using System;
using System.Globalization;
using cwUDTDEF;

namespace EDMD
{
	public class EDMDChanges
	{
		[EDMDElement("EDMDAbstractChange", "ws")]
		public EDMDTransaction[] AbstractChanges;

		/// <summary>
		/// Returns its own transactions that no element of changes equals by ==, keeping their
		/// order. A null changes argument returns the AbstractChanges array itself, and no
		/// differences returns null.
		/// </summary>
		public EDMDTransaction[] Compare(EDMDTransaction[] changes)
		{
			EDMDTransaction[] array = null;
			int num = 0;
			bool flag = false;
			if (changes == null)
			{
				return this.AbstractChanges;
			}
			if (this.AbstractChanges != null)
			{
				foreach (EDMDTransaction edmdtransaction in this.AbstractChanges)
				{
					flag = false;
					foreach (EDMDTransaction edmdtransaction2 in changes)
					{
						if (edmdtransaction == edmdtransaction2)
						{
							flag = true;
						}
					}
					if (!flag)
					{
						Array.Resize<EDMDTransaction>(ref array, num + 1);
						array[num] = edmdtransaction;
						num++;
					}
				}
			}
			return array;
		}

		/// <summary>
		/// The first transaction that yields anything decides the result: its GetInfo result, or
		/// else the Date of its latest history record parsed with DateTime.TryParse in the current
		/// culture. Later transactions are tried only when neither is present.
		/// </summary>
		public bool GetTimeStamp(out DateTime timeStamp)
		{
			EDMDHistoryRecord edmdhistoryRecord = null;
			string text = "";
			timeStamp = DateTime.MinValue;
			if (this.AbstractChanges != null)
			{
				foreach (EDMDTransaction edmdtransaction in this.AbstractChanges)
				{
					if (edmdtransaction.GetInfo(out text, out timeStamp))
					{
						return true;
					}
					edmdhistoryRecord = edmdtransaction.GetLatestHistoryRecord();
					if (edmdhistoryRecord != null)
					{
						return DateTime.TryParse(edmdhistoryRecord.Date, out timeStamp);
					}
				}
			}
			return false;
		}

		public EDMDHistoryRecord[] GetHistoryRecordsByIdNumber(string idNumber)
		{
			EDMDTransaction edmdtransaction = null;
			EDMDChange changeByIdNumber = this.GetChangeByIdNumber(idNumber, out edmdtransaction);
			if (changeByIdNumber != null)
			{
				return changeByIdNumber.GetHistoryRecords();
			}
			return null;
		}

		/// <summary>
		/// For a request (response false), returns the first non-empty comment recorded in the
		/// initial state; for a response, the first non-empty comment in any other state. Without
		/// such a comment it falls back to the transaction's Description, and it returns "" when
		/// the change is not found.
		/// </summary>
		public string GetNote(string changeId, bool response)
		{
			EDMDChange edmdchange = null;
			EDMDTransaction edmdtransaction = null;
			EDMDHistoryRecord[] array = null;
			edmdchange = this.GetChangeByIdNumber(changeId, out edmdtransaction);
			if (edmdchange != null)
			{
				array = edmdchange.GetHistoryRecords();
				if (array != null)
				{
					foreach (EDMDHistoryRecord edmdhistoryRecord in array)
					{
						if (!string.IsNullOrEmpty(edmdhistoryRecord.Comments))
						{
							if (response)
							{
								if (edmdhistoryRecord.TransactionState != "ICMIDX_TRANSACTION_STATE_INITIAL")
								{
									return edmdhistoryRecord.Comments;
								}
							}
							else if (edmdhistoryRecord.TransactionState == "ICMIDX_TRANSACTION_STATE_INITIAL")
							{
								return edmdhistoryRecord.Comments;
							}
						}
					}
				}
				if (edmdtransaction != null)
				{
					return edmdtransaction.Description;
				}
			}
			return "";
		}

		/// <summary>
		/// Reads only the last history record. The return value says whether the change has been
		/// decided, and accepted is true only for an accept. So a reject returns true with accepted
		/// false, and a pending change returns false.
		/// </summary>
		public bool GetAcceptedById(string id, out bool accepted)
		{
			EDMDHistoryRecord[] historyRecordsByIdNumber = this.GetHistoryRecordsByIdNumber(id);
			accepted = false;
			if (historyRecordsByIdNumber != null)
			{
				if (historyRecordsByIdNumber[historyRecordsByIdNumber.Length - 1].TransactionState == "ICMIDX_TRANSACTION_STATE_ACCEPT")
				{
					accepted = true;
					return true;
				}
				if (historyRecordsByIdNumber[historyRecordsByIdNumber.Length - 1].TransactionState == "ICMIDX_TRANSACTION_STATE_REJECT")
				{
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// An id matches a new item number, a deleted instance name or a predecessor item number,
		/// tested in that order for each change. transaction is set to the transaction holding the
		/// match, or to null when the result is null.
		/// </summary>
		public EDMDChange GetChangeByIdNumber(string idNumber, out EDMDTransaction transaction)
		{
			if (this.AbstractChanges != null)
			{
				foreach (EDMDTransaction edmdtransaction in this.AbstractChanges)
				{
					transaction = edmdtransaction;
					if (edmdtransaction.Change != null)
					{
						foreach (EDMDChange edmdchange in edmdtransaction.Change)
						{
							if (edmdchange.NewItem != null && edmdchange.NewItem.Number == idNumber)
							{
								return edmdchange;
							}
							if (edmdchange.DeletedInstanceName != null && edmdchange.DeletedInstanceName.ObjectName == idNumber)
							{
								return edmdchange;
							}
							if (edmdchange.PredecessorItem != null && edmdchange.PredecessorItem.Number == idNumber)
							{
								return edmdchange;
							}
						}
					}
				}
			}
			transaction = null;
			return null;
		}

		/// <summary>
		/// Asks the first change of each transaction in turn and returns the first positive version
		/// found; 0 means none.
		/// </summary>
		public long GetVersionFromHistory(int index)
		{
			long num = 0L;
			if (this.AbstractChanges != null)
			{
				foreach (EDMDTransaction edmdtransaction in this.AbstractChanges)
				{
					if (edmdtransaction.Change != null)
					{
						num = edmdtransaction.GetFirstChange().GetVersionFromHistory(index);
						if (num > 0L)
						{
							return num;
						}
					}
				}
			}
			return 0L;
		}

		public void SetActor(clsRevision.RevisionOwner actor)
		{
			if (this.AbstractChanges != null)
			{
				// The foreach casts every transaction to EDMDAbstractChange, so the array must
				// hold only that type here; any owner other than roMCAD is written as ECAD.
				foreach (EDMDAbstractChange edmdabstractChange in this.AbstractChanges)
				{
					if (actor == clsRevision.RevisionOwner.roMCAD)
					{
						edmdabstractChange.SetActor("MCAD");
					}
					else
					{
						edmdabstractChange.SetActor("ECAD");
					}
				}
			}
		}

		/// <summary>
		/// Builds the lookup identifier from number alone and returns the first change of the
		/// matching transaction.
		/// </summary>
		public EDMDChange FindChangeByIdentifier(string number)
		{
			EDMDAbstractChange edmdabstractChange = this.FindAbstractChangeByIdentifier(new EDMDIdentifier("", number, 0, 0, 0));
			if (edmdabstractChange != null)
			{
				return edmdabstractChange.Change[0];
			}
			return null;
		}

		public EDMDChange FindChangeByIdentifier(EDMDIdentifier ident)
		{
			EDMDAbstractChange edmdabstractChange = this.FindAbstractChangeByIdentifier(ident);
			if (edmdabstractChange != null)
			{
				return edmdabstractChange.Change[0];
			}
			return null;
		}

		public EDMDAbstractChange FindAbstractChangeByIdentifier(string number)
		{
			EDMDIdentifier ident = new EDMDIdentifier("", number, 0, 0, 0);
			return this.FindAbstractChangeByIdentifier(ident);
		}

		public EDMDAbstractChange FindAbstractChangeByIdentifier(EDMDIdentifier ident)
		{
			if (this.AbstractChanges != null)
			{
				foreach (EDMDAbstractChange edmdabstractChange in this.AbstractChanges)
				{
					if (edmdabstractChange.HasIdentifier(ident))
					{
						return edmdabstractChange;
					}
				}
			}
			return null;
		}

		public EDMDAbstractChange AddChange(string name, string actor, EDMDIdentifier identifier)
		{
			if (name == "")
			{
				// An unnamed change gets the user name, "::" and the current time formatted for
				// en-US, so the name shows who created it and when.
				name = Environment.UserName + "::" + DateTime.Now.ToString(CultureInfo.CreateSpecificCulture("en-US"));
			}
			if (actor == "")
			{
				actor = "MCAD";
			}
			EDMDAbstractChange item = new EDMDAbstractChange("", "", name, actor, identifier);
			Common.AddItem<EDMDTransaction>(ref this.AbstractChanges, item, "TRANSACTION", true);
			return item;
		}
	}
}
