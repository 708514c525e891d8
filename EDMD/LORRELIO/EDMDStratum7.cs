using System;
using System.IO;
using System.Xml.Serialization;
using cwUDTDEF;
using cwLanguage;

namespace LORRELIO
{
    /// <summary>
    /// A type of extensible object with a normal projection into the x-y plane. Used to model a dielectric (insulating) base material or a conductive plane or signal layer.
    /// </summary>
	[XmlInclude(typeof(EDMDStratum5))]
	[XmlInclude(typeof(EDMDStratum9))]
	[XmlType(AnonymousType = true, IncludeInSchema = false)]
	public class EDMDStratum : EDMDExtensibleObject
	{
        /// <summary>
        /// A foreign key reference to a 2.5-D solid piece of material whose normal projection into the forward-facing (x-y) plane is a two-dimensional curve set. The configuration of the curve set is unconstrained.
        ///This element is a normative part of the documentation approach for outline, placement boundary, and keepout 2D shapes, for which existing practice provides only a one-to-one relationship. As such, the diagramming notation will be specialized to only one element before publishing and will not be required in the expression.
        ///This element is a non-normative part of the contains summary for design stratum.
        /// </summary>
		[EDMDElement("pdm")] public String[] ShapeElement/*1..*/;

        /// <summary>
        /// A categorization of the type of stratum.
        /// </summary>
		[EDMDElement("pdm")] public String StratumType/*1*/;

        /// <summary>
        /// Identifier of the layer stratum side with which the iBOM surface data is associated. (The layer surface indicator feature is associated with other features through the Planar Relation construct subtype Support)
        /// </summary>
		[EDMDElement("pdm")] public String StratumSurfaceDesignation/*1*/;

        /// <summary>
        /// Technology associated with the Stratum. This may be technology associated with a dielectric base material or a conductive layer. In embedded passives technologies the technology is also applied to the dielectric base material.
        /// </summary>
		[EDMDElement("pdm")] public String StratumTechnology/*0..1*/;
        /// <summary>
        /// These object links are excluded from serialization. After a read they are null until the
        /// caller resolves them.
        /// </summary>
        [XmlIgnore]
        public EDMDStratumTechnology StratumTechnologyObj = null;
        [XmlIgnore]
        public EDMDShapeElement ShapeElementObj = null;
        [XmlIgnore]
        public EDMDItemInstance ItemInstanceObj = null;


        /*
        A structure that is occurring as an instance of a structure definition has both the instance and the definition assigned to it. The instance is optional; if this structure is intended to be a physical object rather than just a template, then the physical object is assigned to this structure instance. This element assigns the structure instance to the containing structure.
        */
        public void GetItemInstanceObj(EDMDItem[] items)
        {
            // Takes the first instance of the item that uses this stratum's id as its shape. If
            // the item has no instance, the indexing at [0] fails.
            EDMDItem item = GetItemByShapeId(this.id, items);
            if (item != null)
            {
                this.ItemInstanceObj = GetItemInstancesByItemName(item.id, items)[0];
            }
        }

        /// <summary>
        /// Matches an instance name of the form "ETCH_" plus the given layer name. For example, "3"
        /// matches "ETCH_3".
        /// </summary>
        public bool IsTraceLayer_New(string layerIdxName)
        {
            if (this.ItemInstanceObj == null)
                return false;
            string layerid = "ETCH_" + layerIdxName;
            return (this.ItemInstanceObj.InstanceName.ObjectName == layerid);
        }

        /// <summary>
        /// Recognises only the two outer etch layers by their fixed instance names.
        /// </summary>
        public bool IsTraceLayer()
        {
            return (this.ItemInstanceObj != null && (this.ItemInstanceObj.InstanceName.ObjectName == "ETCH_BOTTOM" || this.ItemInstanceObj.InstanceName.ObjectName == "ETCH_TOP"));
        }

        public bool IsPadLayer_New(string layerIdxName)
        {
            if (this.ItemInstanceObj == null)
                return false;
            string layerid = "PAD_" + layerIdxName;
            return (this.ItemInstanceObj.InstanceName.ObjectName == layerid);
        }

        public bool IsPadsLayer()
        {
            return (this.ItemInstanceObj != null && (this.ItemInstanceObj.InstanceName.ObjectName == "PAD_BOTTOM" || this.ItemInstanceObj.InstanceName.ObjectName == "PAD_TOP"));
        }


        /// <summary>
        /// The value is stored with double.ToString, which uses the current culture, and is read
        /// back with double.Parse. Both must run under the same culture.
        /// </summary>
        public void SetLowerBound(double lBound)
        {
            EDMDUserProperty prop = GetPropertyByName("LOWERBOUND", this.UserProperty);
            if (prop == null)
            {
                EDMDName propName = new EDMDName("ECADSYSTEM", "LOWERBOUND");
                prop = new EDMDUserSimpleProperty10(false, false, propName, lBound.ToString());
                EDMD.Common.AddItem(ref this.UserProperty, prop, "", false);
            }
            else
            {
                prop.SetValue(lBound.ToString());
            }
        }

        public void SetUpperBound(double uBound)
        {
            EDMDUserProperty prop = GetPropertyByName("UPPERBOUND", this.UserProperty);
            if (prop == null)
            {
                EDMDName propName = new EDMDName("ECADSYSTEM", "UPPERBOUND");
                prop = new EDMDUserSimpleProperty10(false, false, propName, uBound.ToString());
                EDMD.Common.AddItem(ref this.UserProperty, prop, "", false);
            }
            else
            {
                prop.SetValue(uBound.ToString());
            }
        }

        /// <summary>
        /// A stored LOWERBOUND property takes precedence over the shape's curve set. With neither
        /// present, the result is 0.0. A stored value that cannot be parsed throws.
        /// </summary>
        public double GetLowerBound()
        {
            EDMDUserProperty prop = GetPropertyByName("LOWERBOUND", this.UserProperty);
            if (prop != null)
            {
                return double.Parse(prop.GetValue()) ;
            }
            EDMDCurveSet2d curveset = this.GetCurveSet();
            if (curveset != null)
                return curveset.GetLowerBound();
            return 0.0;
        }
        /// <summary>
        /// Follows the same precedence as GetLowerBound: the UPPERBOUND property, then the curve
        /// set, then 0.0.
        /// </summary>
        public double GetUpperBound()
        {
            EDMDUserProperty prop = GetPropertyByName("UPPERBOUND", this.UserProperty);
            if (prop != null)
            {
                return double.Parse(prop.GetValue());
            }
            EDMDCurveSet2d curveset = this.GetCurveSet();
            if (curveset != null)
                return curveset.GetUpperBound();
            return 0.0;
        }

        public void AddShapeId(string shapeId)
        {
            EDMD.Common.AddItem(ref ShapeElement, shapeId, "", false);
        }
        /// <summary>
        /// Appends a new shape named after this stratum's id and its position. For example, with
        /// two shapes already present the new one is "LAYER_1_2". ShapeElementObj is replaced, so
        /// later bound lookups read from the newest shape.
        /// </summary>
        public void AddShapeElement(EDMDDataSetBody body, EDMDBase.UnitsEnum units, cwUDTDEF.clsBaseComponent comp, bool withCurveSet)
        {
            int shapeIdx = 0;
            if (this.ShapeElement != null)
                shapeIdx = this.ShapeElement.Length;
            this.ShapeElementObj = EDMDShapeElement.Create(this.id + "_" + shapeIdx.ToString(),
                                        this.GetLowerBound(),
                                        this.GetUpperBound(),
                                        units,
                                        withCurveSet);
            // Records the component name as a net tag in the description.
            this.ShapeElementObj.Description = "NET=\"" + comp.Name + "\"";
            EDMD.Common.AddItem(ref this.ShapeElement, this.ShapeElementObj.id, "", false);

            // Registers the shape, and its curve set if one exists, in the body so that the id
            // references resolve on export.
            EDMD.Common.AddItem(ref body.ShapeElement, this.ShapeElementObj, "", false);
            if (this.ShapeElementObj.DefiningShapeCurveSetObj != null)
            {
                EDMD.Common.AddItem(ref body.CurveSet2d5, this.ShapeElementObj.DefiningShapeCurveSetObj, "", false);
            }
        }

        public EDMDCurveSet2d GetCurveSet()
        {
            if (this.ShapeElementObj != null)
            {
                return this.ShapeElementObj.DefiningShapeCurveSetObj;
            }
            return null;
        }


        /// <summary>
        /// Expects ids of the form "LAYER_n", so "LAYER_4" gives 4. A null id or any other form
        /// gives -1.
        /// </summary>
        public int GetLayerNo()
        {
            int layerNo = -1;
            if (this.id != null)
            {
                if (int.TryParse(this.id.Replace("LAYER_", ""), out layerNo))
                {
                    return layerNo;
                }
            }
            return -1;
        }

        public bool OnBottomSurface()
        {
            return (this.StratumSurfaceDesignation == StringEnum.GetStringValue(EDMDStratumSurfaceDesignationEnum.BottomSurface));
        }

        /// <summary>
        /// A stratum with no technology object is treated as dielectric. That includes a stratum
        /// read from a file before its technology has been resolved.
        /// </summary>
        public bool IsDielectric()
        {
            bool isDielectric = false;

            if (this.StratumTechnologyObj != null)
            {
                isDielectric = (this.StratumTechnologyObj.LayerPurpose == StringEnum.GetStringValue(EDMDStratumTechnology.LayerPurposeEnum.GenericLayer));
            }
            else
                isDielectric = true;

            return isDielectric;
        }

        public clsLayer ToUDTLayer(int layerNo, EDMDBase.UnitsEnum unitsIn)
        {
            clsLayer udtLayer = new clsLayer();
            if (this.IsDielectric())
            {
                udtLayer.type = clsLayer.layerType.Dielectric;
            }
            else
            {
                udtLayer.type = clsLayer.layerType.Conductor;
            }
            // The height is the span between the upper and lower bounds, converted to metric. When
            // both bounds fall back to 0.0, the height is 0.
            udtLayer.height = EDMDBase.ConvertUnits(this.GetUpperBound() - this.GetLowerBound(), unitsIn, EDMDBase.UnitsEnum.Metric);
            udtLayer.number = layerNo;
            if (string.IsNullOrEmpty(this.Name))
            {
                // Unnamed layers get a localized label followed by a 1-based number. For example,
                // layerNo 0 gives label plus " 1".
                udtLayer.name = clsLanguage.langStr(1501) + " " + (layerNo + 1).ToString();
            }
            else
            {
                udtLayer.name = this.Name;
            }
            return udtLayer;
        }


        /// <summary>
        /// Classification sub-tree: EDMDStratumSurfaceDesignationEnum
        /// </summary>
        public enum EDMDStratumSurfaceDesignationEnum
		{
			/// <summary>
			 /// Term is StringValue, concept code is idf:Primary_Side
			 /// </summary>
			[StringValue("PrimarySurface")] TopSurface, 
			/// <summary>
			 /// Term is StringValue, concept code is idf:Average_Side
			 /// </summary>
			[StringValue("AverageSurface")] MidSurface, 
			/// <summary>
			 /// Term is StringValue, concept code is idf:Secondary_Side
			 /// </summary>
			[StringValue("SecondarySurface")] BottomSurface, 
		};

        /// <summary>
        /// Classification sub-tree: EDMDStratumTypeEnum
        /// </summary>
        public enum EDMDStratumTypeEnum
        {
            /// <summary>
            /// Term is StringValue, concept code is idf:Documentation_Stratum
            /// </summary>
            [StringValue("DocumentationLayerStratum")] DocumentationLayerStratum,
            /// <summary>
            /// Term is StringValue, concept code is idf:Design_Stratum
            /// </summary>
            [StringValue("DesignLayerStratum")] DesignLayerStratum
        };


        public EDMDStratum()
            : base()
        {

        }
        /// <summary>
        /// Layer 0 is marked as the bottom surface and every other layer as the top surface. The
        /// technology and shape ids are derived from the stratum id as "TECH_" plus id and "SHAPE_"
        /// plus id.
        /// </summary>
        public static EDMDStratum CreateConductiveStratum(string id, int layerNo, int maxLayerNo, double zMin, double zMax, EDMDBase.UnitsEnum units, string name)
        {
            EDMDStratumSurfaceDesignationEnum surfaceDesignation = EDMDStratumSurfaceDesignationEnum.BottomSurface;
            if (layerNo > 0)
                surfaceDesignation = EDMDStratumSurfaceDesignationEnum.TopSurface;
            // The empty shape argument is skipped by the constructor, so the only shape reference
            // is the one added just below.
            EDMDStratum stratum = new EDMDStratum5(id, "",
                                          StringEnum.GetStringValue(EDMDStratumTypeEnum.DesignLayerStratum),
                                          StringEnum.GetStringValue(surfaceDesignation));
            stratum.StratumTechnologyObj = EDMDStratumTechnology.CreateConductive("TECH_" + id, layerNo, maxLayerNo);
            stratum.StratumTechnology = stratum.StratumTechnologyObj.id;
            stratum.ShapeElementObj = EDMDShapeElement.Create("SHAPE_" + id, zMin, zMax, units, true);
            EDMD.Common.AddItem(ref stratum.ShapeElement, stratum.ShapeElementObj.id, "", false);

            stratum.Name = name;

            return stratum;
        }

        /// <summary>
        /// Uses the same surface rule and id scheme as CreateConductiveStratum, but with dielectric
        /// technology.
        /// </summary>
        public static EDMDStratum CreateDielectricStratum(string id, int layerNo, int maxLayerNo, double zMin, double zMax, EDMDBase.UnitsEnum units, string name)
        {
            EDMDStratumSurfaceDesignationEnum surfaceDesignation = EDMDStratumSurfaceDesignationEnum.BottomSurface;
            if (layerNo > 0)
                surfaceDesignation = EDMDStratumSurfaceDesignationEnum.TopSurface;
            EDMDStratum stratum = new EDMDStratum5(id, "",
                                          StringEnum.GetStringValue(EDMDStratumTypeEnum.DesignLayerStratum),
                                          StringEnum.GetStringValue(surfaceDesignation));
            stratum.StratumTechnologyObj = EDMDStratumTechnology.CreateDielectric("TECH_" + id);
            stratum.StratumTechnology = stratum.StratumTechnologyObj.id;
            stratum.ShapeElementObj = EDMDShapeElement.Create("SHAPE_" + id, zMin, zMax, units, true);
            EDMD.Common.AddItem(ref stratum.ShapeElement, stratum.ShapeElementObj.id, "", false);
            stratum.Name = name;

            return stratum;
        }

        public EDMDStratum(string id, string shapeElement, string stratumType, string surfaceDesignation)
            : base()
        {
            this.id = id;
            if (!string.IsNullOrEmpty(shapeElement))
                EDMD.Common.AddItem(ref this.ShapeElement, shapeElement, "", false);
            this.StratumType = stratumType;
            this.StratumSurfaceDesignation = surfaceDesignation;
        }
	}

    [EDMDType("foundation", "EDMDStratum")]
    public class EDMDStratum5 : EDMDStratum
    {
        public EDMDStratum5()
            : base()
        {

        }

        public EDMDStratum5(string id, string shapeElement, string stratumType, string surfaceDesignation)
            : base(id, shapeElement, stratumType, surfaceDesignation)
        {

        }
    }

    [EDMDType("pdm", "EDMDStratum")]
    public class EDMDStratum9 : EDMDStratum5
    {
        public EDMDStratum9()
            : base()
        {

        }


    }
}
