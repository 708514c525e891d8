/*
 * Abstract shape adding a purpose and a list of constrained-property conditions.
 */
namespace EDMD30
{
    public abstract class EDMDKeepConstraint : EDMDItemShape
    {
        [EDMDElement("pdm")]
        public string Purpose;
        [EDMDElement("pdm")]
        public EDMDConstrainedProperty[] KeepConstraintCondition;

        protected EDMDKeepConstraint()
        {
        }
    }
}
