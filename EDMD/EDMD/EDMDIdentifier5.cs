/*
 * Subclass tagged by EDMDType as foundation EDMDIdentifier; it adds no members.
 */
namespace EDMD
{
	[EDMDType("foundation", "EDMDIdentifier")]
	public class EDMDIdentifier5 : EDMDIdentifier
	{
		public EDMDIdentifier5()
		{
		}
	}
}
