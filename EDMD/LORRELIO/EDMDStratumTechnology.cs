using System;


namespace LORRELIO
{
    /// <summary>
    /// The manufacturing technology associated with a layer.
    /// </summary>
    [EDMDType("pdm", "EDMDStratumTechnology")]
    public class EDMDStratumTechnology : EDMDExtensibleObject
    {
        /// <summary>
        /// Identifier of the degree of maturity and setting of the technology applied to a layer.
        /// </summary>
        [EDMDElement("pdm")]
        public String TechnologyType;

        /// <summary>
        /// The function a layer performs. (The purpose of the layer).
        /// </summary>
        [EDMDElement("pdm")]
        public String LayerPurpose;

        /// <summary>
        /// Identification of the layer positions that are the focus of the StratumTechnology.
        /// </summary>
        [EDMDElement("pdm")]
        public String LayerPositionType;

        /// <summary>
        /// Classification sub-tree: LayerPositionTypeEnum
        /// </summary>
        public enum LayerPositionTypeEnum
        {
            /// <summary>
            /// Term is StringValue, concept code is idf:SW_Primary_Side
            /// </summary>
            [StringValue("Primary")] Primary,
            /// <summary>
            /// Term is StringValue, concept code is idf:SW_Secondary_Side
            /// </summary>
            [StringValue("Secondary")] Secondary,
            /// <summary>
            /// Term is StringValue, concept code is idf:SW_Both_Sides:SW_Multiple_Sides
            /// </summary>
            [StringValue("All")] All,
            /// <summary>
            /// Term is StringValue, concept code is idf:SW_Exterior:SW_External
            /// </summary>
            [StringValue("External")] External,
            /// <summary>
            /// Term is StringValue, concept code is idf:SW_Interior
            /// </summary>
            [StringValue("Internal")] Internal
        };

        /// <summary>
        /// Classification sub-tree: LayerPurposeEnum
        /// </summary>
        public enum LayerPurposeEnum
        {
            /// <summary>
            /// Term is StringValue, concept code is idf:SW_SolderMask
            /// </summary>
            [StringValue("SolderMask")] SolderMask,
            /// <summary>
            /// Term is StringValue, concept code is idf:SW_SolderPaste
            /// </summary>
           [StringValue("SolderPaste")] SolderPaste,
            /// <summary>
            /// Term is StringValue, concept code is idf:SW_SilkScreen
            /// </summary>
            [StringValue("SilkScreen")] SilkScreen,
            /// <summary>
            /// Term is StringValue, concept code is idf:SW_GenericLayer
            /// </summary>
            [StringValue("GenericLayer")] GenericLayer,
            /// <summary>
            /// Term is StringValue, concept code is idf:SW_MECH_Glue
            /// </summary>
            [StringValue("Glue")] Glue,
            /// <summary>
            /// Term is StringValue, concept code is idf:SW_MECH_GlueMask
            /// </summary>
            [StringValue("GlueMask")] GlueMask,
            /// <summary>
            /// Term is StringValue, concept code is idf:SW_MECH_PasteMask
            /// </summary>
            [StringValue("PasteMask")] PasteMask,
            /// <summary>
            /// Term is StringValue, concept code is idf:SW_SignalLayer
            /// </summary>
            [StringValue("OtherSignal")] OtherSignal,
            /// <summary>
            /// Term is StringValue, concept code is idf:SW_LandsOnly
            /// </summary>
            [StringValue("LandsOnly")] LandsOnly,
            /// <summary>
            /// Term is StringValue, concept code is idf:SW_PowerGroundPlane
            /// </summary>
            [StringValue("PowerOrGround")] PowerOrGround,
            /// <summary>
            /// Term is StringValue, concept code is idf:SW_ECAD_FIELDSD_CAPACITOR
            /// </summary>
            [StringValue("EmbeddedPassiveCapacitorDielectric")] EmbeddedPassiveCapacitorDielectric,
            /// <summary>
            /// Term is StringValue, concept code is idf:SW_ECAD_FIELDSD_RESISTOR
            /// </summary>
            [StringValue("EmbeddedPassiveResistor")] EmbeddedPassiveResistor
        };

        /// <summary>
        /// Classification sub-tree: TechnologyTypeEnum
        /// </summary>
        public enum TechnologyTypeEnum
        {
            /// <summary>
            /// Term is StringValue, concept code is idf:Design
            /// </summary>
            [StringValue("Design")] Design,
            /// <summary>
            /// Term is StringValue, concept code is idf:Documentation
            /// </summary>
            [StringValue("Documentation")] Documentation
        };



        /// <summary>
        /// Parameterless constructor needed for XML deserialization.
        /// </summary>
        public EDMDStratumTechnology()
            : base()
        {

        }

        /// <summary>
        /// Dielectric layers are written as internal generic layers. Stratum.IsDielectric relies on
        /// the GenericLayer purpose to recognise them.
        /// </summary>
        public static EDMDStratumTechnology CreateDielectric(string id)
        {
            return new EDMDStratumTechnology() 
            {   id=id, 
                TechnologyType = StringEnum.GetStringValue(EDMDStratumTechnology.TechnologyTypeEnum.Design),
                LayerPositionType = StringEnum.GetStringValue(EDMDStratumTechnology.LayerPositionTypeEnum.Internal),
                LayerPurpose = StringEnum.GetStringValue(EDMDStratumTechnology.LayerPurposeEnum.GenericLayer)
            };
        }
        /// <summary>
        /// The position depends on layerNo, where 0 is the first layer and maxLayerNo is the last.
        /// Every conductive layer gets the OtherSignal purpose, so none of them counts as
        /// dielectric.
        /// </summary>
        public static EDMDStratumTechnology CreateConductive(string id, int layerNo, int maxLayerNo)
        {
            EDMDStratumTechnology tech = new EDMDStratumTechnology();
            tech.id=id;
            tech.TechnologyType = StringEnum.GetStringValue(EDMDStratumTechnology.TechnologyTypeEnum.Design);
            // The maxLayerNo test comes first, so a single-layer stack with maxLayerNo of 0 is
            // marked Secondary, not Primary.
            if (layerNo == maxLayerNo)
            {
                tech.LayerPositionType = StringEnum.GetStringValue(EDMDStratumTechnology.LayerPositionTypeEnum.Secondary);
            }
            else if (layerNo == 0)
            {
                tech.LayerPositionType = StringEnum.GetStringValue(EDMDStratumTechnology.LayerPositionTypeEnum.Primary);
            }
            else
            {
                tech.LayerPositionType = StringEnum.GetStringValue(EDMDStratumTechnology.LayerPositionTypeEnum.Internal);
            }
            tech.LayerPurpose = StringEnum.GetStringValue(EDMDStratumTechnology.LayerPurposeEnum.OtherSignal);
            return tech;
        }
    }
}
