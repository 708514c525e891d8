/*
 * Describes a keep-in region bound to a shape element, with a purpose string that decides which
 * component type it becomes on the receiving side. Both conversion methods apply the same mapping:
 * "ROUTE", in any letter case, yields a route keepout, and every other purpose yields a keepout
 * region. The empty subclasses carry "foundation" and "pdm" type tags.
 */
using System;
using System.Xml.Serialization;

namespace LORRELIO
{
    [XmlInclude(typeof(EDMDKeepIn5))]
    [XmlInclude(typeof(EDMDKeepIn9))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDKeepIn : EDMDKeepConstraint
    {
        public EDMDKeepIn() { }

        public EDMDKeepIn(string id, string name, string purpose, string shapeElement)
        {
            this.id = id;
            ShapeElement = shapeElement;
            Purpose = purpose;
            this.Name = name;
        }

        public cwUDTDEF.clsBaseComponent.ComponentType ToUDTKeepoutType()
        {
            cwUDTDEF.clsBaseComponent.ComponentType retVal = cwUDTDEF.clsBaseComponent.ComponentType.enKeepoutRegion;
            // An empty purpose skips the comparison but ends at the same default, enKeepoutRegion.
            if (this.Purpose != "")
            {

                if (Purpose.ToUpper() == "ROUTE")
                {
                    retVal = cwUDTDEF.clsBaseComponent.ComponentType.enRouteKeepout;
                }
                else
                {
                    retVal = cwUDTDEF.clsBaseComponent.ComponentType.enKeepoutRegion;
                }
            }
            return retVal;
        }

        /// <summary>
        /// Declared with new, so it hides the base method: only calls through an EDMDKeepIn-typed
        /// reference run this mapping, while a base-typed reference runs the base version.
        /// </summary>
        public new cwUDTDEF.clsBaseComponent.ComponentType ToUDTGeometryType()
        {
            cwUDTDEF.clsBaseComponent.ComponentType retVal = cwUDTDEF.clsBaseComponent.ComponentType.enKeepoutRegion;
            if (this.Purpose != "")
            {

                if (Purpose.ToUpper() == "ROUTE")
                {
                    retVal = cwUDTDEF.clsBaseComponent.ComponentType.enRouteKeepout;
                }
                else
                {
                    retVal = cwUDTDEF.clsBaseComponent.ComponentType.enKeepoutRegion;
                }
            }
            return retVal;
        }
    }


    [EDMDType("foundation", "EDMDKeepIn")]
    public class EDMDKeepIn5 : EDMDKeepIn
    {
    }

    [EDMDType("pdm", "EDMDKeepIn")]
    public class EDMDKeepIn9 : EDMDKeepIn5
    {
    }
}
