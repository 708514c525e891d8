/*
 * Abstract collaboration object that adds a shape element reference.
 */
namespace EDMD30
{
    public abstract class EDMDItemShape : EDMDCollaborationObject
    {
        [EDMDElement("pdm")]
        public string ShapeElement;
        protected EDMDItemShape() { }
    }
}
