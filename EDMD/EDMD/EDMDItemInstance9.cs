/*
 * Subclass tagged by EDMDType as pdm EDMDItemInstance; it adds no members.
 */
namespace EDMD
{
	[EDMDType("pdm", "EDMDItemInstance")]
	public class EDMDItemInstance9 : EDMDItemInstance5
	{
		public EDMDItemInstance9()
		{
		}
	}
}
