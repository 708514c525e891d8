/*
 * Abstract shape base that adds one pdm-scoped ShapeElement string to the collaboration object.
 */
namespace EDMD
{
	public abstract class EDMDItemShape : EDMDCollaborationObject
	{
		[EDMDElement("pdm")]
		public string ShapeElement;

	}
}
