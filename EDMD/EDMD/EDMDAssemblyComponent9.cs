/*
 * Subclass tagged by EDMDType as pdm EDMDAssemblyComponent; it adds no members.
 */
namespace EDMD
{
	[EDMDType("pdm", "EDMDAssemblyComponent")]
	public class EDMDAssemblyComponent9 : EDMDAssemblyComponent5
	{
		public EDMDAssemblyComponent9()
		{
		}
	}
}
