/*
 * Subclass tagged by EDMDType as pdm EDMDKeepIn; it adds no members.
 */
namespace EDMD
{
	[EDMDType("pdm", "EDMDKeepIn")]
	public class EDMDKeepIn9 : EDMDKeepIn5
	{
		public EDMDKeepIn9()
		{
		}
	}
}
