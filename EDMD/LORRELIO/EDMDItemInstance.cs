/*
 * Represents one placed occurrence of an item, such as a component, mounting hole, board outline
 * or keepout area, and reads and writes its placement in one of two forms. For schema V32,
 * position, rotation and side are user properties (XLOC, YLOC, ROTATION, SIDE). For other versions
 * they live in a Transformation that is created on first write. The getters check Transformation
 * first and fall back to the properties, so an instance should be written in a single form. Status
 * and change-note lookups find the items carrying this instance by its instance name, with the
 * parent set by SetParent as the fallback.
 */
using System;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;
using System.Xml.Serialization;
using static System.Net.Mime.MediaTypeNames;
using cwUDTDEF;
using cwOPTDEF;
using belbeLor;
using System.Text.RegularExpressions;

namespace LORRELIO
{
    [XmlInclude(typeof(EDMDItemInstance5))]
    [XmlInclude(typeof(EDMDItemInstance9))]
    [XmlType(AnonymousType = true, IncludeInSchema = false)]
    public class EDMDItemInstance : EDMDBase
    {
        /// <summary>
        /// Set only through SetParent. GetChangeNote and GetStatus use it when no item is found by
        /// instance name.
        /// </summary>
        private EDMDItem mParentItem;

        [EDMDElement("UserProperty", "foundation")]
        public EDMDUserProperty[] UserProperty;
        [EDMDElement("pdm")]
        public EDMDName InstanceName;
        [EDMDElement("foundation")]
        public string Name;
        [EDMDElement("pdm")]
        public EDMDTransformation Transformation;
        [EDMDElement("pdm")]
        public string Item;

        /// <summary>
        /// Mounting-hole attribute kept as a user property. XmlIgnore keeps this accessor out of
        /// serialization; the value itself travels inside UserProperty.
        /// </summary>
        [XmlIgnore]
        public string AssociatedPart
        {
            // Returns an empty string when the property does not exist.
            get
            {
                EDMDUserProperty prop = GetPropertyByName("ICMIDX_ATTRIBUTE_HOLE_ASSOCIATED_PART", this.UserProperty);
                if (prop != null)
                {
                    return prop.GetValue();
                }
                else 
                { 
                    return ""; 
                }
                
                
            }
            set
            {
                EDMDUserProperty prop = GetPropertyByName("ICMIDX_ATTRIBUTE_HOLE_ASSOCIATED_PART", this.UserProperty);

                // Null or empty input stores "BOARD", so this setter never writes an empty value.
                if (string.IsNullOrEmpty(value)) { value = "BOARD"; }

                if (prop == null)
                {
                    // A newly created property always uses the "MCADSYSTEM" scope, unlike XLOC and
                    // the other placement properties, which take the caller's scope.
                    prop = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "ICMIDX_ATTRIBUTE_HOLE_ASSOCIATED_PART"), value); 
                    EDMD.Common.AddItem(ref this.UserProperty, prop);
                }
                else
                {
                    prop.SetValue(value);
                }
                
            }
        }
        
        /// <summary>
        /// For V32, updates or appends the XLOC property, whose text comes from double.ToString().
        /// Otherwise it writes into Transformation, creating one if it is null. The scope only
        /// matters when a new property is created.
        /// </summary>
        public void SetX(double x, string scope, Namespaces.EDMDSchemaVersion ver)
        {
            if (ver == Namespaces.EDMDSchemaVersion.V32)
            {
                EDMDUserProperty prop = GetPropertyByName("XLOC", this.UserProperty);
                if (prop != null)
                {
                    prop.SetValue(x.ToString());
                }
                else
                {
                    prop = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "XLOC"), x.ToString());
                    EDMD.Common.AddItem(ref this.UserProperty, prop);
                }
            }
            else
            {
                if (this.Transformation == null) { this.Transformation= new EDMDTransformation(); }
                this.Transformation.SetX(x);
            }
        }

        /// <summary>
        /// Same scheme as SetX, for the Y coordinate and the YLOC property.
        /// </summary>
        public void SetY(double y, string scope, Namespaces.EDMDSchemaVersion ver)
        {
            if (ver == Namespaces.EDMDSchemaVersion.V32)
            {
                EDMDUserProperty prop = GetPropertyByName("YLOC", this.UserProperty);
                if (prop != null)
                {
                    prop.SetValue(y.ToString());
                }
                else
                {
                    prop = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "YLOC"), y.ToString());
                    EDMD.Common.AddItem(ref this.UserProperty, prop);
                }
            }
            else
            {
                if (this.Transformation == null) { this.Transformation = new EDMDTransformation(); }
                this.Transformation.SetY(y);
            }
        }

        /// <summary>
        /// In the V32 form the angle is stored as given, and side and units play no part. Otherwise
        /// Transformation receives the side and angular units along with the value.
        /// </summary>
        public void SetRotation(double rotation, string scope, string side, AngularUnitsEnum units, Namespaces.EDMDSchemaVersion ver)
        {
            if(ver == Namespaces.EDMDSchemaVersion.V32)
            {
                EDMDUserProperty prop = GetPropertyByName("ROTATION", this.UserProperty);
                if (prop != null)
                {
                    prop.SetValue(rotation.ToString());
                }
                else
                {
                    prop = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "ROTATION"), rotation.ToString());
                    EDMD.Common.AddItem(ref this.UserProperty, prop);
                }
            }
            else
            {
                if (this.Transformation == null) { this.Transformation = new EDMDTransformation(); }
                this.Transformation.SetRotation(rotation, side, units);
            }
        }

        public bool IsPlaced()
        {
            string prop = GetPropertyValueByName("PLACED", this.UserProperty);
            return true;
        }
        /// <summary>
        /// Transformation wins whenever it is not null, even if an XLOC property also exists.
        /// Either value passes through ConvertUnits from unitsIn to unitsOut.
        /// </summary>
        public double GetX(UnitsEnum unitsIn, UnitsEnum unitsOut)
        {
            if (this.Transformation != null) { return ConvertUnits(this.Transformation.GetX(), unitsIn, unitsOut); }
            return ConvertUnits(StringToDouble(GetPropertyValueByName("XLOC", this.UserProperty)), unitsIn, unitsOut);
        }

        /// <summary>
        /// Same precedence as GetX, using YLOC.
        /// </summary>
        public double GetY(UnitsEnum unitsIn, UnitsEnum unitsOut)
        {
            if (this.Transformation != null) { return ConvertUnits(this.Transformation.GetY(), unitsIn, unitsOut); }
            return ConvertUnits(StringToDouble(GetPropertyValueByName("YLOC", this.UserProperty)), unitsIn, unitsOut);
        }

        /// <summary>
        /// Uses the Transformation side first, else the SIDE property; GetRotation compares the
        /// result with "BOTTOM".
        /// </summary>
        public string GetSide()
        {
            if (Transformation != null) { return Transformation.GetSide(); }
            return GetPropertyValueByName("SIDE", UserProperty);
        }

        /// <summary>
        /// Folds an angle into [0, 360) by whole turns: -30 becomes 330 and 725 becomes 5.
        /// </summary>
        private double GetAbsRotation(double rotation)
        {
            while (rotation < 0)
            {
                rotation += 360;
            }
            while (rotation >= 360)
            {
                rotation -= 360;
            }
            return rotation;
        }

        public double GetRotation(AngularUnitsEnum unitsOut)
        {
            double rotation = 0;
            if (Transformation != null)
            {
                // Transformation path: the angle is read in degrees and normalized. With
                // EDMDMain.rotateBottomComponents set, bottom-side parts turn by 180 while staying
                // in range, so -90 becomes 270 and then 90, and 45 becomes 225.
                rotation = this.Transformation.GetRotation(AngularUnitsEnum.Degs);
                rotation = GetAbsRotation(rotation);
                if (EDMDMain.rotateBottomComponents && GetSide() == "BOTTOM")
                {
                    if (rotation >= 180)
                    {
                        rotation -= 180;
                    } else
                    {
                        rotation += 180;
                    }
                }
                return rotation;
            }
            // Property path: the stored ROTATION is returned without normalizing. It is negated
            // for bottom-side parts when the flag is set, so 30 becomes -30.
            if (!EDMDMain.rotateBottomComponents || GetSide() != "BOTTOM")
            {
                return StringToDouble(GetPropertyValueByName("ROTATION", UserProperty));
            } else
            {
                return -StringToDouble(GetPropertyValueByName("ROTATION", UserProperty));
            }
        }

        public EDMDItemInstance() { }

        /// <summary>
        /// Returns the first non-empty note that changes gives for the number of a matching item.
        /// It returns an empty string when changes is null or no item has a note.
        /// </summary>
        public string GetChangeNote(EDMDItem[] items, EDMDChanges changes, bool response)
        {
            string retVal = "";
            if (changes != null)
            {
                EDMDItem[] itemArr = GetItemsByInstanceName(this, items);
                // If the name lookup finds nothing, only the parent item is tried.
                if (itemArr == null && mParentItem != null)
                {
                    EDMD.Common.AddItem(ref itemArr, mParentItem);
                }
                if (itemArr != null)
                {
                    foreach (EDMDItem currItem in itemArr)
                    {
                        retVal = changes.GetNote(currItem.Identifier.Number, response);
                        if (!String.IsNullOrEmpty(retVal))
                        {
                            break;
                        }
                    }
                }
            }
            return retVal;
        }

        /// <summary>
        /// Walks the matching items, or the parent, and returns the first status other than
        /// unchanged that passes the filter below. It sets hasRejections when that status is
        /// rejected. The flag is never cleared here, so a caller can accumulate it across
        /// instances.
        /// </summary>
        public clsInstance.RevisionStatus GetStatus(EDMDItem[] items, ref bool hasRejections, EDMDChanges changes, bool isChangeFile)
        {
            EDMDItem[] itemArr = GetItemsByInstanceName(this, items);
            if (itemArr == null && GetParent() != null)
            {
                EDMD.Common.AddItem(ref itemArr, GetParent());
            }
            if (itemArr != null)
            {
                foreach (EDMDItem currItem in itemArr)
                {

                    if(currItem.GetInstanceStatus(changes)!= clsInstance.RevisionStatus.enUnchanged)
                    { 
                        // Without the UseNewIDX3Project option, any changed item counts. With it,
                        // an item counts if its Sequence is nonzero, or if this is not a change
                        // file and at most one item matched. Items with Sequence 0, as
                        // ToPredecessorItem builds, are therefore passed over in change files or
                        // when several items match.
                        if (!(clsOptions.Instance.UseNewIDX3Project) || ((!isChangeFile && itemArr.Length <= 1) || currItem.Identifier.Sequence != 0))
                        {
                            if (currItem.GetInstanceStatus(changes) == clsInstance.RevisionStatus.enRejected) { hasRejections = true; }
                            return currItem.GetInstanceStatus(changes);
                        }
                    }
                }
            }
            return clsInstance.RevisionStatus.enUnchanged;
        }

        /// <summary>
        /// Updates STRATUMNAME in place, or appends it under the given scope.
        /// </summary>
        public void SetStratumName(string stratumName, string scope)
        {
            EDMDUserProperty prop = GetPropertyByName("STRATUMNAME", this.UserProperty);
            if (prop != null)
            {
              prop.SetValue(stratumName); 
            }
            else {
            EDMD.Common.AddItem(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "STRATUMNAME"), stratumName)); 
            }           
        }

        public string GetStratumName()
        {
            string retVal = GetPropertyValueByName("STRATUMNAME", this.UserProperty);
            return retVal;
        }

        public void SetParent(EDMDItem item)
        {
            this.mParentItem = item;
        }

        public EDMDItem GetParent() { return mParentItem; }

        /// <summary>
        /// The instance name is boardInfo's text in the given scope, and UserProperty is left null.
        /// </summary>
        public EDMDItemInstance(string item, EDMDMain.EDMDBoardInfo boardInfo, string scope)
        {
            this.Item = item;
            this.InstanceName = new EDMDName(scope, boardInfo.ToString());
        }

        public EDMDItemInstance(string item, EDMDName name)
        {
            this.Item = item;
            this.InstanceName = name;
        }

        /// <summary>
        /// Component placement constructor. For V32 it stores mirror, refdes, part number, package,
        /// side and mount offset as properties ahead of the position properties. Other versions
        /// keep only refdes, as Name. The setters then write position and rotation in the form the
        /// version selects, with TOP or BOTTOM as the side.
        /// </summary>
        public EDMDItemInstance(string item, EDMDName name, double xLoc, double yLoc, double rotation, int mirror,
                string refdes, string partnum, string pkgname, bool onTop, double mntoffset, string scope, AngularUnitsEnum angUnits, Namespaces.EDMDSchemaVersion version)
        {
            string onTopStr = "TOP";
            if (!onTop)
            {
                onTopStr = "BOTTOM";
            }

            this.Item = item;
            this.InstanceName = name;

            if (version == Namespaces.EDMDSchemaVersion.V32)
            {
                EDMD.Common.AddItem(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "MIRROR"), mirror.ToString()));
                EDMD.Common.AddItem(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "REFDES"), refdes));
                EDMD.Common.AddItem(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PARTNUM"), partnum));
                EDMD.Common.AddItem(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PKGNAME"), pkgname));
                EDMD.Common.AddItem(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "SIDE"), onTopStr));
                EDMD.Common.AddItem(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "MNTOFFSET"), mntoffset.ToString()));
            }
            else
            {
                Name = refdes;
            }

            SetX(xLoc, scope, version);
            SetY(yLoc, scope, version);
            SetRotation(rotation, scope, onTopStr, angUnits, version);
        }

        /// <summary>
        /// Mounting-hole variant: placement goes through the version-aware setters with side "TOP",
        /// then MHNAME and PADSTACK are appended as properties whatever the version.
        /// </summary>
        public EDMDItemInstance(string item, EDMDName name, double xLoc, double yLoc, double rotation, string scope, string mtgHoleName, string padstack, Namespaces.EDMDSchemaVersion version, AngularUnitsEnum angUnits) : this(item, name)
        {
            SetX(xLoc, scope, version);
            SetY(yLoc, scope, version);
            SetRotation(rotation, scope, "TOP", angUnits, version);
           

            EDMD.Common.AddItem(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "MHNAME"), mtgHoleName));
            EDMD.Common.AddItem(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PADSTACK"), padstack));
        }

        /// <summary>
        /// Version-less component constructor. It chains to the overload that always writes XLOC,
        /// YLOC and ROTATION properties, then appends the same six component properties as the V32
        /// branch above, so the result is always in property form.
        /// </summary>
        public EDMDItemInstance(string item, EDMDName name, double xLoc, double yLoc, double rotation,  int mirror,
        string refdes, string partnum, string pkgname, bool onTop, double mntoffset, string scope) : this(item, name, xLoc, yLoc, rotation, scope)
        {
            string onTopStr = "TOP";
            if (!onTop)
            {
                onTopStr = "BOTTOM";
            }

            EDMD.Common.AddItem(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "MIRROR"), mirror.ToString()));
            EDMD.Common.AddItem(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "REFDES"), refdes));
            EDMD.Common.AddItem(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PARTNUM"), partnum));
            EDMD.Common.AddItem(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PKGNAME"), pkgname));
            EDMD.Common.AddItem(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "SIDE"), onTopStr));
            EDMD.Common.AddItem(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "MNTOFFSET"), mntoffset.ToString()));
        }

        /// <summary>
        /// Always produces the property form, with XLOC, YLOC and ROTATION in that order;
        /// Transformation stays null, so the getters read these properties.
        /// </summary>
        public EDMDItemInstance(string item, EDMDName name, double xLoc, double yLoc, double rotation, string scope)
            : this(item, name)
        {
            EDMD.Common.AddItem(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "XLOC"), xLoc.ToString()));
            EDMD.Common.AddItem(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "YLOC"), yLoc.ToString()));
            EDMD.Common.AddItem(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "ROTATION"), rotation.ToString()));
        }

        /// <summary>
        /// Property-form mounting hole; MHNAME and PADSTACK follow the three position properties.
        /// </summary>
        public EDMDItemInstance(string item, EDMDName name, double xLoc, double yLoc, double rotation, string mtgHoleName, string padstack, string scope)
            : this(item, name, xLoc, yLoc, rotation, scope)
        {
            EDMD.Common.AddItem(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "MHNAME"), mtgHoleName));
            EDMD.Common.AddItem(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PADSTACK"), padstack));
        }

        /// <summary>
        /// Builds the board outline instance with only TYPE=BOARDOUTLINE and THICKNESS properties.
        /// This array replaces whatever the constructor left in UserProperty.
        /// </summary>
        public static EDMDItemInstance GetDefaultBoardInstance(double thickness, EDMDMain.EDMDBoardInfo boardInfo, string boardGeometryItem, string scope, Namespaces.EDMDSchemaVersion version)
        {
            EDMDItemInstance retVal = new EDMDItemInstance(boardGeometryItem, new EDMDName(scope, boardInfo.ToString()));
            retVal.UserProperty = new EDMDUserSimpleProperty10[] {
                new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "TYPE"), "BOARDOUTLINE"),
                new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "THICKNESS"), thickness.ToString()),
            };
            // Outside V32 the object name becomes "BoardOutline" instead of boardInfo's text; the
            // scope is kept.
            if (version != Namespaces.EDMDSchemaVersion.V32)
            {
                retVal.InstanceName.ObjectName = "BoardOutline";
            }
            return retVal;
        }

        /// <summary>
        /// Replaces the property array outright. "Placement Group Area" (with spaces, unlike the
        /// "PlacementGroupArea" shape type) gets only SIDE; any other type gets TYPE, THICKNESS and
        /// SIDE.
        /// </summary>
        public EDMDItemInstance(string item, EDMDName name, string type, double thickness, string scope, string side) : this(item, name)
        {
            if (type == "Placement Group Area")
            {
                this.UserProperty = new EDMDUserSimpleProperty10[] {
                    new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "SIDE"), side),
                };
            }
            else
            {
                this.UserProperty = new EDMDUserSimpleProperty10[] {
                    new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "TYPE"), type),
                    new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "THICKNESS"), thickness.ToString()),
                    new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "SIDE"), side),
                };
            }
        }

        /// <summary>
        /// Reads the routing layers from the SIDE property, case-insensitively. A missing, empty or
        /// unknown value maps to blocked, so "inner" gives enInner and "MIDDLE" gives enBlocked.
        /// </summary>
        public clsKeepout.RoutingLayers GetRoutingLayer()
        {
            string layersStr = GetPropertyValueByName("SIDE", UserProperty);
            if (String.IsNullOrEmpty(layersStr))
            {
                return clsKeepout.RoutingLayers.enBlocked;
            }
            switch (layersStr.ToUpper())
            {
                case "ALL":
                    return clsKeepout.RoutingLayers.enAll;
                case "BOTH":
                    return clsKeepout.RoutingLayers.enBoth;
                case "BOTTOM":
                    return clsKeepout.RoutingLayers.enBottom;
                case "INNER":
                    return clsKeepout.RoutingLayers.enInner;
                case "TOP":
                    return clsKeepout.RoutingLayers.enTop;
                default:
                    return clsKeepout.RoutingLayers.enBlocked;
            }
        }
    }

    /// <summary>
    /// Empty subclasses that only tag the instance as "foundation" or "pdm"; the pdm one derives
    /// from the foundation one.
    /// </summary>
    [EDMDType("foundation", "EDMDItemInstance")]
    public class EDMDItemInstance5 : EDMDItemInstance
    { 
    }

    [EDMDType("pdm", "EDMDItemInstance")]
    public class EDMDItemInstance9 : EDMDItemInstance5
    {
    }
}
