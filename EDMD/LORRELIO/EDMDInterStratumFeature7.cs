using System;
using System.IO;
using System.Linq;
using System.Xml.Serialization;

namespace LORRELIO
{
    /// <summary>
    /// A type of IdfExtensibleObject that is associated with a void into and out of which one or more of the stratum features pierce. The void may be empty or may be tied to a component, or the void may be a feature embodied in the documentation for the design.
    /// </summary>
	[XmlInclude(typeof(EDMDInterStratumFeature5))]
	[XmlInclude(typeof(EDMDInterStratumFeature9))]
	[XmlType(AnonymousType = true, IncludeInSchema = false)]
	public class EDMDInterStratumFeature : EDMDItemShape
	{
        /// <summary>
        /// A categorization of the type of the interstratum feature.
        /// </summary>
		[EDMDElement("pdm")] public String InterStratumFeatureType/*1*/;

        /// <summary>
        /// A foreign key reference to a stratum. If there is only one stratum reference, the interstratum feature is an cutout feature between a stratum and free space or unmodelled material; if there is more than one stratum reference, the interstratum feature is an interconnection between strata, or a cutout feature from a stratum going clear through the design.
        /// </summary>
		[EDMDElement("pdm")] public String[] Stratum/*1..*/;
        /// <summary>
        /// Set only when the feature is built by CreateViaFeature. It is excluded from
        /// serialization, so a feature read back from a file has it null.
        /// </summary>
        [XmlIgnore]
        public EDMDShapeElement ShapeElementObj = null;

        /// <summary>
        /// Creates a via type interstratum feature. stratumMin and stratumMax can be the same object or reference stratum bounds.
        /// </summary>
        public static EDMDInterStratumFeature CreateViaFeature(bool isFilled, EDMDStratum stratumMin, EDMDStratum stratumMax, EDMDBase.UnitsEnum units)
        {
            // Always the pdm-namespace subtype, so the written element carries the pdm type rather
            // than the foundation type.
            EDMDInterStratumFeature9 feature = new EDMDInterStratumFeature9();

            // Both ids are appended with no duplicate check here. Passing the same stratum as min
            // and max adds its id twice, which marks the via as running from that stratum to
            // itself.
            EDMD.Common.AddItem(ref feature.Stratum, stratumMin.id, "", false);
            EDMD.Common.AddItem(ref feature.Stratum, stratumMax.id, "", false);
            if (isFilled)
                feature.InterStratumFeatureType = StringEnum.GetStringValue(EDMDInterStratumFeatureTypeEnum.FilledVia);
            else
                feature.InterStratumFeatureType = StringEnum.GetStringValue(EDMDInterStratumFeatureTypeEnum.Via);
            // The via spans from the bottom of stratumMin to the top of stratumMax. For example, a
            // lower bound of 0.0 and an upper bound of 1.6 give a shape 1.6 units tall.
            feature.ShapeElementObj = EDMDShapeElement.Create("VIA", stratumMin.GetLowerBound(), stratumMax.GetUpperBound(), units, true);
            // Only the id is serialized. The object is kept alongside it so the caller can add it
            // to the data set body.
            feature.ShapeElement = feature.ShapeElementObj.id;
            return feature;
        }

        /// <summary>
        /// Builds a cutout feature from a hole component. The caller supplies the shape id, and
        /// udthole must be a clsHole, otherwise the cast further down throws.
        /// </summary>
        public static EDMDInterStratumFeature CreateFeatureFromHole(string id, string shape, cwUDTDEF.clsBaseComponent udthole, EDMDDataSetBody dsbody)
        {
            EDMDInterStratumFeature9 feature = new EDMDInterStratumFeature9();
            cwUDTDEF.clsExtrusion udthole_ext = null;
            EDMDStratum stratumMin = null;
            EDMDStratum stratumMax = null;

            feature.id = id;
            feature.ShapeElement = shape;
            if (udthole.Shape.Extrusions != null)
            {
                // Only the first extrusion is examined, and any later ones are ignored.
                udthole_ext = udthole.Shape.Extrusions[0];
                if (udthole_ext.ExtrudeType == cwUDTDEF.clsExtrusion.enmExtrudeType.Pierce)
                {
                    // The stratum links are added only for a pierce with a real depth and a
                    // defined lower z. Otherwise Stratum stays null and the feature refers to no
                    // stratum.
                    if (udthole_ext.zMin != udthole_ext.zMax && udthole_ext.zMinDef != cwUDTDEF.clsExtrusion.enmZdefinition.NONE)
                    {
                        // A layer number with no matching stratum is skipped silently. That can
                        // leave a single reference or none.
                        stratumMin = dsbody.GetStratumFromLayerNo(udthole_ext.zMinLayer);
                        if (stratumMin != null)
                            EDMD.Common.AddItem(ref feature.Stratum, stratumMin.id, "", false);

                        stratumMax = dsbody.GetStratumFromLayerNo(udthole_ext.zMaxLayer);
                        // When both ends resolve to the same stratum, only one reference is kept,
                        // which makes this a cutout from one stratum.
                        if (stratumMax != null && stratumMax != stratumMin)
                            EDMD.Common.AddItem(ref feature.Stratum, stratumMax.id, "", false);
                    }
                }
            }
            if (udthole.Type == cwUDTDEF.clsBaseComponent.ComponentType.conductiveCutout)
                feature.InterStratumFeatureType = StringEnum.GetStringValue(EDMDInterStratumFeatureTypeEnum.PlatedCutout);
            else
                feature.InterStratumFeatureType = StringEnum.GetStringValue(EDMDInterStratumFeatureTypeEnum.Cutout);
            // The cast throws InvalidCastException if udthole is some other component type. A null
            // or empty sketch id is ignored by SetSketchId.
            feature.SetSketchId(((cwUDTDEF.clsHole)udthole).SWSketchId);

            return feature;
        }

        /// <summary>
        /// Empty constructor needed to extend this class.
        /// </summary>
        public EDMDInterStratumFeature() : base() { }

        public EDMDInterStratumFeature(string id, string shape, string featType)
            : base()
        {
            this.id = id;
            this.ShapeElement = shape;
            this.InterStratumFeatureType = featType;
        }

        /// <summary>
        /// Stores the sketch id as a user property, updating the existing one rather than adding a
        /// duplicate. A null or empty id leaves any stored value unchanged.
        /// </summary>
        public void SetSketchId(string id)
        {
            if (string.IsNullOrEmpty(id))
                return;
            EDMDUserProperty prop = GetPropertyByName("SWSketchId", this.UserProperty);
            if (prop != null)
            {
                prop.SetValue(id);
                return;
            }
            this.AddProperty("SWSketchId", id, "MCADSYSTEM");
        }

        /// <summary>
        /// Returns an empty string rather than null when no sketch id property exists.
        /// </summary>
        public string GetSketchId()
        {
            EDMDUserProperty prop = GetPropertyByName("SWSketchId", this.UserProperty);
            if (prop != null)
                return prop.GetValue();
            return "";
        }

		/// <summary>
		/// Classification sub-tree: EDMDInterStratumFeatureTypeEnum
		/// </summary>
		public enum EDMDInterStratumFeatureTypeEnum
		{
			/// <summary>
			 /// Term is StringValue, concept code is idf:Interstratum_Passage_Unsupported
			 /// </summary>
			[StringValue("UnsupportedPassage")] UnsupportedPassage, 
			/// <summary>
			 /// Term is StringValue, concept code is idf:Stratum_Feature_Template_Component
			 /// </summary>
			[StringValue("StratumFeatureTemplateComponent")] StratumFeatureTemplateComponent, 
			/// <summary>
			 /// Term is StringValue, concept code is idf:Cutout_Edge_Segment
			 /// </summary>
			[StringValue("CutoutEdgeSegment")] CutoutEdgeSegment, 
			/// <summary>
			 /// Term is StringValue, concept code is idf:Plated_Cutout_Edge_Segment
			 /// </summary>
			[StringValue("PlatedCutoutEdgeSegment")] PlatedCutoutEdgeSegment, 
			/// <summary>
			 /// Term is StringValue, concept code is idf:Stratum_Feature_Cutout
			 /// </summary>
			[StringValue("Cutout")] Cutout, 
			/// <summary>
			 /// Term is StringValue, concept code is idf:Plated_Stratum_Feature
			 /// </summary>
			[StringValue("PlatedInterStratumFeature")] PlatedInterStratumFeature, 
			/// <summary>
			 /// Term is StringValue, concept code is idf:Plated_Passage
			 /// </summary>
			[StringValue("PlatedPassage")] PlatedPassage, 
			/// <summary>
			 /// Term is StringValue, concept code is idf:Plated_Cutout
			 /// </summary>
			[StringValue("PlatedCutout")] PlatedCutout, 
			/// <summary>
			 /// Term is StringValue, concept code is idf:Via
			 /// </summary>
			[StringValue("Via")] Via, 
			/// <summary>
			 /// Term is StringValue, concept code is idf:Physical_Connectivity_Interrupting_Cutout
			 /// </summary>
			[StringValue("PhysicalConnectivityInterruptingCutout")] PhysicalConnectivityInterruptingCutout, 
			/// <summary>
			 /// Term is StringValue, concept code is idf:Component_Termination_Passage
			 /// </summary>
			[StringValue("ComponentTerminationPassage")] ComponentTerminationPassage, 
			/// <summary>
			 /// Term is StringValue, concept code is idf:Filled_Via
			 /// </summary>
			[StringValue("FilledVia")] FilledVia, 
			/// <summary>
			 /// Term is StringValue, concept code is idf:Mechanical_Component
			 /// </summary>
			[StringValue("MechanicalComponent")] MechanicalComponent, 
			/// <summary>
			 /// Term is StringValue, concept code is idf:Custom_Electro-Mechanical_Component
			 /// </summary>
			[StringValue("CustomElectroMechanicalComponent")] CustomElectroMechanicalComponent
		};

	}


    [EDMDType("foundation", "EDMDInterStratumFeature")]
    public class EDMDInterStratumFeature5 : EDMDInterStratumFeature
    {
        public EDMDInterStratumFeature5() : base() { }
    }

    [EDMDType("pdm", "EDMDInterStratumFeature")]
    public class EDMDInterStratumFeature9 : EDMDInterStratumFeature5
    {
        public EDMDInterStratumFeature9() : base() { }
    }
}
