/*
 * Identifies an item by scope, number, version, revision and sequence. From one identifier it
 * derives the pair used to describe a change: a new item with sequence 1 and a predecessor with
 * sequence 0, both with ObjectName "PCB" and fixed descriptions. It also builds the name of a
 * deleted instance from the number.
 */
using System;
using System.Xml.Serialization;

namespace LORRELIO
{
    [XmlInclude(typeof(EDMDIdentifier5))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDIdentifier : EDMDDesignator
    {
        [EDMDElement("foundation")]
        public string ObjectName;
        [EDMDElement("foundation")]
        public string Number;
        [EDMDElement("foundation")]
        public int Version;
        [EDMDElement("foundation")]
        public int Revision;
        [EDMDElement("foundation")]
        public int Sequence;

        public EDMDIdentifier() { }

        public EDMDIdentifier(string scope, string number, int version, int rev, int sequence)
        {
            this.SystemScope = scope;
            this.Number = number;
            this.Version = version;
            this.Revision = rev;
            this.Sequence = sequence;
        }

        /// <summary>
        /// Keeps scope, number, version and revision; only the sequence and the description differ
        /// from ToPredecessorItem.
        /// </summary>
        public EDMDIdentifier ToNewItem()
        {
            return new EDMDIdentifier(this.SystemScope, this.Number, this.Version, this.Revision, 1) { ObjectName = "PCB", Description = "THIS IS THE CHANGED VERSION" };
        }

        public EDMDIdentifier ToPredecessorItem()
        {
            return new EDMDIdentifier(this.SystemScope, this.Number, this.Version, this.Revision, 0) { ObjectName = "PCB", Description = "THIS IS THE PREVIOUS VERSION" };
        }

        /// <summary>
        /// The item number becomes the ObjectName of the name, and version, revision and sequence
        /// are dropped.
        /// </summary>
        public EDMDName ToDeletedInstanceName()
        {
            return new EDMDName() { SystemScope = this.SystemScope, ObjectName = this.Number };
        }

    }


    [EDMDType("foundation", "EDMDIdentifier")]
    public class EDMDIdentifier5 : EDMDIdentifier
    {
        public EDMDIdentifier5() { }
    }

}
