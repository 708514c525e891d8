/*
 * Subclass tagged by EDMDType as foundation EDMDKeepOut; it adds no members.
 */
namespace EDMD
{
	[EDMDType("foundation", "EDMDKeepOut")]
	public class EDMDKeepOut5 : EDMDKeepOut
	{
		public EDMDKeepOut5()
		{
		}
	}
}
