/*
 * Models the EDMD item instance, keep-in and keep-out constraints, identifiers, assembly
 * components, shape elements and functional shapes. Most of these have subclasses tagged for the
 * foundation and pdm namespaces and registered through XmlInclude. An item instance places an
 * item: under the EDMD30 schema version its location, rotation and side are stored as named user
 * properties, while other versions store them in a Transformation object. The getters read the
 * Transformation whenever one exists. Change notes and revision status are looked up from an
 * EDMDChanges set for items matched by instance name, with the parent set through SetParent as the
 * fallback. Keep constraints and the SIDE property map to cwUDTDEF component types and routing
 * layers.
 */
using System;
using System.Linq.Expressions;
using System.Xml.Serialization;

namespace EDMD30
{
    /// <summary>
    /// Base type for serialization: the XmlInclude attributes let XmlSerializer accept both
    /// namespace-tagged subclasses wherever EDMDItemInstance is declared, and AnonymousType with
    /// IncludeInSchema false keeps this base out of generated schema.
    /// </summary>
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    [XmlInclude(typeof(EDMDItemInstance5))]
    [XmlInclude(typeof(EDMDItemInstance9))]
    public class EDMDItemInstance : EDMDBase
    {
        /// <summary>
        /// Reference to the placed item, held as a string and set from the item argument of every
        /// constructor except the parameterless one.
        /// </summary>
        [EDMDElement("pdm")] public string Item;
        /// <summary>
        /// Named user properties such as XLOC, YLOC, ROTATION and SIDE, all stored as text; helpers
        /// append through EDMD.Common.AddItem, which takes the array by ref so it can be
        /// reassigned.
        /// </summary>
        [EDMDElement("UserProperty", "foundation")] public EDMDUserProperty[] UserProperty;
        /// <summary>
        /// Set by the constructors from a scope and name; GetDefaultBoardInstance renames its
        /// ObjectName for non-EDMD30 output.
        /// </summary>
        [EDMDElement("pdm")] public EDMDName InstanceName;

        /// <summary>
        /// Filled with the reference designator only on the non-EDMD30 path of the full component
        /// constructor.
        /// </summary>
        [EDMDElement("foundation")] public string Name;
        /// <summary>
        /// Placement used for schema versions other than EDMD30; SetX, SetY and SetRotation create
        /// it lazily, and when it is present the getters read it instead of the XLOC, YLOC,
        /// ROTATION and SIDE properties.
        /// </summary>
        [EDMDElement("pdm")] public EDMDTransformation Transformation;
        /// <summary>
        /// Backed by the ICMIDX_ATTRIBUTE_HOLE_ASSOCIATED_PART user property and excluded from XML,
        /// so the value is only written once, inside UserProperty.
        /// </summary>
        [XmlIgnore]
        public string AssociatedPart
        {
            get
            {
                // A missing property reads as an empty string rather than null.
                string val = "";
                EDMDUserProperty prop = GetPropertyByName("ICMIDX_ATTRIBUTE_HOLE_ASSOCIATED_PART", UserProperty);
                if (prop != null) val = prop.GetValue();
                return val;
            }
            set
            {
                string val = value;
                EDMDUserProperty prop = GetPropertyByName("ICMIDX_ATTRIBUTE_HOLE_ASSOCIATED_PART", UserProperty);
                // Null or empty input is stored as BOARD, so after any set the getter never
                // returns empty; setting "" and then reading gives BOARD.
                if (string.IsNullOrEmpty(val))
                    val = "BOARD";
                // The first set creates the property under the fixed MCAD scope; later sets
                // overwrite the value in place, so no duplicate entry is appended.
                if (prop == null)
                {
                    prop = new EDMDUserSimpleProperty10(false, false,
                        new EDMDName("MCAD", "ICMIDX_ATTRIBUTE_HOLE_ASSOCIATED_PART"), val);
                    EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty, prop, "", false);
                }
                else
                {
                    prop.SetValue(val);
                }
            }
        }

        /// <summary>
        /// For EDMD30 the coordinate is written as XLOC text via double.ToString, updating an
        /// existing entry or appending one under scope. Other versions ignore scope and write into
        /// Transformation instead. SetY and SetRotation follow the same pattern.
        /// </summary>
        public void SetX(double x, string scope, Namespaces.EDMDSchemaVersion ver)
        {
            if (ver == Namespaces.EDMDSchemaVersion.EDMD30)
            {
                EDMDUserProperty prop = GetPropertyByName("XLOC", UserProperty);
                if (prop != null) prop.SetValue(x.ToString());
                else
                {
                    prop = new EDMDUserSimpleProperty10(false, false,
                        new EDMDName(scope, "XLOC"), x.ToString());
                    EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty, prop, "", false);
                }
            }
            else
            {
                // Created on first use so that a later GetX takes the Transformation branch.
                if (Transformation == null) Transformation = new EDMDTransformation();
                Transformation.SetX(x);
            }
        }
        public void SetY(double y, string scope, Namespaces.EDMDSchemaVersion ver)
        {
            if (ver == Namespaces.EDMDSchemaVersion.EDMD30)
            {
                EDMDUserProperty prop = GetPropertyByName("YLOC", UserProperty);
                if (prop != null) prop.SetValue(y.ToString());
                else
                {
                    prop = new EDMDUserSimpleProperty10(false, false,
                        new EDMDName(scope, "YLOC"), y.ToString());
                    EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty, prop, "", false);
                }
            }
            else
            {
                if (Transformation == null) Transformation = new EDMDTransformation();
                Transformation.SetY(y);
            }
        }
        /// <summary>
        /// side and units matter only on the non-EDMD30 path, where Transformation.SetRotation
        /// receives them; the EDMD30 path stores the raw rotation number as the ROTATION property
        /// without any unit handling.
        /// </summary>
        public void SetRotation(double rotation, string scope, string side,
            EDMDBase.AngularUnitsEnum units,
            Namespaces.EDMDSchemaVersion ver)
        {
            if (ver == Namespaces.EDMDSchemaVersion.EDMD30)
            {
                EDMDUserProperty prop = GetPropertyByName("ROTATION", UserProperty);
                if (prop != null) prop.SetValue(rotation.ToString());
                else
                {
                    prop = new EDMDUserSimpleProperty10(false, false,
                        new EDMDName(scope, "ROTATION"), rotation.ToString());
                    EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty, prop, "", false);
                }
            }
            else
            {
                if (Transformation == null) Transformation = new EDMDTransformation();
                Transformation.SetRotation(rotation, side, units);
            }
        }
        public bool IsPlaced()
        {
            string p = GetPropertyValueByName("PLACED", UserProperty); return true;
        }
        /// <summary>
        /// Reads Transformation when it exists, whatever the schema version; otherwise parses the
        /// XLOC property. Either way ConvertUnits converts the number from unitsIn to unitsOut. An
        /// instance built only through properties therefore reads XLOC, and GetY behaves the same
        /// with YLOC.
        /// </summary>
        public double GetX(EDMDBase.UnitsEnum unitsIn, EDMDBase.UnitsEnum unitsOut)
        {
            if (Transformation != null) return ConvertUnits(Transformation.GetX(), unitsIn, unitsOut);
            return ConvertUnits(StringToDouble(GetPropertyValueByName("XLOC", UserProperty)), unitsIn, unitsOut);
        }
        public double GetY(EDMDBase.UnitsEnum unitsIn, EDMDBase.UnitsEnum unitsOut)
        {
            if (Transformation != null) return ConvertUnits(Transformation.GetY(), unitsIn, unitsOut);
            return ConvertUnits(StringToDouble(GetPropertyValueByName("YLOC", UserProperty)), unitsIn, unitsOut);
        }
        /// <summary>
        /// Returns the Transformation side when one exists, otherwise the SIDE property text;
        /// GetRotation compares this result with BOTTOM.
        /// </summary>
        public string GetSide()
        {
            if (Transformation != null) return Transformation.GetSide();
            return GetPropertyValueByName("SIDE", UserProperty);
        }
        /// <summary>
        /// Normalises degrees into the range from 0 inclusive to 360 exclusive by adding or
        /// removing whole turns: -90 becomes 270, and 725 becomes 365 and then 5.
        /// </summary>
        private double GetAbsRotation(double rotation)
        {
            while (rotation < 0) rotation += 360;
            while (rotation >= 360) rotation -= 360;
            return rotation;
        }
        /// <summary>
        /// With a Transformation, the rotation is read in degrees and normalised; if
        /// EDMDMain.rotateBottomComponents is set and the side is BOTTOM, it is also turned by 180.
        /// For example, -90 normalises to 270 and becomes 90 on the bottom. Without a
        /// Transformation, the ROTATION property is parsed and negated for bottom parts, with no
        /// normalising.
        /// </summary>
        public double GetRotation(EDMDBase.AngularUnitsEnum unitsOut)
        {
            double rot = 0;
            if (Transformation != null)
            {
                rot = Transformation.GetRotation(EDMDBase.AngularUnitsEnum.Degs);
                rot = GetAbsRotation(rot);
                if (EDMDMain.rotateBottomComponents)
                {
                    if (this.GetSide() == "BOTTOM")
                    {
                        // Subtracting or adding 180 keeps the result inside 0 to 360: 90 becomes
                        // 270, and 270 becomes 90.
                        if (rot >= 180) rot -= 180;
                        else rot += 180;
                    }
                }
            }
            else
            {
                // The property path mirrors bottom parts by sign, so 30 becomes -30, and the
                // result can be negative.
                if (EDMDMain.rotateBottomComponents && this.GetSide() == "BOTTOM")
                    rot = -StringToDouble(GetPropertyValueByName("ROTATION", UserProperty));
                else rot = StringToDouble(GetPropertyValueByName("ROTATION", UserProperty));
            }
            return rot;
            
        }

        /// <summary>
        /// Parent item used as a fallback when no item matches this instance name; as a private
        /// field it is not serialized by XmlSerializer and is only set through SetParent.
        /// </summary>
        private EDMDItem mParentItem;
        public EDMDItemInstance() { }
        /// <summary>
        /// Gathers the items matching this instance name, or only the parent when the lookup
        /// returns null. Returns the first non-empty note that EDMDChanges gives for an item's
        /// Identifier.Number, with response passed through. A null changes set, or no note for any
        /// item, gives an empty string.
        /// </summary>
        public string GetChangeNote(EDMDItem[] items, EDMDChanges changes, bool response)
        {
            string rtn = "";
            if (changes != null)
            {
                EDMDItem[] relatedItems = EDMDItemInstance.GetItemsByInstanceName(this, items);
                if (relatedItems == null && mParentItem != null) EDMD.Common.AddItem<EDMDItem>(ref relatedItems, mParentItem, "", false);
                if (relatedItems != null)
                {
                    foreach (EDMDItem it in relatedItems)
                    {
                        rtn = changes.GetNote(it.Identifier.Number, response);
                        // Stops at the first item that has a note, so item order decides which
                        // note wins when several items have one.
                        if (!string.IsNullOrEmpty(rtn)) break;
                    }
                }
            }
            return rtn;
        }
        /// <summary>
        /// Uses the same parent fallback as GetChangeNote and returns the status of the first
        /// related item whose status is not revstatusNone; if none qualifies, returns
        /// revstatusNone. hasRejections is only ever set to true, when that first status is
        /// revstatusPersisted, so the caller must initialise it and can accumulate it across
        /// instances.
        /// </summary>
        public cwUDTDEF.clsInstance.RevisionStatus GetStatus(EDMDItem[] items, ref bool hasRejections, EDMDChanges changes)
        {
            EDMDItem[] relatedItems = EDMDItemInstance.GetItemsByInstanceName(this, items);
            if (relatedItems == null && GetParent() != null) EDMD.Common.AddItem<EDMDItem>(ref relatedItems, GetParent(), "", false);
            if (relatedItems != null)
            {
                foreach (EDMDItem it in relatedItems)
                {
                    // Once an item has a status, later items are not examined, so a persisted
                    // status on a later item does not set hasRejections.
                    if (it.GetInstanceStatus(changes) != cwUDTDEF.clsInstance.RevisionStatus.revstatusNone)
                    {
                        if (it.GetInstanceStatus(changes) == cwUDTDEF.clsInstance.RevisionStatus.revstatusPersisted)
                            hasRejections = true;

                        return it.GetInstanceStatus(changes);
                    }
                }
            }
            return cwUDTDEF.clsInstance.RevisionStatus.revstatusNone;
        }
        /// <summary>
        /// Updates an existing STRATUMNAME property or appends one under scope, so repeated calls
        /// keep a single entry.
        /// </summary>
        public void SetStratumName(string stratumName, string scope)
        {
            EDMDUserProperty prop = GetPropertyByName("STRATUMNAME", UserProperty);
            if (prop != null) prop.SetValue(stratumName);
            else
            {
                prop = new EDMDUserSimpleProperty10(false, false,
                    new EDMDName(scope, "STRATUMNAME"), stratumName);
                EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty, prop, "", false);
            }
        }
        public string GetStratumName()
        {
            string val = GetPropertyValueByName("STRATUMNAME", UserProperty);
            return val;
        }
        /// <summary>
        /// The parent is consulted by GetChangeNote and GetStatus only when the name lookup finds
        /// no items.
        /// </summary>
        public void SetParent(EDMDItem item)
        {
            mParentItem = item;
        }
        public EDMDItem GetParent()
        {
            return mParentItem;
        }
        /// <summary>
        /// Board instance named after boardInfo.ToString() in the given scope, with no user
        /// properties.
        /// </summary>
        public EDMDItemInstance(string item,
            EDMDMain.EDMDBoardInfo boardInfo,
            string scope)
        {
            Item = item;
            InstanceName = new EDMDName(scope, boardInfo.ToString());
        }
        /// <summary>
        /// Minimal constructor that the other constructors chain to before adding properties;
        /// UserProperty is left unset.
        /// </summary>
        public EDMDItemInstance(string item, EDMDName name)
        {
            Item = item;
            InstanceName = name;
        }
        /// <summary>
        /// Full component constructor; onTop false maps to side BOTTOM. For EDMD30 it appends
        /// MIRROR, REFDES, PARTNUM, PKGNAME, SIDE and MNTOFFSET, after which the setters append
        /// XLOC, YLOC and ROTATION. For other versions only Name is set to refdes, and the
        /// placement and side go into Transformation.
        /// </summary>
        public EDMDItemInstance(string item,
            EDMDName name,
            double xLoc,
            double yLoc,
            double rotation,
            int mirror,
            string refdes,
            string partnum,
            string pkgname,
            bool onTop,
            double mntoffset,
            string scope,
            AngularUnitsEnum angUnits,
            Namespaces.EDMDSchemaVersion version)
        {
            string side = "TOP";
            if (onTop == false) side = "BOTTOM";

            Item = item;
            InstanceName = name;

            if (version == Namespaces.EDMDSchemaVersion.EDMD30)
            {
                EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty,
                    new EDMDUserSimpleProperty10(false, false,
                    new EDMDName(scope, "MIRROR"), mirror.ToString()), "", false);
                EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty,
                    new EDMDUserSimpleProperty10(false, false,
                    new EDMDName(scope, "REFDES"), refdes), "", false);
                EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty,
                    new EDMDUserSimpleProperty10(false, false,
                    new EDMDName(scope, "PARTNUM"), partnum), "", false);
                EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty,
                    new EDMDUserSimpleProperty10(false, false,
                    new EDMDName(scope, "PKGNAME"), pkgname), "", false);
                EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty,
                    new EDMDUserSimpleProperty10(false, false,
                    new EDMDName(scope, "SIDE"), side), "", false);
                EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty,
                    new EDMDUserSimpleProperty10(false, false,
                    new EDMDName(scope, "MNTOFFSET"), mntoffset.ToString()), "", false);
            }
            else
            {
                Name = refdes;
            }
            // Placement is set after the version branch, so on EDMD30 XLOC, YLOC and ROTATION
            // follow the six descriptive properties in the array.
            SetX(xLoc, scope, version);
            SetY(yLoc, scope, version);
            SetRotation(rotation, scope, side, angUnits, version);
        }

        /// <summary>
        /// Mounting hole constructor that takes a schema version. Placement goes through the
        /// version-aware setters with the side fixed to TOP. MHNAME and PADSTACK are appended as
        /// user properties for every version.
        /// </summary>
        public EDMDItemInstance(string item,
            EDMDName name,
            double xLoc,
            double yLoc,
            double rotation,
            string scope,
            string mtgHoleName,
            string padstack,
            Namespaces.EDMDSchemaVersion version,
            AngularUnitsEnum angUnits)
            : this(item, name)
        {
            SetX(xLoc, scope, version);
            SetY(yLoc, scope, version);
            SetRotation(rotation, scope, "TOP", angUnits, version);
            EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "MHNAME"), mtgHoleName), "", false);
            EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PADSTACK"), padstack), "", false);
        }

        /// <summary>
        /// Component constructor without a version. It chains to the property-only placement
        /// constructor, so XLOC, YLOC and ROTATION come first, followed by MIRROR, REFDES, PARTNUM,
        /// PKGNAME, SIDE and MNTOFFSET. All of these are user properties, and no Transformation is
        /// made.
        /// </summary>
        public EDMDItemInstance(string item,
            EDMDName name,
            double xLoc,
            double yLoc,
            double rotation,
            int mirror,
            string refdes,
            string partnum,
            string pkgname,
            bool onTop,
            double mntoffset,
            string scope)
            : this(item, name, xLoc, yLoc, rotation, scope)
        {
            string side = "TOP";
            if (onTop == false) side = "BOTTOM";

            EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty,
                new EDMDUserSimpleProperty10(false, false,
                new EDMDName(scope, "MIRROR"), mirror.ToString()), "", false);
            EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty,
                new EDMDUserSimpleProperty10(false, false,
                new EDMDName(scope, "REFDES"), refdes), "", false);
            EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty,
                new EDMDUserSimpleProperty10(false, false,
                new EDMDName(scope, "PARTNUM"), partnum), "", false);
            EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty,
                new EDMDUserSimpleProperty10(false, false,
                new EDMDName(scope, "PKGNAME"), pkgname), "", false);
            EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty,
                new EDMDUserSimpleProperty10(false, false,
                new EDMDName(scope, "SIDE"), side), "", false);
            EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty,
                new EDMDUserSimpleProperty10(false, false,
                new EDMDName(scope, "MNTOFFSET"), mntoffset.ToString()), "", false);
        }

        /// <summary>
        /// Stores placement only as XLOC, YLOC and ROTATION user properties and bypasses the
        /// setters, so no Transformation exists and GetX, GetY and GetRotation read these
        /// properties.
        /// </summary>
        public EDMDItemInstance(string item,
            EDMDName name,
            double xLoc,
            double yLoc,
            double rotation,
            string scope)
            :this (item, name)
        {
            EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty,
                new EDMDUserSimpleProperty10(false, false,
                new EDMDName(scope, "XLOC"), xLoc.ToString()), "", false);
            EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty,
                new EDMDUserSimpleProperty10(false, false,
                new EDMDName(scope, "YLOC"), yLoc.ToString()), "", false);
            EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty,
                new EDMDUserSimpleProperty10(false, false,
                new EDMDName(scope, "ROTATION"), rotation.ToString()), "", false);

        }
        /// <summary>
        /// Mounting hole constructor without a version: the chained constructor stores placement as
        /// properties, then MHNAME and PADSTACK are appended.
        /// </summary>
        public EDMDItemInstance(string item,
            EDMDName name,
            double xLoc,
            double yLoc,
            double rotation,
            string mtgHoleName,
            string padstack,
            string scope)
            :this(item, name, xLoc, yLoc, rotation, scope)
        {
            EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "MHNAME"), mtgHoleName), "", false);
            EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PADSTACK"), padstack), "", false);
        }


        /// <summary>
        /// Builds the board outline instance for boardGeometryItem with exactly two properties,
        /// TYPE set to BOARDOUTLINE and THICKNESS; the array is replaced rather than appended to.
        /// For non-EDMD30 versions the instance name's ObjectName becomes BoardOutline and the
        /// scope is kept.
        /// </summary>
        public static EDMDItemInstance GetDefaultBoardInstance(
            double thickness, EDMDMain.EDMDBoardInfo boardInfo, string boardGeometryItem, string scope, Namespaces.EDMDSchemaVersion version)
        {
            EDMDItemInstance inst = new EDMDItemInstance(boardGeometryItem,
                new EDMDName(scope, boardInfo.ToString()));
            inst.UserProperty = new EDMDUserSimpleProperty10[2];
            inst.UserProperty[0] = new EDMDUserSimpleProperty10(false, false,
                new EDMDName(scope, "TYPE"), "BOARDOUTLINE");
            inst.UserProperty[1] = new EDMDUserSimpleProperty10(false, false,
                new EDMDName(scope, "THICKNESS"), thickness.ToString());
            if (version != Namespaces.EDMDSchemaVersion.EDMD30)
                inst.InstanceName.ObjectName = "BoardOutline";
            return inst;
        }
        /// <summary>
        /// Area-style instance whose fresh three-element array holds exactly TYPE, THICKNESS and
        /// SIDE; the SIDE value feeds GetRoutingLayer.
        /// </summary>
        public EDMDItemInstance(string item,
            EDMDName name,
            string type,
            double thickness,
            string scope,
            string side)
            : this(item, name)
        {
            UserProperty = new EDMDUserSimpleProperty10[3];
            UserProperty[0] = new EDMDUserSimpleProperty10(false, false,
                new EDMDName(scope, "TYPE"), type);
            UserProperty[1] = new EDMDUserSimpleProperty10(false, false,
                new EDMDName(scope, "THICKNESS"), thickness.ToString());
            UserProperty[2] = new EDMDUserSimpleProperty10(false, false,
                new EDMDName(scope, "SIDE"), side);
        }

        /// <summary>
        /// Maps the SIDE property to a routing layer without regard to case, so "bottom" gives
        /// RoutingLayersBottom; a missing, empty or unrecognised side gives RoutingLayersNone.
        /// </summary>
        public cwUDTDEF.clsKeepout.RoutingLayers GetRoutingLayer()
        {
            string side = GetPropertyValueByName("SIDE", UserProperty);
            if (string.IsNullOrEmpty(side)) return cwUDTDEF.clsKeepout.RoutingLayers.RoutingLayersNone;
            switch(side.ToUpper())
            {
                case "ALL" : return cwUDTDEF.clsKeepout.RoutingLayers.RoutingLayersAll;
                case "BOTH" : return cwUDTDEF.clsKeepout.RoutingLayers.RoutingLayersBoth;
                case "BOTTOM" : return cwUDTDEF.clsKeepout.RoutingLayers.RoutingLayersBottom;
                case "INNER" : return cwUDTDEF.clsKeepout.RoutingLayers.RoutingLayersInner;
                case "TOP" : return cwUDTDEF.clsKeepout.RoutingLayers.RoutingLayersTop;
                default : return cwUDTDEF.clsKeepout.RoutingLayers.RoutingLayersNone;
            }
        }

    }

    /// <summary>
    /// Subclass that only adds the foundation namespace EDMDType tag; EDMDItemInstance9 derives
    /// from it with the pdm tag, so both remain EDMDItemInstance to callers.
    /// </summary>
    [EDMDType("foundation", "EDMDItemInstance")]
    public class EDMDItemInstance5 : EDMDItemInstance
    { }
    [EDMDType("pdm", "EDMDItemInstance")]
    public class EDMDItemInstance9 : EDMDItemInstance5
    { }



    /// <summary>
    /// Keep-out constraint whose Purpose text selects a cwUDTDEF component type.
    /// </summary>
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    [XmlInclude(typeof(EDMDKeepOut5))]
    [XmlInclude(typeof(EDMDKeepOut9))]
    public class EDMDKeepOut : EDMDKeepConstraint
    {
        /// <summary>
        /// Fills id, ShapeElement, Purpose and Name, all members inherited through
        /// EDMDKeepConstraint.
        /// </summary>
        public EDMDKeepOut(string id, string name, string purpose, string shapeElement)
        {
            this.id = id;
            this.ShapeElement = shapeElement;
            this.Purpose = purpose;
            this.Name = name;
        }
        public EDMDKeepOut() { }
        /// <summary>
        /// Purpose is matched without regard to case. ROUTE, VIA and TRACE give their own keep-out
        /// types, and TESTPOINT gives the placement keep-out. COMPONENTPLACEMENT, an empty string
        /// and any other text give the plain keep-out; "via", for example, yields
        /// componentTypeViaKeepOut.
        /// </summary>
        public cwUDTDEF.clsBaseComponent.ComponentType ToUDTKeepoutType()
        {
            cwUDTDEF.clsBaseComponent.ComponentType rtn = cwUDTDEF.clsBaseComponent.ComponentType.componentTypeKeepOut;
            if (Purpose != "")
                switch (Purpose.ToUpper())
                {
                    case "ROUTE": rtn = cwUDTDEF.clsBaseComponent.ComponentType.componentTypeRouteKeepOut; break;
                    case "COMPONENTPLACEMENT": rtn = cwUDTDEF.clsBaseComponent.ComponentType.componentTypeKeepOut; break;
                    case "VIA" : rtn = cwUDTDEF.clsBaseComponent.ComponentType.componentTypeViaKeepOut; break;
                    case "TRACE": rtn = cwUDTDEF.clsBaseComponent.ComponentType.componentTypeTraceKeepOut; break;
                    case "TESTPOINT" : rtn = cwUDTDEF.clsBaseComponent.ComponentType.componentTypePlacementKeepOut; break;
                    default : rtn = cwUDTDEF.clsBaseComponent.ComponentType.componentTypeKeepOut; break;
                }
            return rtn;
        }
        /// <summary>
        /// The geometry type of a keep-out is the same as its keep-out type.
        /// </summary>
        public cwUDTDEF.clsBaseComponent.ComponentType ToUDTGeometryType()
        {
            return ToUDTKeepoutType();
        }
    }
    [EDMDType("foundation", "EDMDKeepOut")]
    public class EDMDKeepOut5 : EDMDKeepOut
    { }
    [EDMDType("pdm", "EDMDKeepOut")]
    public class EDMDKeepOut9 : EDMDKeepOut5
    { }


    /// <summary>
    /// Keep-in constraint; unlike a keep-out, it maps only to a route keep-in or a placement group
    /// area.
    /// </summary>
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    [XmlInclude(typeof(EDMDKeepIn5))]
    [XmlInclude(typeof(EDMDKeepIn9))]
    public class EDMDKeepIn : EDMDKeepConstraint
    {
        public EDMDKeepIn() { }
        public EDMDKeepIn(string id, string name, string purpose, string shapeElement)
        {
            this.id = id;
            this.ShapeElement = shapeElement;
            this.Purpose = purpose;
            this.Name = name;
        }
        /// <summary>
        /// ROUTE in any case gives componentTypeRouteKeepIn; every other Purpose, including an
        /// empty one, gives componentTypePlacementGroupArea.
        /// </summary>
        public cwUDTDEF.clsBaseComponent.ComponentType ToUDTKeepoutType()
        {
            cwUDTDEF.clsBaseComponent.ComponentType rtn = cwUDTDEF.clsBaseComponent.ComponentType.componentTypePlacementGroupArea;
            if (Purpose != "" )
                if (Purpose.ToUpper() == "ROUTE") rtn = cwUDTDEF.clsBaseComponent.ComponentType.componentTypeRouteKeepIn;
                else rtn = cwUDTDEF.clsBaseComponent.ComponentType.componentTypePlacementGroupArea;
            return rtn;
        }
        /// <summary>
        /// Same mapping as ToUDTKeepoutType, so the two methods must be kept in step when either
        /// changes.
        /// </summary>
        public cwUDTDEF.clsBaseComponent.ComponentType ToUDTGeometryType()
        {
            cwUDTDEF.clsBaseComponent.ComponentType rtn = cwUDTDEF.clsBaseComponent.ComponentType.componentTypePlacementGroupArea;
            if (Purpose != "" )
                if (Purpose.ToUpper() == "ROUTE") rtn = cwUDTDEF.clsBaseComponent.ComponentType.componentTypeRouteKeepIn;
                else rtn = cwUDTDEF.clsBaseComponent.ComponentType.componentTypePlacementGroupArea;
            return rtn;
        }
    }
    [EDMDType("foundation", "EDMDKeepIn")]
    public class EDMDKeepIn5 : EDMDKeepIn
    { }
    [EDMDType("pdm", "EDMDKeepIn")]
    public class EDMDKeepIn9 : EDMDKeepIn5
    { }

    /// <summary>
    /// Versioned identifier made of Number, Version, Revision and Sequence within SystemScope,
    /// which comes from the EDMDDesignator base.
    /// </summary>
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    [XmlInclude(typeof(EDMDIdentifier5))]
    public class EDMDIdentifier : EDMDDesignator
    {
        [EDMDElement("foundation")] public string ObjectName;
        [EDMDElement("foundation")] public string Number;
        [EDMDElement("foundation")] public int Version;
        [EDMDElement("foundation")] public int Revision;
        [EDMDElement("foundation")] public int Sequence;

        public EDMDIdentifier() { }
        public EDMDIdentifier(string scope, string number, int version, int rev, int sequence)
        {
            this.SystemScope = scope;
            this.Number = number;
            this.Version = version;
            this.Revision = rev;
            this.Sequence = sequence;
        }

        /// <summary>
        /// Copy with Sequence 1, ObjectName PCB and a fixed description marking the changed
        /// version. SystemScope, Number, Version and Revision carry over, while the original
        /// ObjectName and Description are replaced.
        /// </summary>
        public EDMDIdentifier ToNewItem()
        {
            return new EDMDIdentifier(this.SystemScope, this.Number, this.Version, this.Revision, 1)
            {
                ObjectName = "PCB",
                Description = "THIS IS THE CHANGED VERSION"
            };
        }
        /// <summary>
        /// Counterpart of ToNewItem with Sequence 0 and the previous-version description, so the
        /// two results differ only in Sequence and Description.
        /// </summary>
        public EDMDIdentifier ToPredecessorItem()
        {
            return new EDMDIdentifier(this.SystemScope, this.Number, this.Version, this.Revision, 0)
            {
                ObjectName = "PCB",
                Description = "THIS IS THE PREVIOUS VERSION"
            };
        }
        /// <summary>
        /// Turns the identifier into an instance name in the same scope, with Number as its
        /// ObjectName.
        /// </summary>
        public EDMDName ToDeletedInstanceName()
        {
            return new EDMDName()
            {
                SystemScope = this.SystemScope,
                ObjectName = this.Number
            };
        }
    }
    [EDMDType("foundation", "EDMDIdentifier")]
    public class EDMDIdentifier5 : EDMDIdentifier
    { }


    /// <summary>
    /// Assembly component built on an item shape; AssemblyComponentType holds the kind of component
    /// as text.
    /// </summary>
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    [XmlInclude(typeof(EDMDAssemblyComponent5))]
    [XmlInclude(typeof(EDMDAssemblyComponent9))]
    public class EDMDAssemblyComponent : EDMDItemShape
    {
        [EDMDElement("pdm")] public string AssemblyComponentType;

        public EDMDAssemblyComponent() { }
        public EDMDAssemblyComponent(string id, string shape, string compType)
        {
            this.id = id;
            this.ShapeElement = shape;
            this.AssemblyComponentType = compType;
        }
        /// <summary>
        /// Converts a functional item shape by taking its id, attribute-changed flag, name, shape
        /// element, user properties and both descriptions. The result is always tagged
        /// MechanicalComponent, so IsMechanical returns true for it.
        /// </summary>
        public EDMDAssemblyComponent(EDMDFunctionalItemShape shape)
        {
            this.id = shape.id;
            this.IsAttributeChanged = shape.IsAttributeChanged;
            this.Name = shape.Name;
            this.ShapeElement = shape.ShapeElement;
            this.UserProperty = shape.UserProperty;
            this.Description = shape.Description;
            this.DisplayDescription = shape.DisplayDescription;
            this.AssemblyComponentType = "MechanicalComponent";
        }
        /// <summary>
        /// Exact comparison that is case-sensitive; null or any other text gives false.
        /// </summary>
        public bool IsMechanical()
        {
            return AssemblyComponentType == "MechanicalComponent";
        }
    }
    [EDMDType("foundation", "EDMDAssemblyComponent")]
    public class EDMDAssemblyComponent5 : EDMDAssemblyComponent
    { }
    [EDMDType("pdm", "EDMDAssemblyComponent")]
    public class EDMDAssemblyComponent9 : EDMDAssemblyComponent5
    { }


    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    [XmlInclude(typeof(EDMDShapeElement5))]
    [XmlInclude(typeof(EDMDShapeElement9))]
    public class EDMDShapeElement : EDMDExtensibleObject
    {
        /// <summary>
        /// Holds text from an EDMDShapeElementTypeEnum StringValue, which Create sets to
        /// FeatureShapeElement.
        /// </summary>
        [EDMDElement("pdm")] public string ShapeElementType;
        /// <summary>
        /// Id of the curve set that defines this shape; GetDefiningShapeCurveSet matches it against
        /// EDMDCurveSet2d ids.
        /// </summary>
        [EDMDElement("pdm")] public string DefiningShape;
        [EDMDElement("pdm")] public bool Inverted;
        [EDMDElement("pdm")] public EDMDTransformation ShapeDescriptionTransformation;
        /// <summary>
        /// Resolved or newly created curve set held in memory only; XmlIgnore keeps it out of the
        /// output, where DefiningShape carries the link instead.
        /// </summary>
        [XmlIgnore] public EDMDCurveSet2d DefiningShapeCurveSetObj;

        /// <summary>
        /// Scans the whole array and caches each curve set whose id matches, so the last match
        /// wins. With a null array or no match, the previously cached object is returned unchanged,
        /// and it may be null.
        /// </summary>
        public EDMDCurveSet2d GetDefiningShapeCurveSet(EDMDCurveSet2d[] csArr)
        {
            if (csArr != null)
                foreach (EDMDCurveSet2d cs in csArr)
                {
                    if (cs.id == DefiningShape) 
                        this.DefiningShapeCurveSetObj = cs;
                }
            return DefiningShapeCurveSetObj;
        }
        public EDMDShapeElement() { }
        public EDMDShapeElement(string id, string shapeElementType, string definingShape)
        {
            this.id = id;
            this.ShapeElementType = shapeElementType;
            this.DefiningShape = definingShape;
        }
        /// <summary>
        /// Creates a FeatureShapeElement whose DefiningShape is id plus _CURVESET, so H1 gives
        /// H1_CURVESET. When withCurveSet is true, it also attaches a new curve set with that id,
        /// bounded in z by zMin and zMax in the given units. Otherwise zMin, zMax and units are not
        /// used.
        /// </summary>
        public static EDMDShapeElement Create(string id, 
            double zMin, 
            double zMax,
            EDMDBase.UnitsEnum units,
            bool withCurveSet)
        {
            EDMDShapeElement rtn = new EDMDShapeElement(id,
                StringEnum.GetStringValue(EDMDShapeElementTypeEnum.FeatureShapeElement),
                id + "_CURVESET");
            if (withCurveSet)
            {
                rtn.DefiningShapeCurveSetObj = new EDMDCurveSet2d();
                rtn.DefiningShapeCurveSetObj.id = rtn.DefiningShape;
                rtn.DefiningShapeCurveSetObj.LowerBound = new EDMDLengthProperty(zMin, units);
                rtn.DefiningShapeCurveSetObj.UpperBound = new EDMDLengthProperty(zMax, units);
            }
            return rtn;
        }

        /// <summary>
        /// Each member's StringValue equals its name; StringEnum.GetStringValue supplies this text,
        /// which is written to ShapeElementType.
        /// </summary>
        public enum EDMDShapeElementTypeEnum
        {
            [StringValue("NonFeatureShapeElement")] NonFeatureShapeElement,
            [StringValue("FeatureShapeElement")] FeatureShapeElement,
            [StringValue("PartFeature")] PartFeature,
            [StringValue("PartMountingFeature")] PartMountingFeature,
            [StringValue("ComponentTerminationPassageTemplateTerminal")] ComponentTerminationPassageTemplateTerminal,
            [StringValue("ComponentTerminationPassageTemplateInterfaceTerminal")] ComponentTerminationPassageTemplateInterfaceTerminal,
            [StringValue("ComponentTerminationPassageTemplateJoinTerminal")] ComponentTerminationPassageTemplateJoinTerminal,
            [StringValue("PrintedPartCrossSectionTemplateTerminal")] PrintedPartCrossSectionTemplateTerminal,
            [StringValue("PrintedPartTemplateInterfaceTerminal")] PrintedPartTemplateInterfaceTerminal,
            [StringValue("PrintedPartTemplateJoinTerminal")] PrintedPartTemplateJoinTerminal,
            [StringValue("StructuredPrintedPartTemplateTerminal")] StructuredPrintedPartTemplateTerminal,
            [StringValue("PrintedPartTemplateTerminal")] PrintedPartTemplateTerminal,
            [StringValue("PartToolingFeature")] PartToolingFeature,
            [StringValue("FiducialPartFeature")] FiducialPartFeature,
            [StringValue("ThermalFeature")] ThermalFeature,
            [StringValue("TestPointPartFeature")] TestPointPartFeature,
            [StringValue("ConnectionZone")] ConnectionZone,
            [StringValue("ComponentTerminal")] ComponentTerminal,
            [StringValue("BareDieComponentTerminal")] BareDieComponentTerminal,
            [StringValue("Land")] Land,
            [StringValue("Package")] Package,
            [StringValue("PackageTerminal")] PackageTerminal,
            [StringValue("ViaTerminal")] ViaTerminal,
            [StringValue("PlacementGroupArea")] PlacementGroupArea,
            [StringValue("UserAreaLayer")] UserAreaLayer
        }
    }
    /// <summary>
    /// The namespace-tagged subclasses forward both constructors, so callers can build the tagged
    /// type directly.
    /// </summary>
    [EDMDType("foundation", "EDMDShapeElement")]
    public class EDMDShapeElement5 : EDMDShapeElement
    {
        public EDMDShapeElement5() { }
        public EDMDShapeElement5(string id, string shapeElementType, string definingShape) 
            : base(id, shapeElementType, definingShape) { }
    }
    [EDMDType("pdm", "EDMDShapeElement")]
    public class EDMDShapeElement9 : EDMDShapeElement5
    {
        public EDMDShapeElement9() {}
        public EDMDShapeElement9(string id, string shapeElementType, string definingShape)
            : base(id, shapeElementType, definingShape) { }
    }


    /// <summary>
    /// Functional item shape that links to a shape element by an id string and names its type;
    /// EDMDAssemblyComponent has a constructor that converts it.
    /// </summary>
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    [XmlInclude(typeof(EDMDFunctionalItemShape5))]
    [XmlInclude(typeof(EDMDFunctionalItemShape9))]
    public class EDMDFunctionalItemShape : EDMDExtensibleObject
    {
        [EDMDElement("pdm")] public string ShapeElement;
        [EDMDElement("pdm")] public string FunctionalItemShapeType;
        public EDMDFunctionalItemShape() { }
    }
    [EDMDType("foundation", "EDMDFunctionalItemShape")]
    public class EDMDFunctionalItemShape5 : EDMDFunctionalItemShape
    { }
    [EDMDType("pdm", "EDMDFunctionalItemShape")]
    public class EDMDFunctionalItemShape9 : EDMDFunctionalItemShape5
    {}
}
