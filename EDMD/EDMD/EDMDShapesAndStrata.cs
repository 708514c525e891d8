/*
 * Models the board-structure part of an EDMD data set (shape elements, functional item shapes,
 * inter-stratum features such as vias and cutouts, stratum technologies, strata and 2D curve sets)
 * as classes that XmlSerializer reads and writes. Serialised fields refer to other objects only by
 * id string, while [XmlIgnore] companion fields hold the linked objects, so the factory methods
 * set both and GetDefiningShapeCurveSet or AddShapeElement keep them aligned. The usual chain runs
 * from a stratum to its technology and shape element, and from the shape element to a curve set
 * whose lower and upper bounds give the z range. Strata answer bound queries from their own user
 * properties first and fall back to that curve set. The empty subclasses differ from their bases
 * only in the EDMDType attribute they carry.
 */
using System;
using System.Xml.Serialization;
using cwUDTDEF;

namespace EDMD
{
    /// <summary>
    /// XmlInclude names the derived classes so XmlSerializer can write and read them where a field
    /// is typed as the base class; the same pattern recurs for each base type below.
    /// </summary>
    [XmlInclude(typeof(EDMDShapeElement5))]
    [XmlInclude(typeof(EDMDShapeElement9))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDShapeElement : EDMDExtensibleObject
    {
        /// <summary>
        /// Holds one of the EDMDShapeElementTypeEnum strings; the Create factory always sets
        /// FeatureShapeElement.
        /// </summary>
        [EDMDElement("pdm")]
        public string ShapeElementType;
        /// <summary>
        /// Id of the curve set that gives this element its outline; linked into
        /// DefiningShapeCurveSetObj by GetDefiningShapeCurveSet, or set directly by Create.
        /// </summary>
        [EDMDElement("pdm")]
        public string DefiningShape;
        [EDMDElement("pdm")]
        public bool Inverted;
        [EDMDElement("pdm")]
        public EDMDTransformation ShapeDescriptionTransformation;

        /// <summary>
        /// Not serialised; the curve set object behind DefiningShape, null until it is resolved or
        /// created.
        /// </summary>
        [XmlIgnore]
        public EDMDCurveSet2d DefiningShapeCurveSetObj;



        /// <summary>
        /// Each member's StringValue is the exact text written to ShapeElementType, read with
        /// StringEnum.GetStringValue.
        /// </summary>
        public enum EDMDShapeElementTypeEnum
        {
	
	  [StringValue("NonFeatureShapeElement")]NonFeatureShapeElement,
	  [StringValue("FeatureShapeElement")]FeatureShapeElement,
	  [StringValue("PartFeature")]PartFeature,
	  [StringValue("PartMountingFeature")]PartMountingFeature,
	  [StringValue("ComponentTerminationPassageTemplateTerminal")]ComponentTerminationPassageTemplateTerminal,
	  [StringValue("ComponentTerminationPassageTemplateInterfaceTerminal")]ComponentTerminationPassageTemplateInterfaceTerminal,
	  [StringValue("ComponentTerminationPassageTemplateJoinTerminal")]ComponentTerminationPassageTemplateJoinTerminal,
	  [StringValue("PrintedPartCrossSectionTemplateTerminal")]PrintedPartCrossSectionTemplateTerminal,
	  [StringValue("PrintedPartTemplateInterfaceTerminal")]PrintedPartTemplateInterfaceTerminal,
	  [StringValue("PrintedPartTemplateJoinTerminal")]PrintedPartTemplateJoinTerminal,
	  [StringValue("StructuredPrintedPartTemplateTerminal")]StructuredPrintedPartTemplateTerminal,
	  [StringValue("PrintedPartTemplateTerminal")]PrintedPartTemplateTerminal,
	  [StringValue("PartToolingFeature")]PartToolingFeature,
	  [StringValue("FiducialPartFeature")]FiducialPartFeature,
	  [StringValue("ThermalFeature")]ThermalFeature,
	  [StringValue("TestPointPartFeature")]TestPointPartFeature,
	  [StringValue("ConnectionZone")]ConnectionZone,
	  [StringValue("ComponentTerminal")]ComponentTerminal,
	  [StringValue("BareDieComponentTerminal")]BareDieComponentTerminal,
	  [StringValue("Land")]Land,
	  [StringValue("Package")]Package,
	  [StringValue("PackageTerminal")]PackageTerminal,
	  [StringValue("ViaTerminal")]ViaTerminal,
	  [StringValue("PlacementGroupArea")]PlacementGroupArea,
	  [StringValue("UserAreaLayer")]UserAreaLayer
        }

        /// <summary>
        /// Resolves DefiningShape against the given curve sets and caches the hit in
        /// DefiningShapeCurveSetObj. The scan does not stop at the first match, so with duplicate
        /// ids the last one wins; with a null array or no match, the previously cached object,
        /// possibly null, is returned unchanged.
        /// </summary>
        public EDMDCurveSet2d GetDefiningShapeCurveSet(EDMDCurveSet2d[] csArr)
        {
            if (csArr != null)
            {
                foreach (EDMDCurveSet2d cs in csArr)
                {
                    if (cs.id == DefiningShape)
                        this.DefiningShapeCurveSetObj = cs;
                }
            }
            return DefiningShapeCurveSetObj;
        }
        #region constructors
        public EDMDShapeElement()
        {

        }

        public EDMDShapeElement(string id, string shapeElementType, string definingShape)
        {
            this.id = id;
            this.ShapeElementType = shapeElementType;
            this.DefiningShape = definingShape;
        }

        /// <summary>
        /// Builds a FeatureShapeElement whose DefiningShape is id plus "_CURVESET"; for id
        /// "SHAPE_LAYER_1" that is "SHAPE_LAYER_1_CURVESET". With withCurveSet false the
        /// DefiningShape id is still set, but no curve set object exists.
        /// </summary>
        public static EDMDShapeElement Create(string id,double zMin, double zMax, EDMDBase.UnitsEnum units, bool withCurveSet)
        {
            EDMDShapeElement element = new EDMDShapeElement(id, StringEnum.GetStringValue(EDMDShapeElementTypeEnum.FeatureShapeElement), id + "_CURVESET");
            if (withCurveSet)
            {
                // The new curve set takes the DefiningShape id so the serialised reference matches
                // it, and zMin and zMax become its lower and upper bounds in the given units.
                element.DefiningShapeCurveSetObj = new EDMDCurveSet2d();
                element.DefiningShapeCurveSetObj.id = element.DefiningShape;
                element.DefiningShapeCurveSetObj.LowerBound = new EDMDLengthProperty(zMin, units);
                element.DefiningShapeCurveSetObj.UpperBound = new EDMDLengthProperty(zMax, units);
            }
            return element;
        
        }
        #endregion
    }


    /// <summary>
    /// Empty subclass carrying the ("foundation", "EDMDShapeElement") EDMDType pair;
    /// EDMDShapeElement9 below carries the "pdm" pair.
    /// </summary>
    [EDMDType("foundation", "EDMDShapeElement")]
    public class EDMDShapeElement5 : EDMDShapeElement
    {
        
    }



    [EDMDType("pdm", "EDMDShapeElement")]
    public class EDMDShapeElement9 : EDMDShapeElement5
    {
    }


    [XmlInclude(typeof(EDMDFunctionalItemShape5))]
    [XmlInclude(typeof(EDMDFunctionalItemShape9))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDFunctionalItemShape : EDMDExtensibleObject
    {
         /// <summary>
         /// Id of the shape element this functional item shape refers to.
         /// </summary>
         [EDMDElement("pdm")]
        public string ShapeElement;
         [EDMDElement("pdm")]
         public string FunctionalItemShapeType;

    }

   
    [EDMDType("foundation", "EDMDFunctionalItemShape")]
    public class EDMDFunctionalItemShape5 : EDMDFunctionalItemShape
    {
       

    }



    [EDMDType("pdm", "EDMDFunctionalItemShape")]
    public class EDMDFunctionalItemShape9 : EDMDFunctionalItemShape5
    {
    }

    [XmlInclude(typeof(EDMDInterStratumFeature5))]
    [XmlInclude(typeof(EDMDInterStratumFeature9))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDInterStratumFeature : EDMDItemShape
    {
        #region Enumerator
        public enum EDMDInterStratumFeatureTypeEnum
        {
	
	  [StringValue("UnsupportedPassage")]UnsupportedPassage,
	  [StringValue("StratumFeatureTemplateComponent")]StratumFeatureTemplateComponent,
	  [StringValue("CutoutEdgeSegment")]CutoutEdgeSegment,
	  [StringValue("PlatedCutoutEdgeSegment")]PlatedCutoutEdgeSegment,
	  [StringValue("Cutout")]Cutout,
	  [StringValue("PlatedInterStratumFeature")]PlatedInterStratumFeature,
	  [StringValue("PlatedPassage")]PlatedPassage,
	  [StringValue("PlatedCutout")]PlatedCutout,
	  [StringValue("Via")]Via,
	  [StringValue("PhysicalConnectivityInterruptingCutout")]PhysicalConnectivityInterruptingCutout,
	  [StringValue("ComponentTerminationPassage")]ComponentTerminationPassage,
	  [StringValue("FilledVia")]FilledVia,
	  [StringValue("MechanicalComponent")]MechanicalComponent,
	  [StringValue("CustomElectroMechanicalComponent")]CustomElectroMechanicalComponent
        }
        #endregion

        /// <summary>
        /// Holds one of the EDMDInterStratumFeatureTypeEnum strings; the factories below set Via,
        /// FilledVia, Cutout or PlatedCutout.
        /// </summary>
        [EDMDElement("pdm")]
        public string InterStratumFeatureType;
        /// <summary>
        /// Ids of the strata the feature spans, in the order they were added: the lower stratum
        /// first in CreateViaFeature, the start layer first in CreateFeatureFromHole.
        /// </summary>
        [EDMDElement("pdm")]
        public string[] Stratum;
        [XmlIgnore]
        public EDMDShapeElement ShapeElementObj;

        /// <summary>
        /// The via spans from stratumMin's lower bound to stratumMax's upper bound, so both strata
        /// must already report their bounds through GetLowerBound and GetUpperBound, or 0 is used.
        /// Every via shape element gets the fixed id "VIA", so its curve set is "VIA_CURVESET".
        /// </summary>
        public static EDMDInterStratumFeature CreateViaFeature(bool isFilled, EDMDStratum stratumMin, EDMDStratum stratumMax, EDMDBase.UnitsEnum units)
        {
            EDMDInterStratumFeature feature = new EDMDInterStratumFeature9();
            Common.AddItem<string>(ref feature.Stratum, stratumMin.id, "", false);
            Common.AddItem<string>(ref feature.Stratum, stratumMax.id, "", false);
            if (isFilled)
            {
                feature.InterStratumFeatureType = StringEnum.GetStringValue(EDMDInterStratumFeatureTypeEnum.FilledVia);
            }
            else
            {
                feature.InterStratumFeatureType = StringEnum.GetStringValue(EDMDInterStratumFeatureTypeEnum.Via);
            }
            
            
            // ShapeElement must be set after ShapeElementObj exists, because it copies the new
            // element's id into the serialised reference.
            feature.ShapeElementObj = EDMDShapeElement.Create("VIA",stratumMin.GetLowerBound(),stratumMax.GetUpperBound(), units, true);
            feature.ShapeElement = feature.ShapeElementObj.id;
            return feature;
        
        }

        /// <summary>
        /// Turns a hole component into a cutout feature. Only the first extrusion is inspected.
        /// Strata are linked only when it is a cut of nonzero depth whose lower z is not defined by
        /// a face or plane; otherwise Stratum stays null on the new feature. udthole must be a
        /// clsHole, since the sketch id is read through a cast that throws InvalidCastException
        /// otherwise.
        /// </summary>
        public static EDMDInterStratumFeature CreateFeatureFromHole(string id, string shape, clsBaseComponent udthole, EDMDDataSetBody dsbody)
        {
            EDMDInterStratumFeature9 feature = new EDMDInterStratumFeature9();
            clsExtrusion ext = null;
            EDMDStratum layerS;
            EDMDStratum layerE;

            feature.id = id;
            feature.ShapeElement = shape;
            if (udthole.Shape.Extrusions != null)
            {
                ext = udthole.Shape.Extrusions[0];
                if (ext.ExtrudeType == clsExtrusion.enmExtrudeType.Cut && ext.zMin != ext.zMax && ext.zMinDef != clsExtrusion.enmZdefinition.FaceOrPlane)
                {
                    // Layer numbers from the extrusion are mapped to strata by the data set body;
                    // either lookup may return null, and that end is then skipped.
                    layerS = dsbody.GetStratumFromLayerNo(ext.zMinLayer);
                    layerE = dsbody.GetStratumFromLayerNo(ext.zMaxLayer);
                    if (layerS != null)
                    {
                        Common.AddItem<string>(ref feature.Stratum, layerS.id, "", false);
                    }
                    // The reference comparison keeps a hole that starts and ends on the same
                    // stratum from listing that stratum twice.
                    if (layerE != null && layerE != layerS)
                    {
                        Common.AddItem<string>(ref feature.Stratum, layerE.id, "", false);
                    }
                }
            }

            // Only THRUVIA and plated through holes become plated cutouts. Every other component
            // type is exported as a plain Cutout.
            if (udthole.Type == clsBaseComponent.ComponentType.THRUVIA || udthole.Type == clsBaseComponent.ComponentType.PlatedThroughHole)
            {
                feature.InterStratumFeatureType = StringEnum.GetStringValue(EDMDInterStratumFeatureTypeEnum.PlatedCutout);
            }
            else
            {
                feature.InterStratumFeatureType = StringEnum.GetStringValue(EDMDInterStratumFeatureTypeEnum.Cutout);
            }
            // A null or empty sketch id leaves the property list untouched; see SetSketchId.
            feature.SetSketchId(((clsHole)udthole).SWSketchId);
            return feature;
        }
        #region constructors
        public EDMDInterStratumFeature()
        {

        }

        public EDMDInterStratumFeature(string id, string shape, string featType)
        {
            this.id = id;
            this.ShapeElement = shape;
            this.InterStratumFeatureType = featType;
        }
        #endregion

        /// <summary>
        /// Stores the sketch id in the "SWSketchId" user property and updates an existing one
        /// rather than adding a second. Null or empty ids are ignored, so a stored value is never
        /// cleared here.
        /// </summary>
        public void SetSketchId(string id)
        {
            if (String.IsNullOrEmpty(id))
                return;
                
            EDMDUserProperty prop = GetPropertyByName("SWSketchId",this.UserProperty);
            if (prop != null)
            {
                prop.SetValue(id);
            }
            else
            {
                AddProperty("SWSketchId", id, "MCAD");
            }
        }

        /// <summary>
        /// Returns "" rather than null when no "SWSketchId" property exists, so callers can test
        /// the result with String.IsNullOrEmpty.
        /// </summary>
        public string GetSketchId()
        {
            EDMDUserProperty prop = GetPropertyByName("SWSketchId", this.UserProperty);
            if (prop != null)
            {
                return prop.GetValue();
            }
            else
            {
                return "";
            }
        }
    }


    [EDMDType("foundation", "EDMDInterStratumFeature")]
    public class EDMDInterStratumFeature5 : EDMDInterStratumFeature
    {
        
    }



    [EDMDType("pdm", "EDMDInterStratumFeature")]
    public class EDMDInterStratumFeature9 : EDMDInterStratumFeature5
    {
    }

    [EDMDType("pdm", "EDMDStratumTechnology")]
    public class EDMDStratumTechnology : EDMDExtensibleObject
    {
        #region Enumerators
        public enum LayerPositionTypeEnum
        {
	
	  [StringValue("Primary")]Primary,
	  [StringValue("Secondary")]Secondary,
	  [StringValue("All")]All,
	  [StringValue("External")]External,
	  [StringValue("Internal")]Internal
        }
        public enum LayerPurposeEnum
        {
	
	  [StringValue("SolderMask")]SolderMask,
	  [StringValue("SolderPaste")]SolderPaste,
	  [StringValue("SilkScreen")]SilkScreen,
	  [StringValue("GenericLayer")]GenericLayer,
	  [StringValue("Glue")]Glue,
	  [StringValue("GlueMask")]GlueMask,
	  [StringValue("PasteMask")]PasteMask,
	  [StringValue("OtherSignal")]OtherSignal,
	  [StringValue("LandsOnly")]LandsOnly,
	  [StringValue("PowerOrGround")]PowerOrGround,
	  [StringValue("EmbeddedPassiveCapacitorDielectric")]EmbeddedPassiveCapacitorDielectric,
	  [StringValue("EmbeddedPassiveResistor")]EmbeddedPassiveResistor
        }
        public enum TechnologyTypeEnum
        {
	
	  [StringValue("Design")]Design,
	  [StringValue("Documentation")]Documentation
        }
        #endregion


        #region XML specification attributes
        [EDMDElement("pdm")]
        public string TechnologyType;
        [EDMDElement("pdm")]
        public string LayerPurpose;
        [EDMDElement("pdm")]
        public string LayerPositionType;
        #endregion

        #region constructors
        public EDMDStratumTechnology()
        {

        }
        #endregion
        /// <summary>
        /// A dielectric technology is a Design layer positioned Internal with purpose GenericLayer;
        /// EDMDStratum.IsDielectric relies on that GenericLayer purpose to recognise it.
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
        /// Position is chosen by layer number, with the top index tested first. For maxLayerNo 3,
        /// layer 0 is Primary, layers 1 and 2 are Internal and layer 3 is Secondary. With
        /// maxLayerNo 0, the single layer 0 becomes Secondary rather than Primary because of that
        /// order.
        /// </summary>
        public static EDMDStratumTechnology CreateConductive(string id, int layerNo, int maxLayerNo)
        {
            EDMDStratumTechnology tech = new EDMDStratumTechnology();
            tech.id = id;
            tech.TechnologyType = StringEnum.GetStringValue(TechnologyTypeEnum.Design);
            if (layerNo == maxLayerNo)
            {
                tech.LayerPositionType = StringEnum.GetStringValue(LayerPositionTypeEnum.Secondary);
            }
            else if (layerNo == 0)
            {
                tech.LayerPositionType = StringEnum.GetStringValue(LayerPositionTypeEnum.Primary);
            }
            else
            {
                tech.LayerPositionType = StringEnum.GetStringValue(LayerPositionTypeEnum.Internal);
            }
            // Every conductive layer gets purpose OtherSignal, which is not GenericLayer, so
            // IsDielectric reports it as a conductor.
            tech.LayerPurpose = StringEnum.GetStringValue(LayerPurposeEnum.OtherSignal);
            return tech;
        }
    }

    [XmlInclude(typeof(EDMDStratum5))]
    [XmlInclude(typeof(EDMDStratum9))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDStratum : EDMDExtensibleObject
    {
        #region Enumerators
        public enum EDMDStratumSurfaceDesignationEnum
        {
	
	  /// <summary>
	  /// The member names and their strings differ: TopSurface writes "PrimarySurface", MidSurface
	  /// writes "AverageSurface" and BottomSurface writes "SecondarySurface", and OnBottomSurface
	  /// compares against that last string.
	  /// </summary>
	  [StringValue("PrimarySurface")]TopSurface,
	  [StringValue("AverageSurface")]MidSurface,
	  [StringValue("SecondarySurface")]BottomSurface
        }
        
        public enum EDMDStratumTypeEnum
        {
	
	  [StringValue("DocumentationLayerStratum")]DocumentationLayerStratum,
	  [StringValue("DesignLayerStratum")]DesignLayerStratum
        }
        #endregion
        /// <summary>
        /// Ids of this stratum's shape elements; AddShapeElement uses the current length to number
        /// the next one.
        /// </summary>
        [EDMDElement("pdm")]
        public string[] ShapeElement;
        [EDMDElement("pdm")]
        public string StratumType;
        [EDMDElement("pdm")]
        public string StratumSurfaceDesignation;
        [EDMDElement("pdm")]
        public string StratumTechnology;

        /// <summary>
        /// Not serialised; the technology object whose id is in StratumTechnology. IsDielectric
        /// reads it and treats a missing object as dielectric.
        /// </summary>
        [XmlIgnore]
        public EDMDStratumTechnology StratumTechnologyObj;

        [XmlIgnore]
        public EDMDShapeElement ShapeElementObj;

        /// <summary>
        /// Not serialised; filled by GetItemInstanceObj and needed by IsTraceLayer and IsPadsLayer,
        /// which both return false while it is null.
        /// </summary>
        [XmlIgnore]
        public EDMDItemInstance ItemInstanceObj;

        /// <summary>
        /// Looks up an item through GetItemByShapeId with this stratum's id, then takes element 0
        /// of GetItemInstancesByItemName for that item's id. ItemInstanceObj stays unchanged when
        /// no item is found.
        /// </summary>
        public void GetItemInstanceObj(EDMDItem[] items)
        {
            EDMDItem item = GetItemByShapeId(this.id, items);
            if (item != null)
            {
                ItemInstanceObj = GetItemInstancesByItemName(item.id, items)[0];
            }
        }

        public bool IsTraceLayer()
        { 
            // Compares the instance's object name exactly, so only these two spellings count as
            // trace layers.
            return ItemInstanceObj!=null && (ItemInstanceObj.InstanceName.ObjectName == "ETCH_BOTTOM" || ItemInstanceObj.InstanceName.ObjectName == "ETCH_TOP");
        }

        public bool IsPadsLayer()
        {
            return ItemInstanceObj != null && (ItemInstanceObj.InstanceName.ObjectName == "PAD_BOTTOM" || ItemInstanceObj.InstanceName.ObjectName == "PAD_TOP");
        }

        /// <summary>
        /// Keeps the bound as a user property named EDMDName("ECADSYSTEM","LOWERBOUND"), created on
        /// the first call and overwritten later. The text comes from double.ToString, and
        /// GetLowerBound parses it back with Double.Parse, both under the current culture.
        /// </summary>
        public void SetLowerBound(double lBound)
        {
            EDMDUserProperty prop = GetPropertyByName("LOWERBOUND", UserProperty);
            if (prop == null)
            {
                prop = new EDMDUserSimpleProperty10(false, false, new EDMDName("ECADSYSTEM","LOWERBOUND"),lBound.ToString());
                Common.AddItem<EDMDUserProperty>(ref UserProperty, prop, "", false);    
            }
            else { 
                prop.SetValue(lBound.ToString());
            }
        }

        public void SetUpperBound(double uBound)
        {
            EDMDUserProperty prop = GetPropertyByName("UPPERBOUND", UserProperty);
            if (prop == null)
            {
                prop = new EDMDUserSimpleProperty10(false, false, new EDMDName("ECADSYSTEM", "UPPERBOUND"), uBound.ToString());
                Common.AddItem<EDMDUserProperty>(ref UserProperty, prop, "", false);
            }
            else
            {
                prop.SetValue(uBound.ToString());
            }
        }

        /// <summary>
        /// Bound lookup order: the LOWERBOUND user property, then the lower bound of the linked
        /// shape element's curve set, then 0. A stratum with neither, or with a curve set whose
        /// bound is missing or unparsable, reports 0.
        /// </summary>
        public double GetLowerBound()
        {
            EDMDUserProperty prop = GetPropertyByName("LOWERBOUND", UserProperty);
            if (prop != null)
            {
                return Double.Parse(prop.GetValue());
            }
            else
            { 
                EDMDCurveSet2d cs = this.GetCurveSet();
                if (cs != null)
                {
                    return cs.GetLowerBound();
                }
            }
            return 0;
        }

        /// <summary>
        /// Uses the same lookup order as GetLowerBound with UPPERBOUND, and also falls back to 0.
        /// </summary>
        public double GetUpperBound()
        {
            EDMDUserProperty prop = GetPropertyByName("UPPERBOUND", UserProperty);
            if (prop != null)
            {
                return Double.Parse(prop.GetValue());
            }
            else
            {
                EDMDCurveSet2d cs = this.GetCurveSet();
                if (cs != null)
                {
                    return cs.GetUpperBound();
                }
            }
            return 0;
        }

        public void AddShapeId(string shapeId)
        {
            Common.AddItem<string>(ref this.ShapeElement, shapeId, "", false);
        }

        /// <summary>
        /// Creates another shape element for this stratum, numbered by how many shape ids it
        /// already has: stratum "LAYER_2" with one id gets "LAYER_2_1". The bounds are read before
        /// ShapeElementObj is replaced, so without bound properties they come from the previous
        /// element's curve set. The element, and its curve set when withCurveSet is true, are also
        /// passed to the body's ShapeElement and CurveSet2d5 arrays.
        /// </summary>
        public void AddShapeElement(EDMDDataSetBody body, EDMDBase.UnitsEnum units, clsBaseComponent comp, bool withCurveSet = true)
        {
            int n = 0;
            if (this.ShapeElement != null)
                n = this.ShapeElement.Length;
            ShapeElementObj = EDMDShapeElement.Create(this.id + "_" + n.ToString(), this.GetLowerBound(), this.GetUpperBound(), units, withCurveSet);
            // The component name is written into the element's description in the form NET="name".
            ShapeElementObj.Description = "NET=\"" + comp.Name + "\"";
            Common.AddItem<string>(ref this.ShapeElement, ShapeElementObj.id, "", false);
            Common.AddItem<EDMDShapeElement>(ref body.ShapeElement, ShapeElementObj, "", false);
            if (ShapeElementObj.DefiningShapeCurveSetObj != null)
            {
                Common.AddItem<EDMDCurveSet2d>(ref body.CurveSet2d5, ShapeElementObj.DefiningShapeCurveSetObj, "", false);
            }
        }

        /// <summary>
        /// Only the object link is used and the ids in ShapeElement are not resolved here, so a
        /// stratum whose ShapeElementObj was never set yields null.
        /// </summary>
        public EDMDCurveSet2d GetCurveSet()
        {
            if (ShapeElementObj != null)
            {
                return ShapeElementObj.DefiningShapeCurveSetObj;
            }
            return null;
        }


        /// <summary>
        /// Strips "LAYER_" and parses the rest, so "LAYER_7" gives 7, while "TOP" or a null id
        /// gives -1. Replace removes the text wherever it occurs, so "X_LAYER_3" becomes "X_3" and
        /// also gives -1.
        /// </summary>
        public int GetLayerNo()
        {
            int ret = -1;
            if (this.id != null)
            {
                if (int.TryParse(this.id.Replace("LAYER_", ""), out ret))
                {
                    return ret;
                }
            }
            return -1;
        }

        public bool OnBottomSurface()
        {
            return this.StratumSurfaceDesignation == StringEnum.GetStringValue(EDMDStratumSurfaceDesignationEnum.BottomSurface);
        }

        /// <summary>
        /// Without a technology object the stratum counts as dielectric; with one, only the
        /// GenericLayer purpose does, which CreateDielectric sets and CreateConductive does not.
        /// </summary>
        public bool IsDielectric()
        {
            bool ret = false;
            if (this.StratumTechnologyObj != null)
            {
                ret = this.StratumTechnologyObj.LayerPurpose == StringEnum.GetStringValue(EDMDStratumTechnology.LayerPurposeEnum.GenericLayer);
            }
            else
            {
                ret = true;
            }
            return ret;
        }

        /// <summary>
        /// Sets the layer to INSULATOR or Conductor from IsDielectric, and its height to upper
        /// minus lower bound converted from unitsIn to metric; bounds 0.1 and 0.135 give 0.035
        /// before conversion. An unnamed stratum gets clsLanguage.langStr(1501) plus the one-based
        /// layer number, so layerNo 0 ends in " 1".
        /// </summary>
        public clsLayer ToUDTLayer(int layerNo, EDMDBase.UnitsEnum unitsIn)
        {
            clsLayer retLayer = new clsLayer();
            if (IsDielectric())
            {
                retLayer.type = clsLayer.layerType.INSULATOR;
            }
            else
            {
                retLayer.type = clsLayer.layerType.Conductor;
            }
            retLayer.height = EDMDBase.ConvertUnits(GetUpperBound() - GetLowerBound(), unitsIn, EDMDBase.UnitsEnum.Metric);
            retLayer.number = layerNo;
            if (String.IsNullOrEmpty(this.Name))
            {
                retLayer.name = cwLanguage.clsLanguage.langStr(1501) + " " + (layerNo + 1).ToString();
            }
            else
            {
                retLayer.name = this.Name;
            }
            return retLayer;
        }
        #region constructors
        public EDMDStratum()
        {

        }

        /// <summary>
        /// Builds a conductive stratum linked to technology "TECH_"+id and to shape element
        /// "SHAPE_"+id, whose curve set "SHAPE_"+id+"_CURVESET" carries zMin and zMax. Layer 0 and
        /// below get BottomSurface and every higher layer gets TopSurface. The empty shapeElement
        /// passed to the constructor adds nothing, so the new element's id is the only shape id
        /// listed.
        /// </summary>
        public static EDMDStratum CreateConductiveStratum(string id, int layerNo, int maxLayerNo, double zMin, double zMax, EDMDBase.UnitsEnum units, string name)
        {
            EDMDStratumSurfaceDesignationEnum surfaceType = EDMDStratumSurfaceDesignationEnum.BottomSurface;
            if (layerNo > 0)
            {
                surfaceType = EDMDStratumSurfaceDesignationEnum.TopSurface;
            }
			
            EDMDStratum stratum = new EDMDStratum5(id, "", StringEnum.GetStringValue(EDMDStratumTypeEnum.DesignLayerStratum), StringEnum.GetStringValue(surfaceType));
            stratum.StratumTechnologyObj = EDMDStratumTechnology.CreateConductive("TECH_"+id, layerNo, maxLayerNo);
            stratum.StratumTechnology = stratum.StratumTechnologyObj.id;
            stratum.ShapeElementObj = EDMDShapeElement.Create("SHAPE_"+id, zMin, zMax, units,true);
            Common.AddItem<string>(ref stratum.ShapeElement, stratum.ShapeElementObj.id, "", false);
            stratum.Name = name;
            return stratum;
        }

        /// <summary>
        /// Built the same way as CreateConductiveStratum except for the dielectric technology; here
        /// layerNo only chooses the surface designation and maxLayerNo is not read.
        /// </summary>
        public static EDMDStratum CreateDielectricStratum(string id, int layerNo, int maxLayerNo, double zMin, double zMax, EDMDBase.UnitsEnum units, string name)
        {
            EDMDStratumSurfaceDesignationEnum surfaceType = EDMDStratumSurfaceDesignationEnum.BottomSurface;
            if (layerNo > 0)
            {
                surfaceType = EDMDStratumSurfaceDesignationEnum.TopSurface;
            }

            EDMDStratum stratum = new EDMDStratum5(id, "", StringEnum.GetStringValue(EDMDStratumTypeEnum.DesignLayerStratum), StringEnum.GetStringValue(surfaceType));
            stratum.StratumTechnologyObj = EDMDStratumTechnology.CreateDielectric("TECH_" + id);
            stratum.StratumTechnology = stratum.StratumTechnologyObj.id;
            stratum.ShapeElementObj = EDMDShapeElement.Create("SHAPE_" + id, zMin, zMax, units, true);
            Common.AddItem<string>(ref stratum.ShapeElement, stratum.ShapeElementObj.id, "", false);
            stratum.Name = name;
            return stratum;
        }

        /// <summary>
        /// A null or empty shapeElement adds nothing, so ShapeElement stays null until a shape id
        /// is added.
        /// </summary>
        public EDMDStratum(string id, string shapeElement,string stratumType, string surfaceDesignation )
        {
            this.id =  id;
            if (!String.IsNullOrEmpty(shapeElement))
                Common.AddItem<string>(ref this.ShapeElement, shapeElement, "", false);
            this.StratumType = stratumType;
            this.StratumSurfaceDesignation = surfaceDesignation;
        }
        #endregion

    }


    [EDMDType("foundation", "EDMDStratum")]
    public class EDMDStratum5 : EDMDStratum
    {
        public EDMDStratum5()
        { 
        
        }

        public EDMDStratum5(string id, string shapeElement, string stratumType, string surfaceDesignation) : base(id,shapeElement,stratumType,surfaceDesignation)
        {

        }
        
    }

    [EDMDType("pdm", "EDMDStratum")]
    public class EDMDStratum9 : EDMDStratum5
    {
    }

    [XmlInclude(typeof(EDMDCurveSet2d4))]
    [XmlInclude(typeof(EDMDCurveSet2d5))]
    [XmlInclude(typeof(EDMDCurveSet2d6))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDCurveSet2d : EDMDExtensibleObject
    {
        /// <summary>
        /// The lower and upper bounds give the z extent of the 2D outline; GetLowerBound and
        /// GetUpperBound parse their Value strings.
        /// </summary>
        [EDMDElement("pdm")]
        public string ShapeDescriptionType;
        [EDMDElement("d2")]
        public EDMDLengthProperty LowerBound;
        [EDMDElement("d2")]
        public EDMDLengthProperty UpperBound;
        /// <summary>
        /// Ids of the geometry that forms the outline, either composite curve ids or individual
        /// curve ids; see AddCompositeCurves.
        /// </summary>
        [EDMDElement("d2")]
        public string[] DetailedGeometricModelElement;

        #region constructors

        public EDMDCurveSet2d()
        {
        }

        #endregion

        /// <summary>
        /// Returns 0 when LowerBound is null or its text does not parse, because TryParse sets ret
        /// to 0 on failure; the property's units are not applied.
        /// </summary>
        public double GetLowerBound()
        {
            double ret = 0;
            if (LowerBound != null)
            {
                Double.TryParse(LowerBound.Value, out ret);
            }
            return ret;
        }

        public double GetUpperBound()
        {
            double ret = 0;
            if (UpperBound != null)
            {
                Double.TryParse(UpperBound.Value, out ret);
            }
            return ret;
        }

        /// <summary>
        /// Passes each id to Common.AddItem in array order; a null array does nothing.
        /// </summary>
        public void AddCompositeCurves(string[] curves)
        {
            if (curves != null)
            {
                foreach (string str in curves)
                {
                    Common.AddItem<string>(ref DetailedGeometricModelElement, str, "", false);
                }
            }
        }

        /// <summary>
        /// With useCompositeCurves the outline refers to each composite curve by its id; otherwise
        /// it lists the member curve ids directly. Two composite curves of 3 and 4 curves give 2
        /// entries in the first case and 7 in the second. When flattening, a composite curve with a
        /// null Curve array adds nothing.
        /// </summary>
        public void AddCompositeCurves(EDMDCompositeCurve[] curves,bool useCompositeCurves)
        {
            if (curves != null)
            {
                foreach (EDMDCompositeCurve cc in curves)
                {
                    if (useCompositeCurves)
                    { 
                        Common.AddItem<string>(ref DetailedGeometricModelElement, cc.id, "", false);
                    }
                    else
                    {
                        if (cc.Curve != null)
                        {
                            foreach (string s in cc.Curve)
                            {
                                Common.AddItem<string>(ref DetailedGeometricModelElement, s, "", false);
                            }
                        }
                    }
                }
            }
        }
    }



    /// <summary>
    /// Carries the "external" EDMDType pair; the foundation and d2 subclasses below only forward to
    /// these constructors.
    /// </summary>
    [EDMDType("external", "EDMDCurveSet2d")]
    public class EDMDCurveSet2d4 : EDMDCurveSet2d
    {
        #region constructors
        public EDMDCurveSet2d4()
        {

        }

        public EDMDCurveSet2d4(string id, string shapeDescriptionType, double lowerBound, double upperBound, EDMDBase.UnitsEnum units, string[] elements)
        {
            this.id = id;
            this.ShapeDescriptionType = shapeDescriptionType;
            
            this.LowerBound = new EDMDLengthProperty(lowerBound, units);
            this.UpperBound = new EDMDLengthProperty(upperBound, units);
            // The caller's array itself is stored, not a copy, so later changes to it show up in
            // this curve set.
            this.DetailedGeometricModelElement = elements;
        }

        public EDMDCurveSet2d4(string id, string shapeDescriptionType, double lowerBound, double upperBound, EDMDBase.UnitsEnum units, EDMDCompositeCurve[] elements, bool useCompositeCurves)
        {
            this.id = id;
            this.ShapeDescriptionType = shapeDescriptionType;

            this.LowerBound = new EDMDLengthProperty(lowerBound, units);
            this.UpperBound = new EDMDLengthProperty(upperBound, units);
            // Uses the same id selection as AddCompositeCurves(EDMDCompositeCurve[], bool),
            // starting from an element list that is still null.
            if (elements != null)
            {
                foreach (EDMDCompositeCurve cc in elements)
                {
                    if (useCompositeCurves)
                    {
                        Common.AddItem<string>(ref DetailedGeometricModelElement, cc.id, "", false);
                    }
                    else
                    {
                        if (cc.Curve != null)
                        {
                            foreach (string s in cc.Curve)
                            {
                                Common.AddItem<string>(ref DetailedGeometricModelElement, s, "", false);
                            }
                        }
                    }
                }
            }

        }
        #endregion
    }

    [EDMDType("foundation", "EDMDCurveSet2d")]
    public class EDMDCurveSet2d5 : EDMDCurveSet2d4
    {

        #region constructors
        public EDMDCurveSet2d5()
        { 
        }

        public EDMDCurveSet2d5(string id, string shapeDescriptionType, double lowerBound, double upperBound, EDMDBase.UnitsEnum units, string[] elements) : base(id, shapeDescriptionType, lowerBound, upperBound, units, elements)
        {

        }

        public EDMDCurveSet2d5(string id, string shapeDescriptionType, double lowerBound, double upperBound, EDMDBase.UnitsEnum units, EDMDCompositeCurve[] elements, bool useCompositeCurves) : base(id, shapeDescriptionType, lowerBound, upperBound, units, elements,useCompositeCurves)
        {

        }
        #endregion
    }

    /// <summary>
    /// Carries the "d2" EDMDType pair, the same prefix the base class uses on its bound and
    /// geometry element fields.
    /// </summary>
    [EDMDType("d2", "EDMDCurveSet2d")]
    public class EDMDCurveSet2d6 : EDMDCurveSet2d5
    {
        #region constructors

        public EDMDCurveSet2d6(string id, string shapeDescriptionType, double lowerBound, double upperBound, EDMDBase.UnitsEnum units, string[] elements) : base(id, shapeDescriptionType, lowerBound, upperBound, units, elements)
        {

        }

        public EDMDCurveSet2d6(string id, string shapeDescriptionType, double lowerBound, double upperBound, EDMDBase.UnitsEnum units, EDMDCompositeCurve[] elements, bool useCompositeCurves) : base(id, shapeDescriptionType, lowerBound, upperBound, units, elements,useCompositeCurves)
        {

        }

    
        public EDMDCurveSet2d6()
        {
        }

        #endregion
    }
}
