/*
 * Subclass tagged by EDMDType as pdm EDMDKeepOut; it adds no members.
 */
namespace EDMD
{
	[EDMDType("pdm", "EDMDKeepOut")]
	public class EDMDKeepOut9 : EDMDKeepOut5
	{
		public EDMDKeepOut9()
		{
		}
	}
}
