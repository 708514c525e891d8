/*
 * Abstract shape that adds a purpose and a list of constrained property conditions.
 */
namespace EDMD
{
	public abstract class EDMDKeepConstraint : EDMDItemShape
	{
		[EDMDElement("pdm")]
		public string Purpose;

		[EDMDElement("pdm")]
		public EDMDConstrainedProperty[] KeepConstraintCondition;

	}
}
