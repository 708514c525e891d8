/*
 * Defines XML-serialized classes for layered board data: features that pass between layers (vias
 * and cutouts), layers (strata) with their technology records, 2D curve sets, composite curves,
 * polylines and an accept flag. The base classes hold all the logic, and the numbered subclasses
 * only add EDMDType attributes with a prefix such as "foundation", "pdm", "d2" or "external".
 * XmlInclude on each base lists those subclasses for the serializer. Links between records are
 * written as id strings, while fields marked XmlIgnore keep the linked objects in memory; the
 * factory methods fill both sides, for example a stratum's ShapeElement id list and its
 * ShapeElementObj. A stratum's bounds come first from its LOWERBOUND and UPPERBOUND user
 * properties and then from the linked shape element's curve set, and ToUDTLayer turns those bounds
 * into a clsLayer height.
 */
using System;
using System.Xml.Serialization;
using System.IO;
using Xceed.Zip;
using Xceed.FileSystem;
using System.Windows.Forms;
using System.Xml.Schema;
using cwUDTDEF;
using cwOPTDEF;
using cwLanguage;

namespace EDMD30
{
    /// <summary>
    /// XmlInclude makes the serializer accept the two derived classes wherever this base type is
    /// declared.
    /// </summary>
    [XmlType(AnonymousType = true, IncludeInSchema = false), XmlInclude(typeof(EDMDInterStratumFeature5)), XmlInclude(typeof(EDMDInterStratumFeature9))]
    public class EDMDInterStratumFeature : EDMDItemShape
    {
        /// <summary>
        /// Each member carries the exact text that is written out; the InterStratumFeatureType
        /// field stores that text, obtained through StringEnum.GetStringValue, not the enum value.
        /// </summary>
        public enum EDMDInterStratumFeatureTypeEnum
        {
            [StringValue("UnsupportedPassage")]
            UnsupportedPassage,
            [StringValue("StratumFeatureTemplateComponent")]
            StratumFeatureTemplateComponent,
            [StringValue("CutoutEdgeSegment")]
            CutoutEdgeSegment,
            [StringValue("PlatedCutoutEdgeSegment")]
            PlatedCutoutEdgeSegment,
            [StringValue("Cutout")]
            Cutout,
            [StringValue("PlatedInterStratumFeature")]
            PlatedInterStratumFeature,
            [StringValue("PlatedPassage")]
            PlatedPassage,
            [StringValue("PlatedCutout")]
            PlatedCutout,
            [StringValue("Via")]
            Via,
            [StringValue("PhysicalConnectivityInterruptingCutout")]
            PhysicalConnectivityInterruptingCutout,
            [StringValue("ComponentTerminationPassage")]
            ComponentTerminationPassage,
            [StringValue("FilledVia")]
            FilledVia,
            [StringValue("MechanicalComponent")]
            MechanicalComponent,
            [StringValue("CustomElectroMechanicalComponent")]
            CustomElectroMechanicalComponent,
        }

        [EDMDElement("pdm")]
        public string InterStratumFeatureType;
        /// <summary>
        /// Ids of the strata the feature spans, in the order they were added.
        /// </summary>
        [EDMDElement("pdm")]
        public string[] Stratum;

        /// <summary>
        /// Only the id copied into the inherited ShapeElement field is serialized; this object link
        /// exists only in memory.
        /// </summary>
        [XmlIgnore]
        public EDMDShapeElement ShapeElementObj;

        /// <summary>
        /// Builds a pdm-level feature that spans from stratumMin to stratumMax, typed FilledVia or
        /// Via. Both stratum ids are added without comparing them, unlike CreateFeatureFromHole.
        /// </summary>
        public static EDMDInterStratumFeature CreateViaFeature(bool isFilled, EDMDStratum stratumMin, EDMDStratum stratumMax, EDMDBase.UnitsEnum units)
        {
            EDMDInterStratumFeature9 feat = new EDMDInterStratumFeature9();
            EDMD.Common.AddItem(ref feat.Stratum, stratumMin.id);
            EDMD.Common.AddItem(ref feat.Stratum, stratumMax.id);

            if (isFilled)
                feat.InterStratumFeatureType = StringEnum.GetStringValue(EDMDInterStratumFeatureTypeEnum.FilledVia);
            else
                feat.InterStratumFeatureType = StringEnum.GetStringValue(EDMDInterStratumFeatureTypeEnum.Via);

            // The shape runs from the lower bound of the bottom stratum to the upper bound of the
            // top one. For example, with bounds 0 to 0.035 on the first stratum and 1.6 to 1.635
            // on the second, it spans 0 to 1.635.
            feat.ShapeElementObj = EDMDShapeElement.Create("VIA", stratumMin.GetLowerBound(), stratumMax.GetUpperBound(), units, true);
            // Copying the id keeps the serialized reference and the in-memory object in step.
            feat.ShapeElement = feat.ShapeElementObj.id;
            return feat;
        }
        /// <summary>
        /// Builds a feature from a hole component. Strata are attached only for a blind first
        /// extrusion whose z range is non-empty and whose lower z is not defined in millimetres; in
        /// every other case Stratum stays null.
        /// </summary>
        public static EDMDInterStratumFeature CreateFeatureFromHole(string id, string shape, clsBaseComponent udthole, EDMDDataSetBody dsbody)
        {
            EDMDInterStratumFeature9 feat = new EDMDInterStratumFeature9();
            clsExtrusion ext = null;
            EDMDStratum minStratum = null, maxStratum = null;
            feat.id = id;
            feat.ShapeElement = shape;

            if (udthole.Shape.Extrusions != null)
            {
                // Only the first extrusion is read.
                ext = udthole.Shape.Extrusions[0];
                if (ext.ExtrudeType == clsExtrusion.enmExtrudeType.emExtruType_Blind && ext.zMin != ext.zMax && ext.zMinDef != clsExtrusion.enmZdefinition.emZdefinedByMM)
                {
                    // Layer numbers are mapped to strata by the data set body. A layer with no
                    // stratum gives null, and that end is then skipped.
                    minStratum = dsbody.GetStratumFromLayerNo(ext.zMinLayer);
                    maxStratum = dsbody.GetStratumFromLayerNo(ext.zMaxLayer);
                    if (minStratum != null)
                        EDMD.Common.AddItem(ref feat.Stratum, minStratum.id);
                    // The reference check stops a second id when both layer numbers resolve to the
                    // same stratum object. For example, with zMinLayer and zMaxLayer both 2, only
                    // one id is added.
                    if (maxStratum != null && (object)maxStratum != (object)minStratum)
                        EDMD.Common.AddItem(ref feat.Stratum, maxStratum.id);
                }
            }

            // Via components become PlatedCutout, and all other hole types become Cutout.
            if (udthole.Type == clsBaseComponent.ComponentType.ctyVIA)
                feat.InterStratumFeatureType = StringEnum.GetStringValue(EDMDInterStratumFeatureTypeEnum.PlatedCutout);
            else
                feat.InterStratumFeatureType = StringEnum.GetStringValue(EDMDInterStratumFeatureTypeEnum.Cutout);

            // udthole must really be a clsHole, or this cast throws InvalidCastException.
            feat.SetSketchId(((clsHole)udthole).SWSketchId);
            return feat;
        }
        public EDMDInterStratumFeature() : base() { }
        public EDMDInterStratumFeature(string id, string shape, string featType) : base()
        {
            this.id = id;
            this.ShapeElement = shape;
            this.InterStratumFeatureType = featType;
        }

        /// <summary>
        /// An empty or null id leaves the properties unchanged. Otherwise an existing SWSketchId
        /// property is overwritten, so the feature never gets a second one, and if there is none a
        /// new property is added with the extra argument "MCAD".
        /// </summary>
        public void SetSketchId(string id)
        {
            if (string.IsNullOrEmpty(id))
                return;
            EDMDUserProperty prop = base.GetPropertyByName("SWSketchId", this.UserProperty);
            if (prop != null)
            {
                prop.SetValue(id);
                return;
            }
            this.AddProperty("SWSketchId", id, "MCAD");
        }
        /// <summary>
        /// Returns an empty string, not null, when the feature has no SWSketchId property.
        /// </summary>
        public string GetSketchId()
        {
            EDMDUserProperty prop = base.GetPropertyByName("SWSketchId", this.UserProperty);
            if (prop != null)
                return prop.GetValue();
            return "";
        }
    }
    /// <summary>
    /// Differs from the base only by its EDMDType attribute, so it is written under the
    /// "foundation" prefix.
    /// </summary>
    [EDMDType("foundation", "EDMDInterStratumFeature")]
    public class EDMDInterStratumFeature5 : EDMDInterStratumFeature
    {
        public EDMDInterStratumFeature5() : base() { }
    }
    /// <summary>
    /// Written under the "pdm" prefix. Both factory methods above create this type.
    /// </summary>
    [EDMDType("pdm", "EDMDInterStratumFeature")]
    public class EDMDInterStratumFeature9 : EDMDInterStratumFeature5
    {
        public EDMDInterStratumFeature9() : base() { }
    }
    [XmlType(AnonymousType = true, IncludeInSchema = false), XmlInclude(typeof(EDMDStratum5)), XmlInclude(typeof(EDMDStratum9))]
    public class EDMDStratum : EDMDExtensibleObject
    {
        public enum EDMDStratumTypeEnum
        {
            [StringValue("DocumentationLayerStratum")]
            DocumentationLayerStratum,
            [StringValue("DesignLayerStratum")]
            DesignLayerStratum
        }
        /// <summary>
        /// Member names and written text differ: TopSurface writes "PrimarySurface", MidSurface
        /// "AverageSurface" and BottomSurface "SecondarySurface". OnBottomSurface compares against
        /// the written text.
        /// </summary>
        public enum EDMDStratumSurfaceDesignationEnum
        {
            [StringValue("PrimarySurface")]
            TopSurface,
            [StringValue("AverageSurface")]
            MidSurface,
            [StringValue("SecondarySurface")]
            BottomSurface
        }

        /// <summary>
        /// Ids of every shape element added to this stratum. ShapeElementObj holds only the most
        /// recently created one.
        /// </summary>
        [EDMDElement("pdm")]
        public string[] ShapeElement;
        [EDMDElement("pdm")]
        public string StratumType;
        [EDMDElement("pdm")]
        public string StratumSurfaceDesignation;
        [EDMDElement("pdm")]
        public string StratumTechnology;

        [XmlIgnore]
        public EDMDStratumTechnology StratumTechnologyObj;
        [XmlIgnore]
        public EDMDShapeElement ShapeElementObj;
        [XmlIgnore]
        public EDMDItemInstance ItemInstanceObj;

        /// <summary>
        /// Finds the item whose shape id equals this stratum's id and keeps the first instance
        /// returned for that item's id. When no item matches, ItemInstanceObj keeps whatever value
        /// it had before.
        /// </summary>
        public void GetItemInstanceObj(EDMDItem[] items)
        {
            EDMDItem item = this.GetItemByShapeId(this.id, items);
            if (item == null) return;
            this.ItemInstanceObj = this.GetItemInstancesByItemName(item.id, items)[0];
        }
        /// <summary>
        /// Returns true only when the linked instance is named ETCH_BOTTOM or ETCH_TOP. It returns
        /// false until GetItemInstanceObj has set a link.
        /// </summary>
        public bool IsTraceLayer(Namespaces.EDMDSchemaVersion version = Namespaces.EDMDSchemaVersion.v20)
        {
            if (ItemInstanceObj == null) return false;
            if (ItemInstanceObj.InstanceName.ObjectName == "ETCH_BOTTOM" || ItemInstanceObj.InstanceName.ObjectName == "ETCH_TOP")
                return true;
            return false;
        }
        /// <summary>
        /// Same test as IsTraceLayer, for the instance names PAD_BOTTOM and PAD_TOP.
        /// </summary>
        public bool IsPadsLayer(Namespaces.EDMDSchemaVersion version = Namespaces.EDMDSchemaVersion.v20)
        {
            if (ItemInstanceObj == null)
                return false;
            if (ItemInstanceObj.InstanceName.ObjectName == "PAD_BOTTOM" || ItemInstanceObj.InstanceName.ObjectName == "PAD_TOP")
                return true;
            return false;
        }
        /// <summary>
        /// Stores the bound as text using the current culture's ToString. Calling it again
        /// overwrites the same ECADSYSTEM/LOWERBOUND property instead of adding a second one.
        /// </summary>
        public void SetLowerBound(double lBound)
        {
            EDMDUserProperty prop = base.GetPropertyByName("LOWERBOUND", this.UserProperty);
            if (prop ==null )
            {
                prop = new EDMDUserSimpleProperty10(false, false, new EDMDName("ECADSYSTEM", "LOWERBOUND"), lBound.ToString());
                EDMD.Common.AddItem(ref this.UserProperty, prop);
            }
            else
            {
                prop.SetValue(lBound.ToString());
            }
        }
        /// <summary>
        /// Mirror of SetLowerBound, for the ECADSYSTEM/UPPERBOUND property.
        /// </summary>
        public void SetUpperBound(double uBound)
        {
            EDMDUserProperty prop = base.GetPropertyByName("UPPERBOUND", this.UserProperty);
            if (prop == null)
            {
                prop = new EDMDUserSimpleProperty10(false, false, new EDMDName("ECADSYSTEM", "UPPERBOUND"), uBound.ToString());
                EDMD.Common.AddItem(ref this.UserProperty, prop);
            }
            else
            {
                prop.SetValue(uBound.ToString());
            }
        }
        /// <summary>
        /// The property wins over the curve set. double.Parse uses the current culture, so a value
        /// written under a different decimal separator can fail to parse or parse wrongly. With
        /// neither a property nor a curve set, the result is 0.
        /// </summary>
        public double GetLowerBound()
        {
            EDMDUserProperty prop = base.GetPropertyByName("LOWERBOUND", this.UserProperty);
            if (prop != null)
                return double.Parse(prop.GetValue());
            else
            {
                EDMDCurveSet2d curve = GetCurveSet();
                if (curve != null)
                    return curve.GetLowerBound();
            }
            return 0;
        }
        /// <summary>
        /// Same lookup order as GetLowerBound: UPPERBOUND property, then the curve set, then 0.
        /// </summary>
        public double GetUpperBound()
        {
            EDMDUserProperty prop = base.GetPropertyByName("UPPERBOUND", this.UserProperty);
            if (prop != null)
                return double.Parse(prop.GetValue());
            else
            {
                EDMDCurveSet2d curve = GetCurveSet();
                if (curve != null)
                    return curve.GetUpperBound();
            }
            return 0;
        }
        public void AddShapeId(string shapeId)
        {
            EDMD.Common.AddItem(ref this.ShapeElement, shapeId);
        }
        /// <summary>
        /// Creates another shape element named after the stratum id and the number of shape ids
        /// already held. For example, "LAYER_3" with two entries gives "LAYER_3_2". The bounds are
        /// read before ShapeElementObj is replaced, so when no bound properties exist, the previous
        /// shape's curve set supplies them.
        /// </summary>
        public void AddShapeElement(EDMDDataSetBody body, EDMDBase.UnitsEnum units, clsBaseComponent comp, bool withCurveSet)
        {
            int length = 0;
            if (this.ShapeElement != null)
                length = this.ShapeElement.Length;
            this.ShapeElementObj = EDMDShapeElement.Create(this.id + "_" + length.ToString(), this.GetLowerBound(), this.GetUpperBound(), units, withCurveSet);
            // The component name is kept in the description as NET="name".
            this.ShapeElementObj.Description = "NET=\"" + comp.Name + "\"";
            EDMD.Common.AddItem(ref this.ShapeElement, this.ShapeElementObj.id);
            // The element and its curve set are also registered on the body, so the body's lists
            // and this stratum's id list stay consistent.
            EDMD.Common.AddItem(ref body.ShapeElement, this.ShapeElementObj);
            if (this.ShapeElementObj.DefiningShapeCurveSetObj != null)
            {
                EDMD.Common.AddItem(ref body.CurveSet2d5, this.ShapeElementObj.DefiningShapeCurveSetObj);
            }
        }
        public EDMDCurveSet2d GetCurveSet()
        {
            if (this.ShapeElementObj != null)
                return this.ShapeElementObj.DefiningShapeCurveSetObj;
            return null;
        }
        /// <summary>
        /// Strips every "LAYER_" from the id and parses what remains. For example, "LAYER_4" gives
        /// 4, while "TOP" or an empty id gives -1.
        /// </summary>
        public int GetLayerNo()
        {
            int val = -1;
            if (string.IsNullOrEmpty(this.id))
                return -1;
            if (int.TryParse(this.id.Replace("LAYER_",""), out val))
                return val;
            return -1;
        }
        public bool OnBottomSurface()
        {
            return (this.StratumSurfaceDesignation == StringEnum.GetStringValue(EDMDStratumSurfaceDesignationEnum.BottomSurface));
        }
        /// <summary>
        /// A stratum with no technology object counts as dielectric. CreateDielectric sets the
        /// GenericLayer purpose, which passes this test, and CreateConductive sets OtherSignal,
        /// which does not.
        /// </summary>
        public bool IsDielectric()
        {
            bool ret = false;
            if(StratumTechnologyObj != null)
                ret = (this.StratumTechnologyObj.LayerPurpose == StringEnum.GetStringValue(EDMDStratumTechnology.LayerPurposeEnum.GenericLayer));
            else
                ret = true;
            return ret;
        }
        /// <summary>
        /// Height is the upper bound minus the lower bound, converted from unitsIn to metric. For
        /// example, bounds 0.035 and 1.635 give a height of 1.6 before conversion. An unnamed
        /// stratum gets a localized word plus the 1-based layer number, so layer 0 ends in " 1".
        /// </summary>
        public clsLayer ToUDTLayer(int layerNo, EDMDBase.UnitsEnum unitsIn)
        {
            clsLayer layer = new clsLayer();
            if (IsDielectric())
                layer.type = clsLayer.layerType.ltDIELECTRIC;
            else
                layer.type = clsLayer.layerType.ltCONDUCTIVE;
            layer.height = EDMDBase.ConvertUnits(this.GetUpperBound() - this.GetLowerBound(), unitsIn, EDMDBase.UnitsEnum.Metric);
            layer.number = layerNo;
            if (string.IsNullOrEmpty(this.Name))
                layer.name = clsLanguage.langStr(1501) + " " + (layerNo + 1).ToString();
            else
                layer.name = this.Name;
            return layer;
        }
        public EDMDStratum()
        {
        }
        /// <summary>
        /// Layer 0 gets BottomSurface, and any layer above 0 gets TopSurface, inner layers
        /// included. The shape id passed to the constructor is empty, so the only id in
        /// ShapeElement is the one added from the SHAPE_ element; the technology id is TECH_ plus
        /// the stratum id.
        /// </summary>
        public static EDMDStratum CreateConductiveStratum(string id, int layerNo,int maxLayerNo, double zMin, double zMax, EDMDBase.UnitsEnum units, string name)
        {
            EDMDStratumSurfaceDesignationEnum val = EDMDStratumSurfaceDesignationEnum.BottomSurface;
            if (layerNo > 0)
                val = EDMDStratumSurfaceDesignationEnum.TopSurface;

            EDMDStratum stratum = new EDMDStratum5(id, "", StringEnum.GetStringValue(EDMDStratumTypeEnum.DesignLayerStratum), StringEnum.GetStringValue(val));
            stratum.StratumTechnologyObj = EDMDStratumTechnology.CreateConductive("TECH_" + id, layerNo, maxLayerNo);
            stratum.StratumTechnology = stratum.StratumTechnologyObj.id;
            stratum.ShapeElementObj = EDMDShapeElement.Create("SHAPE_" + id, zMin, zMax, units, true);
            EDMD.Common.AddItem(ref stratum.ShapeElement, stratum.ShapeElementObj.id);
            stratum.Name = name;
            return stratum;
        }
        /// <summary>
        /// Same as CreateConductiveStratum, except that the technology is dielectric and so ignores
        /// the layer position.
        /// </summary>
        public static EDMDStratum CreateDielectricStratum(string id, int layerNo, int maxLayerNo, double zMin, double zMax, EDMDBase.UnitsEnum units, string name)
        {
            EDMDStratumSurfaceDesignationEnum val = EDMDStratumSurfaceDesignationEnum.BottomSurface;
            if (layerNo > 0)
                val = EDMDStratumSurfaceDesignationEnum.TopSurface;

            EDMDStratum stratum = new EDMDStratum5(id, "", StringEnum.GetStringValue(EDMDStratumTypeEnum.DesignLayerStratum), StringEnum.GetStringValue(val));
            stratum.StratumTechnologyObj = EDMDStratumTechnology.CreateDielectric("TECH_" + id);
            stratum.StratumTechnology = stratum.StratumTechnologyObj.id;
            stratum.ShapeElementObj = EDMDShapeElement.Create("SHAPE_" + id, zMin, zMax, units, true);
            EDMD.Common.AddItem(ref stratum.ShapeElement, stratum.ShapeElementObj.id);
            stratum.Name = name;
            return stratum;
        }
        /// <summary>
        /// An empty or null shapeElement leaves ShapeElement null instead of adding an empty id.
        /// </summary>
        public EDMDStratum(string id, string shapeElement, string stratumType, string surfaceDesignation)
        {
            this.id = id;
            if(!string.IsNullOrEmpty(shapeElement)) 
                EDMD.Common.AddItem(ref this.ShapeElement, shapeElement);
            this.StratumType = stratumType;
            this.StratumSurfaceDesignation = surfaceDesignation;
        }
    }
    [EDMDType("foundation", "EDMDStratum")]
    public class EDMDStratum5 : EDMDStratum
    {
        public EDMDStratum5() : base() { }
        public EDMDStratum5(string id, string shapeElement, string stratumType, string surfaceDesignation) : base(id,shapeElement,stratumType,surfaceDesignation) { }
    }
    [EDMDType("pdm", "EDMDStratum")]
    public class EDMDStratum9 : EDMDStratum5
    {
        public EDMDStratum9() : base() { }
        public EDMDStratum9(string id, string shapeElement, string stratumType, string surfaceDesignation) : base(id, shapeElement, stratumType, surfaceDesignation) { }
    }
    /// <summary>
    /// Describes one stratum's technology. Its strings are filled from the enums below by the two
    /// factory methods.
    /// </summary>
    [EDMDType("pdm", "EDMDStratumTechnology")]
    public class EDMDStratumTechnology : EDMDExtensibleObject
    {
        public enum LayerPositionTypeEnum 
        { 
            [StringValue("Primary")]
            Primary,    
            [StringValue("Secondary")]
            Secondary,
            [StringValue("All")]
            All,
            [StringValue("External")]
            External,
            [StringValue("Internal")]
            Internal,
        }
        public enum LayerPurposeEnum
        {
            [StringValue("SolderMask")]
            SolderMask,
            [StringValue("SolderPaste")]
            SolderPaste,
            [StringValue("SilkScreen")]
            SilkScreen,
            [StringValue("GenericLayer")]
            GenericLayer,
            [StringValue("Glue")]
            Glue,
            [StringValue("GlueMask")]
            GlueMask,
            [StringValue("PasteMask")]
            PasteMask,
            [StringValue("OtherSignal")]
            OtherSignal,
            [StringValue("LandsOnly")]
            LandsOnly,
            [StringValue("PowerOrGround")]
            PowerOrGround,
            [StringValue("EmbeddedPassiveCapacitorDielectric")]
            EmbeddedPassiveCapacitorDielectric,
            [StringValue("EmbeddedPassiveResistor")]
            EmbeddedPassiveResistor
        }
        public enum TechnologyTypeEnum 
        {
            [StringValue("Design")]
            Design,
            [StringValue("Documentation")]
            Documentation
        }
        
        [EDMDElement("pdm")]
        public string TechnologyType;
        [EDMDElement("pdm")]
        public string LayerPurpose;
        [EDMDElement("pdm")]
        public string LayerPositionType;

        public EDMDStratumTechnology() : base() { }
        /// <summary>
        /// Every dielectric technology is marked Internal with the GenericLayer purpose, whatever
        /// its layer.
        /// </summary>
        public static EDMDStratumTechnology CreateDielectric(string id)
        {
            return new EDMDStratumTechnology()
            {
                id = id,
                TechnologyType = StringEnum.GetStringValue(TechnologyTypeEnum.Design),
                LayerPositionType = StringEnum.GetStringValue(LayerPositionTypeEnum.Internal),
                LayerPurpose = StringEnum.GetStringValue(LayerPurposeEnum.GenericLayer)
            };
        }
        /// <summary>
        /// Layer 0 is tested first and becomes Secondary, so a single layer 0 is Secondary too.
        /// Otherwise layer maxLayerNo is Primary and any other layer Internal.
        /// </summary>
        public static EDMDStratumTechnology CreateConductive(string id, int layerNo, int maxLayerNo)
        {
            EDMDStratumTechnology ret = new EDMDStratumTechnology();
            ret.id = id;
            ret.TechnologyType = StringEnum.GetStringValue(TechnologyTypeEnum.Design);
            if (layerNo == 0)
                ret.LayerPositionType = StringEnum.GetStringValue(LayerPositionTypeEnum.Secondary);
            else if (layerNo == maxLayerNo)
                ret.LayerPositionType = StringEnum.GetStringValue(LayerPositionTypeEnum.Primary);
            else
                ret.LayerPositionType = StringEnum.GetStringValue(LayerPositionTypeEnum.Internal);

            // Every conductive layer gets OtherSignal, whatever its position.
            ret.LayerPurpose = StringEnum.GetStringValue(LayerPurposeEnum.OtherSignal);

            return ret;
        }
    }
    /// <summary>
    /// A curve set has z bounds and a list of ids of its geometric elements, which may be composite
    /// curves or individual curves.
    /// </summary>
    [XmlType(AnonymousType = true, IncludeInSchema = false), XmlInclude(typeof(EDMDCurveSet2d4)), XmlInclude(typeof(EDMDCurveSet2d5)), XmlInclude(typeof(EDMDCurveSet2d6))]
    public class EDMDCurveSet2d : EDMDExtensibleObject
    {
        [EDMDElement("pdm")]
        public string ShapeDescriptionType;
        [EDMDElement("d2")]
        public EDMDLengthProperty LowerBound;
        [EDMDElement("d2")]
        public EDMDLengthProperty UpperBound;
        [EDMDElement("d2")]
        public string[] DetailedGeometricModelElement;

        public EDMDCurveSet2d() : base() { }
        /// <summary>
        /// TryParse leaves val at 0 when the text does not parse, so a missing or unreadable bound
        /// both give 0.
        /// </summary>
        public double GetLowerBound()
        {
            double val = 0;
            if (this.LowerBound != null)
                double.TryParse(this.LowerBound.Value, out val);
            return val;
        }
        public double GetUpperBound()
        {
            double val = 0;
            if (this.UpperBound != null)
                double.TryParse(this.UpperBound.Value, out val);
            return val;
        }
        /// <summary>
        /// Appends the ids in order; a null array adds nothing.
        /// </summary>
        public void AddCompositeCurves(string[] curves)
        {
            if (curves != null)
            {
                foreach (string curve in curves)
                {
                    EDMD.Common.AddItem(ref this.DetailedGeometricModelElement, curve);
                }
            }
        }
        /// <summary>
        /// With useCompositeCurves the composite ids are added; otherwise their member curve ids
        /// are flattened in. For example, composites holding ["A","B"] and ["C"] add A, B, C.
        /// </summary>
        public void AddCompositeCurves(EDMDCompositeCurve[] curves, bool useCompositeCurves)
        {
            if (curves != null)
            {
                foreach (EDMDCompositeCurve curve in curves)
                {
                    if (useCompositeCurves)
                        EDMD.Common.AddItem(ref this.DetailedGeometricModelElement, curve.id);
                    else if (curve.Curve != null)
                    {
                        foreach (string cur in curve.Curve)
                            EDMD.Common.AddItem(ref this.DetailedGeometricModelElement, cur);
                    }
                }
            }
        }
    }
    [XmlType(AnonymousType = true, IncludeInSchema = false), XmlInclude(typeof(EDMDCompositeCurve5)), XmlInclude(typeof(EDMDCompositeCurve6))]
    public class EDMDCompositeCurve : EDMDExtensibleObject
    {
        [EDMDElement("d2")]
        public string[] Curve;

        /// <summary>
        /// Cache filled by GetPoints; it is never reset inside this class.
        /// </summary>
        [XmlIgnore]
        private EDMDCartesianPoint[] points;
        [XmlIgnore]
        public EDMDPolyLine polyLineObj;
        [XmlIgnore]
        public EDMDCircleCenter circleCentreObj;
        [XmlIgnore]
        public EDMDAngleProperty angleObj;

        /// <summary>
        /// True only when all three links are set. A curve built by one of the single-object
        /// constructors or resolved by GetCurveObject has just one link, so for such a curve this
        /// stays false.
        /// </summary>
        public bool HasCurveObject()
        {
            return this.angleObj != null && this.circleCentreObj != null && this.polyLineObj != null;
        }
        /// <summary>
        /// A non-exact match is a case-insensitive substring test. For example, "arc" matches
        /// "ARC_12", while an exact match needs equal strings.
        /// </summary>
        public bool ContainsId(string id, bool exact)
        {
            if (this.Curve != null)
            {
                foreach  (string curve in this.Curve)
                {
                    if (!exact)
                    {
                        if (curve.ToUpper().Contains(id.ToUpper()))
                            return true;
                    }
                    else
                    {
                        if (curve == id)
                            return true;
                    }
                }
            }
            return false;
        }
        /// <summary>
        /// Only Curve[0] is matched. Polylines are searched first, then arcs, then circle centres,
        /// and the search stops at the first hit, so later lists are not searched after a match.
        /// </summary>
        public void GetCurveObject(EDMDPolyLine[] pLines, EDMDAngleProperty[] arcs, EDMDCircleCenter[] cCenters)
        {
            if (!HasCurveObject())
            {
                if (pLines != null)
                {
                    foreach (EDMDPolyLine pl in pLines)
                    {
                        if (pl.id == this.Curve[0])
                        {
                            this.polyLineObj = pl;
                            return;
                        }
                    }
                }
                if (arcs != null)
                {
                    foreach (EDMDAngleProperty arc in arcs)
                    {
                        if (arc.id == this.Curve[0])
                        {
                            this.angleObj = arc;
                            return;
                        }
                    }
                }
                if (cCenters != null)
                {
                    foreach (EDMDCircleCenter cc in cCenters)
                    {
                        if (cc.id == this.Curve[0])
                        {
                            this.circleCentreObj = cc;
                            return;
                        }
                    }
                }
            }
            return;
        }
        /// <summary>
        /// After the first call that yields points, the cached array is returned and allPoints is
        /// ignored. Polyline points come first in their order, then the arc's start and end, then
        /// the circle centre. With no link set, the result is null and the next call tries again.
        /// </summary>
        public EDMDCartesianPoint[] GetPoints(EDMDCartesianPoint[] allPoints)
        {
            if (this.points != null)
                return this.points;

            if (this.polyLineObj != null && this.polyLineObj.Point != null)
            {
                foreach(string id in this.polyLineObj.Point)
                    EDMD.Common.AddItem(ref this.points, EDMDDataSetBody.GetPointById(id, allPoints));
            }
            if (this.angleObj != null)
            {
                    EDMD.Common.AddItem(ref this.points, EDMDDataSetBody.GetPointById(this.angleObj.StartPoint, allPoints));
                    EDMD.Common.AddItem(ref this.points, EDMDDataSetBody.GetPointById(this.angleObj.EndPoint, allPoints));
            }
            if (this.circleCentreObj != null)
                    EDMD.Common.AddItem(ref this.points, EDMDDataSetBody.GetPointById(this.circleCentreObj.Center, allPoints));
           
            return this.points;
        }
        /// <summary>
        /// The curve list gets the polyline's id; the composite's own id is not set here.
        /// </summary>
        public EDMDCompositeCurve(EDMDPolyLine pl)
        {
            EDMD.Common.AddItem(ref this.Curve, pl.id);
            this.polyLineObj = pl;
        }
        public EDMDCompositeCurve(EDMDCircleCenter cc)
        {
            EDMD.Common.AddItem(ref this.Curve, cc.id);
            this.circleCentreObj = cc;
        }
        public EDMDCompositeCurve(EDMDAngleProperty a)
        {
            EDMD.Common.AddItem(ref this.Curve, a.id);
            this.angleObj = a;
        }
        public EDMDCompositeCurve() : base() { }
        /// <summary>
        /// An empty name leaves Name unset.
        /// </summary>
        public EDMDCompositeCurve(string id, string curve, string name)
            : base()
        {
            this.id = id;
            EDMD.Common.AddItem(ref this.Curve, curve);
            if (name != "")
                this.Name = name;
        }
    }
    [EDMDType("foundation", "EDMDCompositeCurve")]
    public class EDMDCompositeCurve5 : EDMDCompositeCurve
    {
        public EDMDCompositeCurve5() : base() { }
    }
    [EDMDType("d2", "EDMDCompositeCurve")]
    public class EDMDCompositeCurve6 : EDMDCompositeCurve5
    {
        public EDMDCompositeCurve6() : base() { }
    }
    /// <summary>
    /// Written under the "external" prefix. Both constructors convert the bounds to length
    /// properties in the given units.
    /// </summary>
    [EDMDType("external", "EDMDCurveSet2d")]
    public class EDMDCurveSet2d4 : EDMDCurveSet2d
    {
        public EDMDCurveSet2d4() : base()
        {
        }
        public EDMDCurveSet2d4(string id, string shapeDescriptionType, double lowerBound, double upperBound, EDMDBase.UnitsEnum units, string[] elements)
            : base()
        {
            this.id = id;
            this.ShapeDescriptionType = shapeDescriptionType;
            this.LowerBound = new EDMDLengthProperty(lowerBound, units);
            this.UpperBound = new EDMDLengthProperty(upperBound, units);
            // The caller's array is stored itself, so later changes to it show up in this set.
            this.DetailedGeometricModelElement = elements;
        }
        /// <summary>
        /// Fills the element ids the same way as AddCompositeCurves(curves, useCompositeCurves).
        /// </summary>
        public EDMDCurveSet2d4(string id, string shapeDescriptionType, double lowerBound, double upperBound, EDMDBase.UnitsEnum units, EDMDCompositeCurve[] elements, bool useCompositeCurves)
            : base()
        {
            this.id = id;
            this.ShapeDescriptionType = shapeDescriptionType;
            this.LowerBound = new EDMDLengthProperty(lowerBound, units);
            this.UpperBound = new EDMDLengthProperty(upperBound, units);

            if (elements != null)
            {
                foreach (EDMDCompositeCurve compositeCurve in elements)
                {
                    if (useCompositeCurves)
                        EDMD.Common.AddItem(ref this.DetailedGeometricModelElement, compositeCurve.id);
                    else if (compositeCurve.Curve != null)
                    {
                        foreach (string cur in compositeCurve.Curve)
                            EDMD.Common.AddItem(ref this.DetailedGeometricModelElement, cur);
                    }
                }
            }
        }
    }
    [EDMDType("foundation", "EDMDCurveSet2d")]
    public class EDMDCurveSet2d5 : EDMDCurveSet2d4
    {
        public EDMDCurveSet2d5() : base() { }
        public EDMDCurveSet2d5(string id, string shapeDescriptionType, double lowerBound, double upperBound, EDMDBase.UnitsEnum units, string[] elements) 
            : base(id,shapeDescriptionType,lowerBound,upperBound,units,elements) { }
        public EDMDCurveSet2d5(string id, string shapeDescriptionType, double lowerBound, double upperBound, EDMDBase.UnitsEnum units, EDMDCompositeCurve[] elements, bool useCompositeCurves)
            : base(id, shapeDescriptionType, lowerBound, upperBound, units, elements,useCompositeCurves) { }
    }
    [EDMDType("d2", "EDMDCurveSet2d")]
    public class EDMDCurveSet2d6 : EDMDCurveSet2d5
    {
        public EDMDCurveSet2d6(string id, string shapeDescriptionType, double lowerBound, double upperBound, EDMDBase.UnitsEnum units, string[] elements) 
            : base(id,shapeDescriptionType,lowerBound,upperBound, units, elements) { }
        public EDMDCurveSet2d6(string id, string shapeDescriptionType, double lowerBound, double upperBound, EDMDBase.UnitsEnum units, EDMDCompositeCurve[] elements, bool useCompositeCurves)
            : base(id, shapeDescriptionType, lowerBound, upperBound, units, elements, useCompositeCurves) { }
        public EDMDCurveSet2d6() : base() { }
    }
    /// <summary>
    /// Point holds point ids, not coordinates; they are resolved through
    /// EDMDDataSetBody.GetPointById when a composite curve collects its points.
    /// </summary>
    [XmlType(AnonymousType = true, IncludeInSchema = false), XmlInclude(typeof(EDMDPolyLine5)), XmlInclude(typeof(EDMDPolyLine6))]
    public class EDMDPolyLine : EDMDExtensibleObject
    {
        [EDMDElement("d2")]
        public string[] Point;
        [EDMDElement("d2")]
        public EDMDLengthProperty Thickness;

        public void AddPoint(string point)
        {
            EDMD.Common.AddItem(ref this.Point, point);
        }
        public void SetThickness(double thickness, EDMDBase.UnitsEnum units)
        {
            this.Thickness = new EDMDLengthProperty(thickness, units);
        }
        /// <summary>
        /// Returns 0 when no thickness is set or its text does not parse.
        /// </summary>
        public double GetThickness()
        {
            double val = 0;
            if (Thickness != null)
                double.TryParse(Thickness.Value, out val);
            return val;
        }

        public EDMDPolyLine() : base() { }
    }
    [EDMDType("foundation", "EDMDPolyLine")]
    public class EDMDPolyLine5 : EDMDPolyLine
    {
        public EDMDPolyLine5() : base() { }
    }
    [EDMDType("d2", "EDMDPolyLine")]
    public class EDMDPolyLine6 : EDMDPolyLine5
    {
        public EDMDPolyLine6() : base() { }
    }
    [EDMDType("pdm", "EDMDAccept")]
    public class EDMDAccept : EDMDBase
    {
        [EDMDElement("prop")]
        public string Value;

        public EDMDAccept() : base() { }
        /// <summary>
        /// bool.ToString writes "True" or "False".
        /// </summary>
        public EDMDAccept(bool accept) : base()
        {
            this.Value = accept.ToString();
        }
    }
}
