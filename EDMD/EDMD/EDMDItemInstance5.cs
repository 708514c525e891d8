/*
 * Subclass tagged by EDMDType as foundation EDMDItemInstance; it adds no members.
 */
namespace EDMD
{
	[EDMDType("foundation", "EDMDItemInstance")]
	public class EDMDItemInstance5 : EDMDItemInstance
	{
		public EDMDItemInstance5()
		{
		}
	}
}
