/*
 * Defines the objects of an XML design-exchange model for a layer stack: strata (layers) and their
 * technology records, features that cross strata such as vias and holes, 2D curve sets, composite
 * curves and polylines. Each base class lists its numbered subclasses with XmlInclude, and each
 * subclass carries an EDMDType attribute giving a namespace prefix and element name. The factory
 * methods always build a numbered subclass. Objects refer to each other through id strings, which
 * are serialized, while XmlIgnore fields hold the resolved objects used in memory. Strata keep
 * their z-bounds as user properties and fall back to the bounds of their shape's curve set.
 */
using System;
using System.Linq;
using System.Xml.Serialization;
using cwUDTDEF;
using cwLanguage;
using System.IO;
using System.Globalization;

namespace EDMD3X
{
    /// <summary>
    /// A feature that crosses one or more strata. It is serialized as a type string plus the ids of
    /// the strata it touches. The shape element is kept as an id in the inherited ShapeElement and,
    /// when built here, also as an object in ShapeElementObj.
    /// </summary>
    [XmlInclude(typeof(EDMDInterStratumFeature5))]
    [XmlInclude(typeof(EDMDInterStratumFeature9))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDInterStratumFeature : EDMDItemShape
    {
        [EDMDElement("pdm")]
        public String InterStratumFeatureType;
        /// <summary>
        /// Ids of the strata the feature spans. CreateViaFeature appends two ids (min, then max);
        /// CreateFeatureFromHole appends zero, one or two.
        /// </summary>
        [EDMDElement("pdm")]
        public String[] Stratum;

        /// <summary>
        /// Not serialized; only CreateViaFeature fills it, so features read from XML or made by the
        /// other creators have it null.
        /// </summary>
        [XmlIgnore]
        public EDMDShapeElement ShapeElementObj;

        /// <summary>
        /// Builds a pdm-level via spanning from stratumMin to stratumMax. Both stratum ids are
        /// appended in that order, the type is FilledVia or Via according to isFilled, and a shape
        /// element is created whose z-range covers both strata. The feature's own id is not set
        /// here.
        /// </summary>
        public static EDMDInterStratumFeature CreateViaFeature(bool isFilled, EDMDStratum stratumMin,
            EDMDStratum stratumMax, EDMDBase.UnitsEnum units)
        {
            EDMDInterStratumFeature9 feature = new EDMDInterStratumFeature9();
            EDMD.Common.AddItem<String>(ref feature.Stratum, stratumMin.id);
            EDMD.Common.AddItem<String>(ref feature.Stratum, stratumMax.id);

            if (isFilled)
            {
                feature.InterStratumFeatureType = StringEnum.GetStringValue(EDMDInterStratumFeatureTypeEnum.FilledVia);
            }
            else
            {
                feature.InterStratumFeatureType = StringEnum.GetStringValue(EDMDInterStratumFeatureTypeEnum.Via);
            }
            // The z-range runs from the bottom of stratumMin to the top of stratumMax, each read
            // through the stratum's property-first bound lookup. Example: min stratum 0..0.035 and
            // max stratum 1.565..1.6 give a shape from 0 to 1.6.
            feature.ShapeElementObj = EDMDShapeElement.Create("VIA", stratumMin.GetLowerBound(), stratumMax.GetUpperBound(),
                units, true);
            // Only the id goes into the serialized reference; the object stays in ShapeElementObj
            // for the caller to place in a body.
            feature.ShapeElement = feature.ShapeElementObj.id;

            // The runtime type stays EDMDInterStratumFeature9, so the serializer still writes it
            // under the pdm prefix.
            return (EDMDInterStratumFeature)feature;
        }

        /// <summary>
        /// Builds a feature for a hole component, using the caller's id and shape element id.
        /// Strata are attached only when the hole's first extrusion has a real z-extent tied to
        /// layers. The cast at the end requires udthole to be a clsHole, otherwise it throws
        /// InvalidCastException.
        /// </summary>
        public static EDMDInterStratumFeature CreateFeatureFromHole(String id, String shape, clsBaseComponent udthole, EDMDDataSetBody dsbody)
        {
            EDMDInterStratumFeature9 feature = new EDMDInterStratumFeature9();
            clsExtrusion e = null;
            EDMDStratum stratumMin = null;
            EDMDStratum stratumMax = null;
            feature.id = id;
            feature.ShapeElement = shape;
            if (udthole.Shape.Extrusions != null)
            {
                // Only the first extrusion is looked at; any others do not affect the strata.
                e = udthole.Shape.Extrusions[0];
                // Strata are linked only for an extruded shape with nonzero height whose lower z
                // is not automatic. Example: Extruded, zMin 0, zMax 1.6, zMinDef not Auto, layers
                // 0 and 3 gives the ids of the strata for layer 0 and layer 3.
                if (e.ExtrudeType == clsExtrusion.enmExtrudeType.Extruded && e.zMin != e.zMax
                    && e.zMinDef != clsExtrusion.enmZdefinition.Auto)
                {
                    // A layer number with no matching stratum yields null, and that end is then
                    // skipped.
                    stratumMin = dsbody.GetStratumFromLayerNo(e.zMinLayer);
                    stratumMax = dsbody.GetStratumFromLayerNo(e.zMaxLayer);
                    if (stratumMin != null)EDMD.Common.AddItem<String>(ref feature.Stratum, stratumMin.id);
                    // Reference comparison: when both layer numbers resolve to the same stratum
                    // object, its id is added only once.
                    if (stratumMax != null && stratumMax != stratumMin) 
                        EDMD.Common.AddItem<String>(ref feature.Stratum, stratumMax.id);
                }
            }

            // A component of Via or plated through hole type becomes a plated cutout; every other
            // component becomes a plain cutout.
            if (udthole.Type == clsBaseComponent.ComponentType.Via || udthole.Type == clsBaseComponent.ComponentType.PlatedThroughHole)
            {
                feature.InterStratumFeatureType = StringEnum.GetStringValue(EDMDInterStratumFeatureTypeEnum.PlatedCutout);
            } else {
                feature.InterStratumFeatureType = StringEnum.GetStringValue(EDMDInterStratumFeatureTypeEnum.Cutout);
            }

            // A null or empty sketch id adds no property.
            feature.SetSketchId(((clsHole)udthole).SWSketchId);
            return (EDMDInterStratumFeature)feature;
        }

        /// <summary>
        /// Parameterless constructor needed by XmlSerializer to rebuild objects when reading.
        /// </summary>
        public EDMDInterStratumFeature()
        {
        }

        /// <summary>
        /// Sets only id, shape id and type; Stratum stays null until ids are appended.
        /// </summary>
        public EDMDInterStratumFeature(String id, String shape, String featType)
        {
            this.id = id;
            this.ShapeElement = shape;
            this.InterStratumFeatureType = featType;
        }

        /// <summary>
        /// Keeps at most one SWSketchId property. An existing one is overwritten, otherwise a new
        /// one is added under the MCADSYSTEM system name. Null or empty input returns early, so a
        /// stored id cannot be cleared through this method.
        /// </summary>
        public void SetSketchId(String id)
        {
            if (String.IsNullOrEmpty(id)) return;
            EDMDUserProperty p = GetPropertyByName("SWSketchId",UserProperty);
            if (p != null){p.SetValue(id); return;}
            AddProperty("SWSketchId", id, "MCADSYSTEM");
        }

        /// <summary>
        /// Returns an empty string, not null, when no SWSketchId property exists.
        /// </summary>
        public String GetSketchId()
        {
            EDMDUserProperty p = GetPropertyByName("SWSketchId", UserProperty);
            if (p != null) return p.GetValue();
            return "";
        }

        /// <summary>
        /// Each member's StringValue is the exact text written to InterStratumFeatureType through
        /// StringEnum.GetStringValue. Only Via, FilledVia, Cutout and PlatedCutout are assigned by
        /// the code here.
        /// </summary>
        public enum EDMDInterStratumFeatureTypeEnum
        {
            [StringValue("UnsupportedPassage")] UnsupportedPassage,
            [StringValue("StratumFeatureTemplateComponent")] StratumFeatureTemplateComponent,
            [StringValue("CutoutEdgeSegment")] CutoutEdgeSegment,
            [StringValue("PlatedCutoutEdgeSegment")] PlatedCutoutEdgeSegment,
            [StringValue("Cutout")] Cutout,
            [StringValue("PlatedInterStratumFeature")] PlatedInterStratumFeature,
            [StringValue("PlatedPassage")] PlatedPassage,
            [StringValue("PlatedCutout")] PlatedCutout,
            [StringValue("Via")] Via,
            [StringValue("PhysicalConnectivityInterruptingCutout")] PhysicalConnectivityInterruptingCutout,
            [StringValue("ComponentTerminationPassage")] ComponentTerminationPassage,
            [StringValue("FilledVia")] FilledVia,
            [StringValue("MechanicalComponent")] MechanicalComponent,
            [StringValue("CustomElectroMechanicalComponent")] CustomElectroMechanicalComponent
        };
    }

    /// <summary>
    /// Adds nothing but the foundation-level element name; serves as the base of the pdm-level
    /// subclass.
    /// </summary>
    [EDMDType("foundation", "EDMDInterStratumFeature")]
    public class EDMDInterStratumFeature5 : EDMDInterStratumFeature
    {
    }

    /// <summary>
    /// The concrete class the factory methods create; it is written under the pdm prefix.
    /// </summary>
    [EDMDType("pdm", "EDMDInterStratumFeature")]
    public class EDMDInterStratumFeature9 : EDMDInterStratumFeature5
    {
    }

    /// <summary>
    /// A stratum's technology record. It holds three strings, each the StringValue text of one of
    /// the nested enums, and is referenced from a stratum by its id.
    /// </summary>
    [EDMDType("pdm", "EDMDStratumTechnology")]
    public class EDMDStratumTechnology : EDMDExtensibleObject
    {
        [EDMDElement("pdm")]
        public String TechnologyType;
        [EDMDElement("pdm")]
        public String LayerPurpose;
        [EDMDElement("pdm")]
        public String LayerPositionType;

        public EDMDStratumTechnology()
        {
        }

        /// <summary>
        /// Marks the stratum as an internal generic layer. The GenericLayer purpose is the value
        /// EDMDStratum.IsDielectric checks for.
        /// </summary>
        public static EDMDStratumTechnology CreateDielectric(String id)
        {            
            EDMDStratumTechnology tech = new EDMDStratumTechnology();
            tech.id = id;
            tech.TechnologyType = StringEnum.GetStringValue(TechnologyTypeEnum.Design);
            tech.LayerPositionType = StringEnum.GetStringValue(LayerPositionTypeEnum.Internal);
            tech.LayerPurpose = StringEnum.GetStringValue(LayerPurposeEnum.GenericLayer);
            return tech;
        }

        /// <summary>
        /// Chooses the position from the layer number. The top index is checked first, so with
        /// maxLayerNo 0 a single layer 0 is Secondary. Example with maxLayerNo 3: layer 0 is
        /// Primary, layers 1 and 2 Internal, layer 3 Secondary. The purpose is always OtherSignal,
        /// so IsDielectric returns false for these.
        /// </summary>
        public static EDMDStratumTechnology CreateConductive(String id, int layerNo, int maxLayerNo)
        {
            EDMDStratumTechnology tech = new EDMDStratumTechnology();
            tech.id = id;
            tech.TechnologyType = StringEnum.GetStringValue(TechnologyTypeEnum.Design);
            if (layerNo == maxLayerNo)
            {
                tech.LayerPositionType = StringEnum.GetStringValue(LayerPositionTypeEnum.Secondary);
            } else if (layerNo == 0)
            {
                 tech.LayerPositionType = StringEnum.GetStringValue(LayerPositionTypeEnum.Primary);
            } else
            {
                tech.LayerPositionType = StringEnum.GetStringValue(LayerPositionTypeEnum.Internal);
            }
            
            tech.LayerPurpose = StringEnum.GetStringValue(LayerPurposeEnum.OtherSignal);
            return tech;
        }

        public enum LayerPositionTypeEnum
        {
            [StringValue("Primary")] Primary,
            [StringValue("Secondary")] Secondary,
            [StringValue("All")] All,
            [StringValue("External")] External,
            [StringValue("Internal")] Internal
        };

        public enum LayerPurposeEnum
        {
            [StringValue("SolderMask")] SolderMask,
            [StringValue("SolderPaste")] SolderPaste,
            [StringValue("SilkScreen")] SilkScreen,
            [StringValue("GenericLayer")] GenericLayer,
            [StringValue("Glue")] Glue,
            [StringValue("GlueMask")] GlueMask,
            [StringValue("PasteMask")] PasteMask,
            [StringValue("OtherSignal")] OtherSignal,
            [StringValue("LandsOnly")] LandsOnly,
            [StringValue("PowerOrGround")] PowerOrGround,
            [StringValue("EmbeddedPassiveCapacitorDielectric")] EmbeddedPassiveCapacitorDielectric,
            [StringValue("EmbeddedPassiveResistor")] EmbeddedPassiveResistor
        };

        public enum TechnologyTypeEnum
        {
            [StringValue("Design")] Design,
            [StringValue("Documentation")] Documentation
        };
    }

    /// <summary>
    /// A layer of the stack. The serialized fields are id strings for its shapes and technology.
    /// The XmlIgnore fields hold the resolved technology, shape element and item instance; the
    /// factory methods or GetItemInstanceObj fill them.
    /// </summary>
    [XmlInclude(typeof(EDMDStratum5))]
    [XmlInclude(typeof(EDMDStratum9))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDStratum : EDMDExtensibleObject
    {
        /// <summary>
        /// Ids of all shape elements on this stratum; the factories add one, and AddShapeElement
        /// appends more.
        /// </summary>
        [EDMDElement("pdm")]
        public String[] ShapeElement;
        [EDMDElement("pdm")]
        public String StratumType;
        [EDMDElement("pdm")]
        public String StratumSurfaceDesignation;
        [EDMDElement("pdm")]
        public String StratumTechnology;

        /// <summary>
        /// When null, IsDielectric treats the stratum as dielectric.
        /// </summary>
        [XmlIgnore]
        public EDMDStratumTechnology StratumTechnologyObj;
        [XmlIgnore]
        public EDMDShapeElement ShapeElementObj;
        [XmlIgnore]
        public EDMDItemInstance ItemInstanceObj;

        /// <summary>
        /// Finds the item whose shape matches this stratum's id and caches the first instance of
        /// that item. When no item matches, ItemInstanceObj is left as it was. IsTraceLayer and
        /// IsPadsLayer depend on this having run.
        /// </summary>
        public void GetItemInstanceObj(EDMDItem[] items)
        {
            EDMDItem item = GetItemByShapeId(id, items);
            if (item != null)
            {
                ItemInstanceObj = GetItemInstancesByItemName(item.id, items)[0];
            }
        }

        /// <summary>
        /// Case-sensitive match on the instance's object name. Returns false when
        /// GetItemInstanceObj has not found an instance.
        /// </summary>
        public bool IsTraceLayer()
        {
            return (ItemInstanceObj != null && (ItemInstanceObj.InstanceName.ObjectName == "ETCH_BOTTOM" ||
                ItemInstanceObj.InstanceName.ObjectName == "ETCH_TOP"));
        }

        /// <summary>
        /// Same rule as IsTraceLayer, with the pad object names.
        /// </summary>
        public bool IsPadsLayer()
        {
            return (ItemInstanceObj != null && (ItemInstanceObj.InstanceName.ObjectName == "PAD_BOTTOM" ||
                ItemInstanceObj.InstanceName.ObjectName == "PAD_TOP"));
        }

        /// <summary>
        /// Stores the bound as the ECADSYSTEM user property LOWERBOUND, so GetLowerBound returns it
        /// before any curve-set value. A repeated call overwrites the one property instead of
        /// adding another.
        /// </summary>
        public void SetLowerBound(double lBound)
        {
            EDMDUserProperty prop = GetPropertyByName("LOWERBOUND",UserProperty);
            if (prop == null)
            {
                // The value is written with the invariant culture's ToString, and GetLowerBound
                // reads it back under the invariant culture, taking either decimal mark.
                prop = new EDMDUserSimpleProperty10(false, false, new EDMDName("ECADSYSTEM", "LOWERBOUND"), lBound.ToString(CultureInfo.InvariantCulture));
                EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, prop);
                return;
            }
            prop.SetValue(lBound.ToString(CultureInfo.InvariantCulture));
        }

        /// <summary>
        /// Mirror of SetLowerBound for the UPPERBOUND property.
        /// </summary>
        public void SetUpperBound(double uBound)
        {
            EDMDUserProperty prop = GetPropertyByName("UPPERBOUND",UserProperty);
            if (prop == null)
            {
                prop = new EDMDUserSimpleProperty10(false, false, new EDMDName("ECADSYSTEM", "UPPERBOUND"), uBound.ToString(CultureInfo.InvariantCulture));
                EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, prop);
                return;
            }
            prop.SetValue(uBound.ToString(CultureInfo.InvariantCulture));
        }

        public double GetLowerBound()
        {
            //prefer to get from the property
            EDMDUserProperty prop = GetPropertyByName("LOWERBOUND",UserProperty);
            // Order of sources: the stored property first, then the bound of the shape's curve
            // set, then 0.0. The parse throws if the stored text is not a number.
            if (prop != null) return EDMD.Common.ParseEitherMark(prop.GetValue());
            // Reached only without a stored property. The curve set parses its own text, and
            // unparsable text gives 0.
            EDMDCurveSet2d cv = GetCurveSet();
            if (cv != null) return cv.GetLowerBound();
            return 0.0;
        }

        public double GetUpperBound()
        {
            //prefer to get from the property
            EDMDUserProperty prop = GetPropertyByName("UPPERBOUND",UserProperty);
            // Same source order as GetLowerBound: UPPERBOUND property, then curve set, then 0.0.
            if (prop != null) return EDMD.Common.ParseEitherMark(prop.GetValue());
            EDMDCurveSet2d cv = GetCurveSet();
            if (cv != null) return cv.GetUpperBound();
            return 0.0;
        }

        /// <summary>
        /// Appends only the id; ShapeElementObj and any body are left unchanged.
        /// </summary>
        public void AddShapeId(String shapeId)
        {
           EDMD.Common.AddItem<String>(ref ShapeElement, shapeId);
        }

        /// <summary>
        /// Adds one more shape element to this stratum and registers it in the body. Its id is the
        /// stratum id plus the current count, so "LAYER_2" with one existing shape gets
        /// "LAYER_2_1". The description records the component's name as NET. The new element
        /// replaces ShapeElementObj, so later GetCurveSet calls return its curve set.
        /// </summary>
        public void AddShapeElement(EDMDDataSetBody body, EDMDBase.UnitsEnum units, clsBaseComponent comp, bool withCurveSet = true)
        {
            int i = 0;
            if (ShapeElement != null) i = ShapeElement.Length;
            // The bounds are read before ShapeElementObj is replaced. Without stored properties
            // they therefore come from the previous shape's curve set, or are 0.0 when there is
            // none.
            ShapeElementObj = EDMDShapeElement.Create(id + "_" + i.ToString(), GetLowerBound(), GetUpperBound(), units, withCurveSet);
            ShapeElementObj.Description = "NET=\"" + comp.Name + "\"";
            EDMD.Common.AddItem<String>(ref ShapeElement, ShapeElementObj.id);
            EDMD.Common.AddItem<EDMDShapeElement>(ref body.ShapeElement, ShapeElementObj);
            // Created without a curve set (withCurveSet false), the element has none to add to the
            // body.
            if (ShapeElementObj.DefiningShapeCurveSetObj != null) 
                EDMD.Common.AddItem<EDMDCurveSet2d>(ref body.CurveSet2d5, ShapeElementObj.DefiningShapeCurveSetObj);
        }

        /// <summary>
        /// Returns null when no shape element object is attached, for example after reading from
        /// XML.
        /// </summary>
        public EDMDCurveSet2d GetCurveSet() 
        {
            if (ShapeElementObj != null) return ShapeElementObj.DefiningShapeCurveSetObj;
            return null;
        }

        /// <summary>
        /// Removes every "LAYER_" occurrence and parses the rest. "LAYER_3" gives 3; a null id or
        /// non-numeric remainder such as "TOP" gives -1.
        /// </summary>
        public int GetLayerNo()
        {
            int ln = -1;
            if (id != null && Int32.TryParse(id.Replace("LAYER_", ""), out ln)) return ln;
            return -1;
        }

        /// <summary>
        /// Compares against "SecondarySurface", the text of BottomSurface, not the member name.
        /// </summary>
        public bool OnBottomSurface()
        {
            return (this.StratumSurfaceDesignation == StringEnum.GetStringValue(
                EDMDStratumSurfaceDesignationEnum.BottomSurface));
        }

        /// <summary>
        /// A stratum counts as dielectric when its technology purpose is GenericLayer, and also
        /// when no technology object is attached.
        /// </summary>
        public bool IsDielectric()
        {
            bool b = false;
            if (StratumTechnologyObj != null)
            {
                b = StratumTechnologyObj.LayerPurpose == StringEnum.GetStringValue(EDMDStratumTechnology.LayerPurposeEnum.GenericLayer);
            } else
            {
                b = true;
            }
            
            return b;
        }

        /// <summary>
        /// Converts to the other layer model. The type comes from IsDielectric, the height from the
        /// bound difference converted to metric, and the name from the stratum, falling back to
        /// language string 1501 plus the 1-based layer number.
        /// </summary>
        public clsLayer ToUDTLayer(int layerNo, EDMDBase.UnitsEnum unitsIn)
        {
            clsLayer l = new clsLayer();
            if (IsDielectric()) {
                l.type = clsLayer.layerType.Dielectric;
            }
            else {
                l.type = clsLayer.layerType.Conductor;
            }
            // Example: bounds 0.035 and 0.07 give a height of 0.035 in unitsIn before conversion
            // to metric.
            l.height = EDMDBase.ConvertUnits((GetUpperBound() - GetLowerBound()),unitsIn, EDMDBase.UnitsEnum.Metric);
            l.number = layerNo;
            if (String.IsNullOrEmpty(this.Name))
            {
                // Layer number 0 becomes "... 1", so generated names are 1-based.
                l.name = clsLanguage.langStr(1501) + " " + (layerNo + 1).ToString();
            } else
            {
                l.name = this.Name;
            }

            return l;
        }

        /// <summary>
        /// Member names differ from the written text: TopSurface writes "PrimarySurface",
        /// MidSurface "AverageSurface", BottomSurface "SecondarySurface".
        /// </summary>
        public enum EDMDStratumSurfaceDesignationEnum
        {
            [StringValue("PrimarySurface")] TopSurface,
            [StringValue("AverageSurface")] MidSurface,
            [StringValue("SecondarySurface")] BottomSurface,
        };

        public enum EDMDStratumTypeEnum
        {
            [StringValue("DocumentationLayerStratum")] DocumentationLayerStratum,
            [StringValue("DesignLayerStratum")] DesignLayerStratum
        };

        public EDMDStratum()
        {
        }

        /// <summary>
        /// Builds a conductive design stratum with a technology "TECH_"+id and a shape element
        /// "SHAPE_"+id over zMin..zMax. Layer 0 gets BottomSurface and any higher layer TopSurface.
        /// Both linked objects are only referenced by id and held in the Obj fields; this method
        /// does not place them in a body.
        /// </summary>
        public static EDMDStratum CreateConductiveStratum(String id, int layerNo, int maxLayerNo, double zMin, double zMax,
            EDMDBase.UnitsEnum units, String name)
        {
            EDMDStratumSurfaceDesignationEnum sd = EDMDStratumSurfaceDesignationEnum.BottomSurface;
            if (layerNo > 0) sd = EDMDStratumSurfaceDesignationEnum.TopSurface;
            // An empty shape id is passed so the constructor adds none; the real id is appended
            // once the shape element exists.
            EDMDStratum layer = new EDMDStratum5(id, "", StringEnum.GetStringValue(EDMDStratumTypeEnum.DesignLayerStratum),
                StringEnum.GetStringValue(sd));
            layer.StratumTechnologyObj = EDMDStratumTechnology.CreateConductive("TECH_" + id,layerNo,maxLayerNo);
            layer.StratumTechnology = layer.StratumTechnologyObj.id; 
            layer.ShapeElementObj = EDMDShapeElement.Create("SHAPE_" + id, zMin, zMax, units, true);
            EDMD.Common.AddItem<String>(ref layer.ShapeElement, layer.ShapeElementObj.id);
            layer.Name = name;
            return layer;
        }

        /// <summary>
        /// Same construction as CreateConductiveStratum, except the technology comes from
        /// CreateDielectric and ignores the layer numbers.
        /// </summary>
        public static EDMDStratum CreateDielectricStratum(String id, int layerNo, int maxLayerNo, double zMin, double zMax,
            EDMDBase.UnitsEnum units, String name)
        {
            EDMDStratumSurfaceDesignationEnum sd = EDMDStratumSurfaceDesignationEnum.BottomSurface;
            if (layerNo > 0) sd = EDMDStratumSurfaceDesignationEnum.TopSurface;
            EDMDStratum layer = new EDMDStratum5(id, "", StringEnum.GetStringValue(EDMDStratumTypeEnum.DesignLayerStratum),
                StringEnum.GetStringValue(sd));
            layer.StratumTechnologyObj = EDMDStratumTechnology.CreateDielectric("TECH_" + id);
            layer.StratumTechnology = layer.StratumTechnologyObj.id;
            layer.ShapeElementObj = EDMDShapeElement.Create("SHAPE_" + id, zMin, zMax, units, true);
            EDMD.Common.AddItem<String>(ref layer.ShapeElement, layer.ShapeElementObj.id);
            layer.Name = name;
            return layer;
        }

        /// <summary>
        /// An empty or null shapeElement adds nothing, leaving ShapeElement null.
        /// </summary>
        public EDMDStratum(String id, String shapeElement, String stratumType, String surfaceDesignation)
        {
            this.id = id;
            if (!String.IsNullOrEmpty(shapeElement)) EDMD.Common.AddItem<String>(ref this.ShapeElement, shapeElement);
            this.StratumType = stratumType;
            this.StratumSurfaceDesignation = surfaceDesignation;
        }
    }

    /// <summary>
    /// Foundation-level stratum; the factories create this class, not the pdm one.
    /// </summary>
    [EDMDType("foundation", "EDMDStratum")]
    public class EDMDStratum5 : EDMDStratum
    {
        public EDMDStratum5() {}
        public EDMDStratum5(String id, String shapeElement, String stratumType, String surfaceDesignation) 
            : base(id, shapeElement, stratumType, surfaceDesignation) {}
    }

    /// <summary>
    /// Pdm-level stratum; no factory here creates it, but XmlInclude lets it be read.
    /// </summary>
    [EDMDType("pdm", "EDMDStratum")]
    public class EDMDStratum9 : EDMDStratum5
    {
    }

    /// <summary>
    /// A 2D outline with a z-range: lower and upper bounds as length properties, plus the ids of
    /// the geometry elements making up the outline.
    /// </summary>
    [XmlInclude(typeof(EDMDCurveSet2d4))]
    [XmlInclude(typeof(EDMDCurveSet2d5))]
    [XmlInclude(typeof(EDMDCurveSet2d6))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDCurveSet2d : EDMDExtensibleObject
    {
        [EDMDElement("pdm")]
        public String ShapeDescriptionType;
        [EDMDElement("d2")]
        public EDMDLengthProperty LowerBound;
        [EDMDElement("d2")]
        public EDMDLengthProperty UpperBound;
        [EDMDElement("d2")]
        public String[] DetailedGeometricModelElement;

        public EDMDCurveSet2d()
        {
        }

        /// <summary>
        /// Parses with the current culture, unlike the stratum's invariant-culture property read.
        /// Missing or unparsable text gives 0.
        /// </summary>
        public double GetLowerBound()
        {
            double d = 0;
            if (LowerBound != null) Double.TryParse(LowerBound.Value, out d);
            return d;
        }

        /// <summary>
        /// Same rule as GetLowerBound for the upper value.
        /// </summary>
        public double GetUpperBound()
        {
            double d = 0;
            if (UpperBound != null) Double.TryParse(UpperBound.Value, out d);
            return d;
        }

        /// <summary>
        /// Appends each id in order; a null array is ignored.
        /// </summary>
        public void AddCompositeCurves(String[] curves)
        {
            if (curves != null)
            {
                foreach (String s in curves)
                {
                    EDMD.Common.AddItem<String>(ref DetailedGeometricModelElement, s);
                }
            }
        }

        /// <summary>
        /// With useCompositeCurves each composite curve adds its own id, otherwise the ids of its
        /// member curves. Example: two composites of two curves each add 2 ids or 4 ids; composites
        /// with a null Curve add nothing in the second mode.
        /// </summary>
        public void AddCompositeCurves(EDMDCompositeCurve[] curves, bool useCompositeCurves)
        {
            if (curves != null)
            {
                foreach (EDMDCompositeCurve c in curves)
                {
                    if (useCompositeCurves)
                    {
                        EDMD.Common.AddItem<String>(ref DetailedGeometricModelElement, c.id);
                    }
                    else if (c.Curve != null)
                    {
                        foreach (String s in c.Curve)
                        {
                            EDMD.Common.AddItem<String>(ref DetailedGeometricModelElement, s);
                        }
                    }
                }
            }
        }
    }

    [EDMDType("external", "EDMDCurveSet2d")]
    public class EDMDCurveSet2d4 : EDMDCurveSet2d
    {
        public EDMDCurveSet2d4()
        {
        }

        /// <summary>
        /// The given array is stored by reference, not copied.
        /// </summary>
        public EDMDCurveSet2d4(String id, String shapeDescriptionType, double lowerBound, double upperBound,
            EDMDBase.UnitsEnum units, String[] elements)
        {
            this.id = id;
            this.ShapeDescriptionType = shapeDescriptionType;
            this.LowerBound = new EDMDLengthProperty(lowerBound, units);
            this.UpperBound = new EDMDLengthProperty(upperBound, units);
            this.DetailedGeometricModelElement = elements;
        }

        /// <summary>
        /// Applies the same flattening as AddCompositeCurves(EDMDCompositeCurve[], bool), starting
        /// from an empty element list.
        /// </summary>
        public EDMDCurveSet2d4(String id, String shapeDescriptionType, double lowerBound, double upperBound,
            EDMDBase.UnitsEnum units, EDMDCompositeCurve[] elements, bool useCompositeCurves)
        {
            this.id = id;
            this.ShapeDescriptionType = shapeDescriptionType;
            this.LowerBound = new EDMDLengthProperty(lowerBound, units);
            this.UpperBound = new EDMDLengthProperty(upperBound, units);
            if (elements != null)
            {
                foreach (EDMDCompositeCurve c in elements)
                {
                    if (useCompositeCurves)
                    {
                        EDMD.Common.AddItem<String>(ref DetailedGeometricModelElement, c.id);
                    }
                    else if (c.Curve != null)
                    {
                        foreach (String s in c.Curve)
                        {
                            EDMD.Common.AddItem<String>(ref DetailedGeometricModelElement, s);
                        }
                    }
                }
            }
        }
    }

    /// <summary>
    /// Pass-through constructors; the level only changes the element's namespace prefix.
    /// </summary>
    [EDMDType("foundation", "EDMDCurveSet2d")]
    public class EDMDCurveSet2d5 : EDMDCurveSet2d4
    {
        public EDMDCurveSet2d5()
        {
        }

        public EDMDCurveSet2d5(String id, String shapeDescriptionType, double lowerBound, double upperBound,
            EDMDBase.UnitsEnum units, String[] elements) : 
            base(id, shapeDescriptionType, lowerBound, upperBound, units,elements)
        {
            
        }

        public EDMDCurveSet2d5(String id, String shapeDescriptionType, double lowerBound, double upperBound, 
            EDMDBase.UnitsEnum units, EDMDCompositeCurve[] elements, bool useCompositeCurves) : 
            base(id, shapeDescriptionType, lowerBound, upperBound, units,
                elements,useCompositeCurves)
        {

        }
    }

    /// <summary>
    /// The d2-level curve set; constructors forward unchanged to the foundation level.
    /// </summary>
    [EDMDType("d2", "EDMDCurveSet2d")]
    public class EDMDCurveSet2d6 : EDMDCurveSet2d5
    {
        public EDMDCurveSet2d6(String id, String shapeDescriptionType, double lowerBound, double upperBound,
            EDMDBase.UnitsEnum units, String[] elements)
            : base(id, shapeDescriptionType, lowerBound, upperBound, units, elements)
        {

        }

        public EDMDCurveSet2d6(String id, String shapeDescriptionType, double lowerBound, double upperBound,
            EDMDBase.UnitsEnum units, EDMDCompositeCurve[] elements, bool useCompositeCurves)
            : base(id, shapeDescriptionType, lowerBound, upperBound, units,
                elements, useCompositeCurves)
        {

        }

        public EDMDCurveSet2d6()
        {
        }
    }

    /// <summary>
    /// A curve built from member curve ids in Curve. The XmlIgnore fields cache the resolved
    /// polyline, arc (angle property), circle centre and point list.
    /// </summary>
    [XmlInclude(typeof(EDMDCompositeCurve5))]
    [XmlInclude(typeof(EDMDCompositeCurve6))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDCompositeCurve : EDMDExtensibleObject
    {
        [EDMDElement("d2")]
        public String[] Curve;
        [XmlIgnore]
        private EDMDCartesianPoint[] points;
        [XmlIgnore]
        public EDMDPolyLine polyLineObj;
        [XmlIgnore]
        public EDMDCircleCenter circleCentreObj;
        [XmlIgnore]
        public EDMDAngleProperty angleObj;

        /// <summary>
        /// True only when the polyline, arc and circle-centre fields are all set; GetCurveObject
        /// searches only while this is false.
        /// </summary>
        public bool HasCurveObject()
        {
           
            return angleObj != null && circleCentreObj != null && polyLineObj != null;
        }

        /// <summary>
        /// Exact mode compares ids with ordinal equality. Otherwise a case-insensitive substring
        /// test is used, so "poly_12" matches "POLY_1".
        /// </summary>
        public bool ContainsId(String id, bool exact)
        {
            if (Curve != null)
            {
                foreach (String c in Curve)
                {
                    if (!exact)
                    {
                        if (c.ToUpper().Contains(id.ToUpper())) return true;
                    }
                    else if (c == id) return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Resolves only the first member id, searching polylines, then arcs, then circle centres,
        /// and stops at the first hit, so at most one field is set per call. When a searched list
        /// is non-null, Curve must have at least one entry.
        /// </summary>
        public void GetCurveObject(EDMDPolyLine[] pLines, EDMDAngleProperty[] arcs, EDMDCircleCenter[] cCenters)
        {
            if (!HasCurveObject())
            {
                if (pLines != null)
                {
                    foreach(EDMDPolyLine pl in pLines)
                    {
                        if (pl.id == Curve[0])
                        {
                            polyLineObj = pl;
                            return;
                        }
                    }
                }
                if (arcs != null)
                {
                    foreach(EDMDAngleProperty arc in arcs)
                    {
                        if (arc.id == Curve[0])
                        {
                            angleObj = arc;
                            return;
                        }
                    }
                }
                if (cCenters != null)
                {
                    foreach(EDMDCircleCenter cc in cCenters)
                    {
                        if (cc.id == Curve[0])
                        {
                            circleCentreObj = cc;
                            return;
                        }
                    }
                }
            }
            return;
        }

        /// <summary>
        /// Builds the point list once and caches it, so later calls return it even when given a
        /// different allPoints. Order: polyline points, then arc start and end, then the circle
        /// centre. Returns null when none of the objects is set.
        /// </summary>
        public EDMDCartesianPoint[] GetPoints(EDMDCartesianPoint[] allPoints)
        {
            if (points != null) return points;
            
            if (this.polyLineObj != null && this.polyLineObj.Point != null)
            {
                foreach (String s in polyLineObj.Point)
                {
                    EDMD.Common.AddItem<EDMDCartesianPoint>(ref points, 
                        EDMDDataSetBody.GetPointById(s, allPoints));
                }
            }

            if (this.angleObj != null)
            {
                EDMD.Common.AddItem<EDMDCartesianPoint>(ref points,
                    EDMDDataSetBody.GetPointById(angleObj.StartPoint, allPoints));
                EDMD.Common.AddItem<EDMDCartesianPoint>(ref points,
                    EDMDDataSetBody.GetPointById(angleObj.EndPoint, allPoints));
            }

            if (circleCentreObj!=null)
            {
                EDMD.Common.AddItem<EDMDCartesianPoint>(ref points,
                    EDMDDataSetBody.GetPointById(circleCentreObj.Center, allPoints));
            }
            return points;
        }

        /// <summary>
        /// The three single-object constructors record the object's id as the only member and cache
        /// the object itself.
        /// </summary>
        public EDMDCompositeCurve(EDMDPolyLine pl)
        {
            EDMD.Common.AddItem<String>(ref Curve, pl.id);
            this.polyLineObj = pl;
        }

        public EDMDCompositeCurve(EDMDCircleCenter cc)
        {
            EDMD.Common.AddItem<String>(ref Curve, cc.id);
            this.circleCentreObj = cc;
        }

        public EDMDCompositeCurve(EDMDAngleProperty a)
        {
            EDMD.Common.AddItem<String>(ref Curve, a.id);
            this.angleObj = a;
        }

        public EDMDCompositeCurve()
        {
        }

        /// <summary>
        /// An empty name leaves Name unset.
        /// </summary>
        public EDMDCompositeCurve(String id, String curve, String name)
        {
            this.id = id;
            EDMD.Common.AddItem<String>(ref this.Curve, curve);
            if (name != "") this.Name = name;
        }
    }

    [EDMDType("foundation", "EDMDCompositeCurve")]
    public class EDMDCompositeCurve5 : EDMDCompositeCurve
    {
        public EDMDCompositeCurve5()
        {
        }
    }

    [EDMDType("d2", "EDMDCompositeCurve")]
    public class EDMDCompositeCurve6 : EDMDCompositeCurve5
    {
        public EDMDCompositeCurve6()
        {
        }
    }

    /// <summary>
    /// A pdm-level acceptance flag whose value is carried as text.
    /// </summary>
    [EDMDType("pdm", "EDMDAccept")]
    public class EDMDAccept : EDMDBase
    {
        [EDMDElement("prop")]
        public String Value;

        public EDMDAccept()
        {
        }

        public EDMDAccept(bool accept)
        {
            // bool.ToString gives "True" or "False", capitalized.
            this.Value = accept.ToString();
        }
    }

    /// <summary>
    /// A polyline given by the ids of its points. Thickness is XmlIgnore, so it exists only in
    /// memory and is not written.
    /// </summary>
    [XmlInclude(typeof(EDMDPolyLine5))]
    [XmlInclude(typeof(EDMDPolyLine6))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDPolyLine : EDMDExtensibleObject
    {
        [EDMDElement("d2")]
        public String[] Point;
        [XmlIgnore]
        public EDMDLengthProperty Thickness;

        /// <summary>
        /// Points are appended in order; that order is the order GetPoints on a composite curve
        /// returns them.
        /// </summary>
        public void AddPoint(String point)
        {
            EDMD.Common.AddItem<String>(ref Point, point);
        }

        public void SetThickness(double thickness, EDMDBase.UnitsEnum units)
        {
            Thickness = new EDMDLengthProperty(thickness, units);
        }

        /// <summary>
        /// Returns 0.0 when no thickness is set or its text does not parse in the current culture.
        /// </summary>
        public double GetThickness()
        {
            double t = 0.0;
            if (Thickness != null) Double.TryParse(Thickness.Value, out t);
            return t;
        }

        public EDMDPolyLine()
        {
        }
    }

    /// <summary>
    /// Foundation-level polyline, adding only the element name.
    /// </summary>
    [EDMDType("foundation", "EDMDPolyLine")]
    public class EDMDPolyLine5 : EDMDPolyLine
    {
        public EDMDPolyLine5()
        {
        }
    }

    /// <summary>
    /// D2-level polyline, adding only the element name.
    /// </summary>
    [EDMDType("d2", "EDMDPolyLine")]
    public class EDMDPolyLine6 : EDMDPolyLine5
    {
        public EDMDPolyLine6()
        {
        }
    }
}
