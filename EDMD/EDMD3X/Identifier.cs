/*
 * Holds the scope, number, version, revision and sequence that identify an item. From these it
 * derives a predecessor identifier and a changed identifier, which differ in Sequence and
 * description, and the name of a deleted instance.
 */
#region Using Directives
using System;
using System.Xml.Serialization;
using System.Xml;
#endregion
namespace EDMD3X
{
	/// <summary>
	/// Common class to represent EDMDSchemaType.EDMDIdentifier.
	/// </summary>
	[XmlInclude(typeof(EDMDIdentifier5))]
	[System.Xml.Serialization.XmlType(AnonymousType=true, IncludeInSchema=false)]
	public class EDMDIdentifier : EDMDDesignator
	{
		#region Database Mappings
		
		[EDMDElement("foundation")]
		public string ObjectName;
		
		[EDMDElement("foundation")]
		public string Number;
		
		[EDMDElement("foundation")]
		public Int32 Version;
		
		[EDMDElement("foundation")]
		public Int32 Revision;
		
		/// <summary>
		/// Set to 0 for predecessor identifiers and 1 for changed ones by the methods below;
		/// EDMDItemInstance.GetStatus skips Sequence 0 items in some modes.
		/// </summary>
		[EDMDElement("foundation")]
		public Int32 Sequence;
		#endregion

		public EDMDIdentifier()
		{ }

	public EDMDIdentifier(string scope, string number, Int32 version, Int32 rev, Int32 sequence)
	{
	 SystemScope = scope;
	 Number = number;
	 Version = version;
	 Revision = rev;
	 Sequence = sequence;
	}

	  /// <summary>
	  /// Copy with Sequence 1 and a fixed ObjectName PCB and description; no other optional fields
	  /// are carried over.
	  /// </summary>
	  public EDMDIdentifier ToNewItem()
	  {
		  EDMDIdentifier id = new EDMDIdentifier(SystemScope, Number, Version, Revision, 1);
		  id.ObjectName = "PCB";
		  id.Description = "THIS IS THE CHANGED VERSION";
		  return id;
	  }

	  /// <summary>
	  /// Same as ToNewItem but with Sequence 0 and the previous-version description.
	  /// </summary>
	  public EDMDIdentifier ToPredecessorItem()
	  {
		  EDMDIdentifier id = new EDMDIdentifier(SystemScope, Number, Version, Revision, 0);
		  id.ObjectName = "PCB";
		  id.Description = "THIS IS THE PREVIOUS VERSION";
		  return id;
	  }

	  /// <summary>
	  /// Builds a name in the same scope whose object name is this identifier's Number.
	  /// </summary>
	  public EDMDName ToDeletedInstanceName()
	  {
		  EDMDName name = new EDMDName();
		  name.SystemScope = this.SystemScope;
		  name.ObjectName = this.Number;
		  return name;
	  }
  }

	[EDMDType("foundation", "EDMDIdentifier")]
	public class EDMDIdentifier5 : EDMDIdentifier { }
}
