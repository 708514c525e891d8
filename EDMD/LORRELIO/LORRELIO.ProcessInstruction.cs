/*
 * Defines the process instructions carried in an exchange: a bare send-information variant and a
 * send-changes variant that names an actor and holds the transactions to apply. The transaction
 * array is kept by reference, so SetTransactionPrefix and GetEDMDChanges act on the same objects
 * the caller passed in.
 */
namespace LORRELIO {
    
    /// <remarks/>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDProcessInstructionSendInformation))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(EDMDProcessInstructionSendChanges))]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, IncludeInSchema=false)]
    public class EDMDProcessInstruction : EDMDExtensibleObject {
        
        public EDMDProcessInstruction() {
        }
    }
    
    /// <remarks/>
    [EDMDType("computational", "EDMDProcessInstructionSendInformation")]
    public class EDMDProcessInstructionSendInformation : EDMDProcessInstruction {
        public EDMDProcessInstructionSendInformation() {
        }
    }

    /// <remarks/>
    [EDMDType("computational", "EDMDProcessInstructionSendChanges")]
    public class EDMDProcessInstructionSendChanges : EDMDProcessInstruction {
        [EDMDElement("Actor", "computational")]
        public string Actor;
        
        [EDMDElement("Changes", "computational")]
        public EDMDTransaction[] Changes;
        
        public EDMDProcessInstructionSendChanges() {
        }

        /// <summary>
        /// Prefixes each transaction id as prefix::id unless the id already starts with prefix, so
        /// repeated calls do not stack: with prefix A, T1 becomes A::T1, while AB stays as it is.
        /// </summary>
        public void SetTransactionPrefix(string prefix)
        {
            if(this.Changes != null)
            {                
                foreach(EDMDTransaction trans in Changes)
                {
                    if(!(trans.id.StartsWith(prefix)))
                    {
                        trans.id = prefix + "::" + trans.id;
                    }
                }
            }
        }

        public EDMDProcessInstructionSendChanges(string actor, EDMDTransaction[] changes) {
            this.Actor = actor;
            this.Changes = changes;
        }

        /// <summary>
        /// Null when there are no changes; otherwise a new wrapper around the same array.
        /// </summary>
        public EDMDChanges GetEDMDChanges()
        {
            EDMDChanges changes = new EDMDChanges();
            changes.AbstractChanges = Changes;
            if (Changes != null)
            {
                return changes;
            }

            return null;
        }
    }
}
