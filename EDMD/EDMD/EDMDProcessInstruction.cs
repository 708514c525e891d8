/*
 * Defines process instruction messages: a base type, a send-information variant with no content of
 * its own, and a send-changes variant. The send-changes variant carries an actor and an array of
 * transactions, can scope their ids with a prefix, and can wrap them as an EDMDChanges object.
 */
using System;
using System.Xml.Serialization;
using cwUDTDEF;

namespace EDMD
{
    [XmlInclude(typeof(EDMDProcessInstructionSendInformation))]
    [XmlInclude(typeof(EDMDProcessInstructionSendChanges))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDProcessInstruction : EDMDExtensibleObject
    {
        public EDMDProcessInstruction() { }
    }

    [EDMDType("computational", "EDMDProcessInstructionSendInformation")]
    public class EDMDProcessInstructionSendInformation : EDMDProcessInstruction
    {
        public EDMDProcessInstructionSendInformation() : base() { }
    }
    [EDMDType("computational", "EDMDProcessInstructionSendChanges")]
    public class EDMDProcessInstructionSendChanges : EDMDProcessInstruction
    {
        [EDMDElement("Actor", "computational")]
        public string Actor;

        [EDMDElement("Changes", "computational")]
        public EDMDTransaction[] Changes;

        public EDMDProcessInstructionSendChanges()
        { }

        /// <summary>
        /// Prefixes each transaction id as prefix::id unless it already starts with the prefix
        /// text. With prefix A, T1 becomes A::T1 while A::T1 stays unchanged, as would any id
        /// beginning with A. A null Changes array does nothing.
        /// </summary>
        public void SetTransactionPrefix(string prefix)
        {
            if (this.Changes != null)
            {
                foreach (EDMDTransaction tran in this.Changes)
                {
                    if (!tran.id.StartsWith(prefix))
                        tran.id = prefix + "::" + tran.id;
                }
            }
        }

        public EDMDProcessInstructionSendChanges(string actor,
                                                 EDMDTransaction[] changes)
        {
            this.Actor = actor;
            this.Changes = changes;
        }

        /// <summary>
        /// Returns null when there are no changes; otherwise the wrapper holds this same array
        /// rather than a copy.
        /// </summary>
        public EDMDChanges GetEDMDChanges()
        {
            EDMDChanges changes = new EDMDChanges();
            changes.AbstractChanges = this.Changes;
            if (this.Changes != null) return changes;
            return null;
        }
    }
}
