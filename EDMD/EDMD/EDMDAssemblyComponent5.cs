/*
 * Subclass tagged by EDMDType as foundation EDMDAssemblyComponent; it adds no members.
 */
namespace EDMD
{
	[EDMDType("foundation", "EDMDAssemblyComponent")]
	public class EDMDAssemblyComponent5 : EDMDAssemblyComponent
	{
		public EDMDAssemblyComponent5()
		{
		}
	}
}
