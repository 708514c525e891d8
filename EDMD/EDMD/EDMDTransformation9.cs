/*
 * Subclass tagged by EDMDType as pdm EDMDTransformation; it adds no members.
 */
namespace EDMD
{
	[EDMDType("pdm", "EDMDTransformation")]
	public class EDMDTransformation9 : EDMDTransformation
	{
		public EDMDTransformation9()
		{
		}
	}
}
