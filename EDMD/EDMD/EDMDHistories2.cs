/*
 * Declares an empty EDMDDataSet subclass tagged with EDMDType, and an EDMDValue2 that holds one
 * EDMDHistory, which its second constructor sets.
 */
using System.Xml.Serialization;
using System.Xml;

namespace EDMD
{
	[EDMDType("foundation", "EDMDDataSet")]
	public class EDMDDataSet5 : EDMDDataSet
	{
		public EDMDDataSet5() { }
	}

	/// <summary>
	/// Serializes a value to xml
	/// </summary>
	public class EDMDValue2 : EDMDBase
	{
		// Xml name space
		[XmlNamespaceDeclarations]
		public XmlSerializerNamespaces xmlns;

		[EDMDElement("History", "idx")]
		public EDMDHistory History;

		public EDMDValue2() { }

		/// <summary>
		/// This constructor sets only History and leaves xmlns unset.
		/// </summary>
		public EDMDValue2(EDMDHistory history)
			: base()
		{
			History = history;
		}
	}

}
