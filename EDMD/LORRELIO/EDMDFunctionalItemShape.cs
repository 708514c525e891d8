/*
 * Holds a functional item shape's reference to its shape element and its type string, and maps
 * that type onto the component type used on the receiving side. The two empty subclasses carry
 * "foundation" and "pdm" type tags.
 */
using System.Xml.Serialization;

namespace LORRELIO
{
    [XmlInclude(typeof(EDMDFunctionalItemShape5))]
    [XmlInclude(typeof(EDMDFunctionalItemShape9))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDFunctionalItemShape : EDMDExtensibleObject
    {
        [EDMDElement("pdm")]
        public string ShapeElement;
        [EDMDElement("pdm")]
        public string FunctionalItemShapeType;

        /// <summary>
        /// Only "PlacementGroupArea" yields placement groups. Empty, null and every other value end
        /// as a placement keepout in either branch, so the empty-string test does not change the
        /// result.
        /// </summary>
        public cwUDTDEF.clsBaseComponent.ComponentType ToUDTRoomKeepoutType()
        {
            cwUDTDEF.clsBaseComponent.ComponentType retVal = cwUDTDEF.clsBaseComponent.ComponentType.enPlacementKeepout;

            if (this.FunctionalItemShapeType != "")
            {
                if (FunctionalItemShapeType == "PlacementGroupArea")
                {
                    retVal = cwUDTDEF.clsBaseComponent.ComponentType.enPlacementGroups;
                }
                else
                {
                    retVal = cwUDTDEF.clsBaseComponent.ComponentType.enPlacementKeepout;
                }
            }
            return retVal;
        }
    }


    [EDMDType("foundation", "EDMDFunctionalItemShape")]
    public class EDMDFunctionalItemShape5 : EDMDFunctionalItemShape
    {
    }

    [EDMDType("pdm", "EDMDFunctionalItemShape")]
    public class EDMDFunctionalItemShape9 : EDMDFunctionalItemShape5
    {
    }
}
