/*
 * Subclass tagged by EDMDType as foundation EDMDKeepIn; it adds no members.
 */
namespace EDMD
{
	[EDMDType("foundation", "EDMDKeepIn")]
	public class EDMDKeepIn5 : EDMDKeepIn
	{
		public EDMDKeepIn5()
		{
		}
	}
}
