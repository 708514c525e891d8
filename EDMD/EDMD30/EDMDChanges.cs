/*
 * Holds a document's list of transactions and answers queries over it. It finds a change by item
 * number, deleted instance name or identifier, and reads notes, acceptance state, time stamps and
 * versions from history records. It also sets the actor on each change and appends new changes.
 * Lookups walk AbstractChanges in order and stop at the first match, so when two transactions
 * mention the same number the earlier one wins. GetChangeByIdNumber is the shared lookup behind
 * the history, note and acceptance queries.
 */
using cwUDTDEF;
using System;
using System.Globalization;
using static EDMD30.EDMDBase;

namespace EDMD30
{
    public class EDMDChanges
    {
        /// <summary>
        /// Tagged with EDMDElement under the name EDMDAbstractChange and the "ws" argument;
        /// AddChange appends here and the query methods read it.
        /// </summary>
        [EDMDElement("EDMDAbstractChange", "ws")]
        public EDMDTransaction[] AbstractChanges;

        /// <summary>
        /// Returns the entries of AbstractChanges that are not, by reference, in changes, keeping
        /// their order. Example: AbstractChanges {A, B, C} and changes {B} give {A, C}. If every
        /// entry is matched, or AbstractChanges is null, the result is null rather than an empty
        /// array; a null changes returns the field itself.
        /// </summary>
        public EDMDTransaction[] Compare(EDMDTransaction[] changes)
        {
            EDMDTransaction[] outputChanges = null;
            int count = 0;
            bool add = false;
            if (changes == null)
            {
                return this.AbstractChanges;
            }
            if (this.AbstractChanges != null)
            {
                foreach (EDMDTransaction change in this.AbstractChanges)
                {
                    add = false;
                    foreach (EDMDTransaction compChange in changes)
                    {
                        // The object casts force a reference comparison, bypassing any overloaded
                        // == on EDMDTransaction, so equal-valued but distinct objects differ.
                        if ((object)change == (object)compChange)
                        {
                            add = true;
                        }
                    }
                    if (add == false)
                    {
                        Array.Resize(ref outputChanges, count + 1);
                        outputChanges[count++] = change;
                    }
                }
            }
            return outputChanges;
        }

        /// <summary>
        /// Takes the stamp from the first transaction that yields one: its own info if GetInfo
        /// succeeds, else the date of its latest history record parsed with the current culture.
        /// The search stops at the first transaction with a history record, returning TryParse's
        /// result, so a later transaction is never tried.
        /// </summary>
        public bool GetTimeStamp(out DateTime timeStamp)
        {
            string owner;
            EDMDHistoryRecord hr;
            timeStamp = DateTime.MinValue;

            if (this.AbstractChanges != null)
            {
                foreach(EDMDTransaction t in this.AbstractChanges)
                {
                    if(t.GetInfo(out owner, out timeStamp))
                    {
                        return true;
                    }
                    else
                    {
                        hr = t.GetLatestHistoryRecord();
                        if (hr != null)
                        {
                            return (DateTime.TryParse(hr.Date, out timeStamp));
                        }
                    }
                }
            }
            return false;
        }
        public EDMDHistoryRecord[] GetHistoryRecordsByIdNumber(string idNumber)
        {
            EDMDTransaction t = null;
            EDMDChange ch = GetChangeByIdNumber(idNumber, out t);

            if(ch != null)
            {
                return ch.GetHistoryRecords();
            }
            return null;
        }

        /// <summary>
        /// With response false, returns the first non-empty comment from a record in the initial
        /// transaction state; with response true, the first from any other state. If none fits, the
        /// owning transaction's Description is returned, and "" when no change matches changeId.
        /// </summary>
        public string GetNote(string changeId, bool response)
        {
            EDMDChange ch = null;
            EDMDTransaction transaction = null;
            EDMDHistoryRecord[] records = null;
            ch = this.GetChangeByIdNumber(changeId, out transaction);
            if(ch != null)
            { 
                records = ch.GetHistoryRecords();
                if (records != null)
                {
                    foreach (EDMDHistoryRecord hr in records)
                    {
                        if (string.IsNullOrEmpty(hr.Comments) == false)
                        {
                            if (response == true)
                            {
                                if (hr.TransactionState != "ICMIDX_TRANSACTION_STATE_INITIAL")
                                {
                                    return hr.Comments;
                                }
                            }
                            else
                            {
                                if (hr.TransactionState == "ICMIDX_TRANSACTION_STATE_INITIAL")
                                {
                                    return hr.Comments;
                                }
                            }
                        }
                    }
                }

                if (transaction != null)
                {
                    return transaction.Description;
                }
            }

                
            return ""; 
        }

        /// <summary>
        /// Reads only the last history record of the matching change. True means a decision exists
        /// (accept or reject), with accepted telling which; false with accepted false means no
        /// change or no decision yet.
        /// </summary>
        public bool GetAcceptedById(string id, out bool accepted)
        {
            EDMDHistoryRecord[] hrs = this.GetHistoryRecordsByIdNumber(id);
            accepted = false;
            if (hrs != null)
            {
                if (hrs[hrs.Length - 1].TransactionState == "ICMIDX_TRANSACTION_STATE_ACCEPT")
                {
                    accepted = true;
                    return true;
                }
                else if (hrs[hrs.Length - 1].TransactionState == "ICMIDX_TRANSACTION_STATE_REJECT")
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Checks each change of each transaction, matching idNumber against the new item's number,
        /// then the deleted instance's object name, then the predecessor item's number, with
        /// ordinal case-sensitive string ==. The first hit is returned with its owning transaction;
        /// both are null when nothing matches.
        /// </summary>
        public EDMDChange GetChangeByIdNumber(string idNumber, out EDMDTransaction transaction)
        {
            if (this.AbstractChanges != null)
            {
                foreach (EDMDTransaction t in this.AbstractChanges)
                {
                    // Set before the inner search so an early return leaves the out value naming
                    // the transaction that holds the match.
                    transaction = t;
                    if (t.Change != null)
                    {
                        foreach (EDMDChange ch in t.Change)
                        {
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

        /// <summary>
        /// Asks the first change of each transaction with a non-null Change list for the version at
        /// index and returns the first positive value; 0 means none gave one.
        /// </summary>
        public Int64 GetVersionFromHistory(int index)
        {
            Int64 version = 0;
            if (this.AbstractChanges != null)
            {
                foreach (EDMDTransaction t in this.AbstractChanges)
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
        /// ProEER maps to "MCAD" and any other owner to "ECAD". The foreach casts each entry to
        /// EDMDAbstractChange, so entries must be of that type.
        /// </summary>
        public void SetActor(clsRevision.RevisionOwner actor)
        {
            if (this.AbstractChanges != null)
            {
                foreach (EDMDAbstractChange ac in this.AbstractChanges)
                {
                    if (actor == clsRevision.RevisionOwner.ProEER)
                    {
                        ac.SetActor("MCAD");
                    }
                    else
                    {
                        ac.SetActor("ECAD");
                    }
                }
            }
        }
        /// <summary>
        /// Wraps the number as the second identifier argument, with the rest empty or zero, and
        /// defers to the identifier overload.
        /// </summary>
        public EDMDChange FindChangeByIdentifier(string number)
        {
            EDMDIdentifier ident = new EDMDIdentifier("", number, 0, 0, 0);
            return this.FindChangeByIdentifier(ident);
        }
        /// <summary>
        /// Returns element 0 of the first abstract change whose HasIdentifier accepts ident, or
        /// null when none does.
        /// </summary>
        public EDMDChange FindChangeByIdentifier(EDMDIdentifier ident)
        {
            EDMDAbstractChange cho = this.FindAbstractChangeByIdentifier(ident);
            if (cho != null)
            {
                return cho.Change[0];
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
                foreach (EDMDAbstractChange ach in this.AbstractChanges)
                {
                    if (ach.HasIdentifier(ident))
                    {
                        return ach;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Appends a new transaction and returns it for the caller to fill. An empty name becomes
        /// the user name, "::" and the local time; an empty actor becomes "MCAD". Null values are
        /// passed on unchanged.
        /// </summary>
        public EDMDAbstractChange AddChange(string name, string actor, EDMDIdentifier identifier)
        {
            if (name == "")
            {
                // A fixed en-US culture keeps the generated name independent of the machine's
                // regional settings.
                name = Environment.UserName + "::" + DateTime.Now.ToString(CultureInfo.CreateSpecificCulture("en-US"));
            }

            if (actor == "")
            {
                actor = "MCAD";
            }
            EDMDAbstractChange abstractChange = new EDMDAbstractChange("", "", name, actor, identifier);
            EDMD.Common.AddItem<EDMDTransaction>(ref this.AbstractChanges, (EDMDTransaction)abstractChange, "TRANSACTION", true);

            return abstractChange;
        }
    }
}
