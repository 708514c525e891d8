/*
 * Holds an item identifier made of scope, number, version, revision and sequence. From it the
 * class derives a copy for the current item, a copy for its predecessor, and a name for a deleted
 * instance.
 */
using cwOPTDEF;
using System;
using System.Xml.Serialization;


namespace EDMD
{
	[System.Xml.Serialization.XmlType(AnonymousType = true, IncludeInSchema = false)]
	[XmlInclude(typeof(EDMDIdentifier5))]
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

		public EDMDIdentifier()
		{
		}

		/// <summary>
		/// ObjectName is not set here, so it stays null unless the caller assigns it.
		/// </summary>
		public EDMDIdentifier(string scope, string number, int version, int rev, int sequence)
		{
			this.SystemScope = scope;
			this.Number = number;
			this.Version = version;
			this.Revision = rev;
			this.Sequence = sequence;
		}

		/// <summary>
		/// Copies scope, number, version and revision, but sets Sequence to 1 and ObjectName to
		/// "PCB". ToPredecessorItem differs only in using Sequence 0 and its own Description.
		/// </summary>
		public EDMDIdentifier ToNewItem()
		{
			return new EDMDIdentifier(this.SystemScope, this.Number, this.Version, this.Revision, 1)
			{
				ObjectName = "PCB",
				Description = "THIS IS THE CHANGED VERSION"
			};
		}

		public EDMDIdentifier ToPredecessorItem()
		{
			return new EDMDIdentifier(this.SystemScope, this.Number, this.Version, this.Revision, 0)
			{
				ObjectName = "PCB",
				Description = "THIS IS THE PREVIOUS VERSION"
			};
		}

		/// <summary>
		/// Uses Number as the object name and keeps the same system scope.
		/// </summary>
		public EDMDName ToDeletedInstanceName()
		{
			return new EDMDName
			{
				SystemScope = this.SystemScope,
				ObjectName = this.Number
			};
		}
	}
}
