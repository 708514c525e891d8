/*
 * Represents a transaction-level change that fans actor, description and scope settings out to
 * each of its EDMDChange entries. It reads a description back either from its own Description or
 * by joining the entries' history comments. HasIdentifier matches an identifier against the
 * transaction's own identifier and the first change's predecessor, new item and deleted instance
 * name, using containment or exact equality depending on a global option.
 */
using cwOPTDEF;
using System;

namespace EDMD3X
{
    [EDMDType("computational", "EDMDTransaction")]
    public class EDMDAbstractChange : EDMDTransaction
    {
        public EDMDAbstractChange() { }
        public EDMDAbstractChange(string id, string desc, string name, string actor, EDMDIdentifier identifier)
        {
            this.id = id;
            this.Description = desc;
            this.Name = name;
            this.Actor = actor;
            // Exactly one change is created, carrying the same actor, so the fan-out setters below
            // have an entry to update from the start.
            this.Change = new EDMDChange[1] { new EDMDChange() };
            this.Change[0].Actor = actor;
            this.identifier = identifier;
        }

        /// <summary>
        /// Keeps the transaction's actor and every change's actor in step; a null Change array
        /// leaves only the transaction's actor set.
        /// </summary>
        public void SetActor(string actor)
        {
            this.Actor = actor;
            if (this.Change != null)
            {
                foreach(EDMDChange change in this.Change)
                    change.Actor = actor;
            }
        }

        public string GetDescription()
        {
            string ret = "";
            // A non-empty own Description wins; otherwise non-empty history comments are joined,
            // so comments "a" and "b" yield "a", newline, "b", and no comments yield an empty
            // string.
            if (!string.IsNullOrEmpty(this.Description))
                return this.Description;
            if (this.Change != null)
            {
                foreach (EDMDChange change in this.Change)
                {
                    if (!string.IsNullOrEmpty(change.GetHistoryComments()))
                    {
                        // The separator goes only between entries, so the result never starts with
                        // a newline.
                        if(!string.IsNullOrEmpty(ret))
                            ret += System.Environment.NewLine;
                        ret += change.GetHistoryComments();
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Each change receives the same text as its history comments.
        /// </summary>
        public void SetDescription(string description)
        {
            this.Description = description;
            if (this.Change != null)
            {
                foreach (EDMDChange change in this.Change)
                    change.SetHistoryComments(description);
            }
        }

        /// <summary>
        /// Scope is stored only on the changes; with a null Change array the call has no effect.
        /// </summary>
        public void SetScope(string scope)
        {
            if (this.Change != null)
            {
                foreach (EDMDChange change in this.Change)
                    change.SetScope(scope);
            }
        }

        public bool HasIdentifier(EDMDIdentifier ident)
        {
            // In this mode a stored number matches when it contains ident's number; otherwise it
            // must be equal.
            if (clsOptions.Instance.UseNewIDX3Project)
            {
                if (this.identifier != null && this.identifier.Number.Contains(ident.Number))
                    return true;
                // Only the first change is checked, not the remaining entries.
                if (this.Change != null)
                {
                    if (this.GetFirstChange().PredecessorItem != null && this.GetFirstChange().PredecessorItem.Number.Contains(ident.Number))
                        return true;
                    if (this.GetFirstChange().NewItem != null && this.GetFirstChange().NewItem.Number.Contains(ident.Number))
                        return true;
                    if (this.GetFirstChange().DeletedInstanceName != null && this.GetFirstChange().DeletedInstanceName.ObjectName.Contains(ident.Number))
                        return true;
                }
            }
            else
            {
                if (this.identifier != null && this.identifier.Number == ident.Number)
                    return true;
                if (this.Change != null)
                {
                    if (this.GetFirstChange().PredecessorItem != null && this.GetFirstChange().PredecessorItem.Number == ident.Number)
                        return true;
                    if (this.GetFirstChange().NewItem != null && this.GetFirstChange().NewItem.Number == ident.Number)
                        return true;
                    if (this.GetFirstChange().DeletedInstanceName != null && this.GetFirstChange().DeletedInstanceName.ObjectName == ident.Number)
                        return true;
                }
            }
            // Reached when no identifier, predecessor, new item or deleted name matched.
            return false;
        }
    }
}
