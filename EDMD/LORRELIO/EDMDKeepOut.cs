/*
 * Describes a keep-out region bound to a shape element and maps its purpose string onto the
 * receiving side's keepout types. The purpose is matched case-insensitively, and unknown or empty
 * purposes fall back to a placement keepout. ToUDTGeometryType hides the base method and reuses
 * the same mapping. The empty subclasses carry "foundation" and "pdm" type tags.
 */
using System;
using System.Xml.Serialization;

namespace LORRELIO
{
    [XmlInclude(typeof(EDMDKeepOut5))]
    [XmlInclude(typeof(EDMDKeepOut9))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDKeepOut : EDMDKeepConstraint
    {
        public EDMDKeepOut(string id, string name, string purpose, string shapeElement)
        {
            this.id = id;
            ShapeElement = shapeElement;
            Purpose = purpose;
            this.Name = name;
        }

        public EDMDKeepOut() { }

        public cwUDTDEF.clsBaseComponent.ComponentType ToUDTKeepoutType()
        {
            cwUDTDEF.clsBaseComponent.ComponentType retVal = cwUDTDEF.clsBaseComponent.ComponentType.enPlacementKeepout;

            if (this.Purpose != "")
            {
                // For example, "Via" or "VIA" give enViaKeepout, "route" gives enHotKeepout, and
                // "Board" falls through to the placement keepout default.
                switch (this.Purpose.ToUpper())
                {
                    case "ROUTE":
                        retVal = cwUDTDEF.clsBaseComponent.ComponentType.enHotKeepout;
                        break;
                    case "COMPONENTPLACEMENT":
                        retVal = cwUDTDEF.clsBaseComponent.ComponentType.enPlacementKeepout;
                        break;
                    case "VIA":
                        retVal = cwUDTDEF.clsBaseComponent.ComponentType.enViaKeepout;
                        break;
                    case "TRACE":
                        retVal = cwUDTDEF.clsBaseComponent.ComponentType.enTraceKeepout;
                        break;
                    case "TESTPOINT":
                        retVal = cwUDTDEF.clsBaseComponent.ComponentType.enTestPointKeepout;
                        break;
                    default:
                        retVal = cwUDTDEF.clsBaseComponent.ComponentType.enPlacementKeepout;
                        break;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Hides rather than overrides, so only calls through an EDMDKeepOut-typed reference reach
        /// this mapping.
        /// </summary>
        public new cwUDTDEF.clsBaseComponent.ComponentType ToUDTGeometryType()
        {
            return ToUDTKeepoutType();
        }
    }


    [EDMDType("foundation", "EDMDKeepOut")]
    public class EDMDKeepOut5 : EDMDKeepOut
    {
    }

    [EDMDType("pdm", "EDMDKeepOut")]
    public class EDMDKeepOut9 : EDMDKeepOut5
    {
    }
}
