/*
 * Provides a base of lookup helpers that search arrays of EDMDItem, inter-stratum features and
 * user properties by name, id, type, shape or instance data, along with text parsing and length
 * and angle unit conversion. Each search walks the given array in order and returns the first
 * match; the plural forms return an array of all matches. A null input array and a search with no
 * match both give null, never an empty array. Name matching differs between methods: some compare
 * case-insensitively through ToUpper, others exactly, and several turn away empty strings. Length
 * conversion works from constants in millimetres per unit, Basic results are rounded to whole
 * numbers, and unknown unit text falls back to Metric or Degs.
 */
using cwOPTDEF;
using cwUDTDEF;
using System;
using System.Xml.Serialization;
using Xceed.FileSystem;
using Xceed.Zip;

namespace EDMD30
{
    /// <summary>
    /// Shared lookup helpers and unit conversions for the EDMD model.
    /// </summary>
    public abstract class EDMDBase
    {
        /// <summary>
        /// Length units for ConvertUnits, which treats Metric values as millimetres. The implicit
        /// numbers are 0 to 3 in the order listed.
        /// </summary>
        public enum UnitsEnum
        {
            Mils,
            Metric,
            Inches,
            Basic
        }
        /// <summary>
        /// Angle units for ConvertAngularUnits and the angle text helpers.
        /// </summary>
        public enum AngularUnitsEnum
        {
            Degs,
            Rads,
            /// <summary>
            /// Numbered explicitly; the value 2 is skipped, so stored numeric values must keep
            /// these numbers.
            /// </summary>
            TenthsDegs = 3
        }

        #region ItemMethods
        /// <summary>
        /// Returns the first item whose Name equals name, ignoring case. Returns null when items is
        /// null or when nothing matches.
        /// </summary>
        public EDMDItem GetItemByName(string name, EDMDItem[] items)
        {
            if (items != null)
            {
                foreach (EDMDItem item in items)
                {
                    // Case-insensitive through ToUpper.
                    if (item.Name.ToUpper() == name.ToUpper())
                    {
                        return item;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// A null inst matches the first item that has no ItemInstance, because two null references
        /// compare equal.
        /// </summary>
        public EDMDItem GetItemByInstance(EDMDItemInstance inst, EDMDItem[] items)
        {
            if (items != null)
            {
                foreach (EDMDItem item in items)
                {
                    // Matches by object identity, not by content.
                    if ((object)item.ItemInstance == (object)inst)
                    {
                        return item;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Matches each item's identifier number against the instance's object name, and returns
        /// null when nothing matches.
        /// </summary>
        public EDMDItem[] GetItemsByInstanceName(EDMDItemInstance inst, EDMDItem[] items)
        {
            // Stays null unless EDMD.Common.AddItem is called for a match, so a search that finds
            // nothing returns null.
            EDMDItem[] outputItems = null;
            if(inst == null)
            {
                return null;
            }

            if (items != null)
            {
                if (inst.InstanceName != null)
                {
                    foreach (EDMDItem item in items)
                    {
                        if (item.Identifier != null)
                        {
                            // Exact, case-sensitive comparison of the item's identifier Number
                            // with the instance's ObjectName. The string overload below compares a
                            // different field and ignores case.
                            if (item.Identifier.Number == inst.InstanceName.ObjectName)
                            {
                                EDMD.Common.AddItem(ref outputItems, item, "", false);
                            }
                        }
                    }
                }
            }

            return outputItems;
        }

        /// <summary>
        /// Returns the matching ItemInstance itself, not its item. The name must equal the instance
        /// Name exactly, including case.
        /// </summary>
        public EDMDItemInstance GetItemInstanceByName(string name, EDMDItem[] items)
        {
            // An empty name returns null, but a null name still goes on to the search.
            if (name == "") return null;
            if (items != null)
            {
                foreach (EDMDItem item in items)
                {
                    if (item.ItemInstance != null)
                    {
                        if (item.ItemInstance.Name == name)
                        {
                            return item.ItemInstance;
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Matches the ObjectName of each item's own instance against instName, ignoring case. The
        /// EDMDItemInstance overload above compares identifier numbers instead.
        /// </summary>
        public EDMDItem[] GetItemsByInstanceName(string instName, EDMDItem[] items)
        {
            EDMDItem[] outputItems = null;
            if(instName == "")
            {
                return null;
            }
            if (items != null)
            {
                // A null instName passes the empty-string test above and is stopped here, so the
                // result is still null.
                if (instName != null)
                {
                    foreach (EDMDItem item in items)
                    {
                        if (item.ItemInstance != null)
                        {
                            if (item.ItemInstance.InstanceName != null)
                            {
                                // Instances with an empty object name are never matched.
                                if ((item.ItemInstance.InstanceName.ObjectName != "") && (item.ItemInstance.InstanceName.ObjectName.ToUpper() == instName.ToUpper()))
                                {
                                    EDMD.Common.AddItem(ref outputItems, item, "", false);
                                }
                            }
                        }
                    }
                }
            }

            return outputItems;
        }

        /// <summary>
        /// Treats null as empty, so callers can count the result of any plural lookup here, which
        /// gives null rather than an empty array when nothing matches.
        /// </summary>
        public static int GetArrayCount(object[] oArr)
        {
            if (oArr == null)
            {
                return 0;
            }
            return oArr.Length;
        }

        /// <summary>
        /// Returns null instead of an empty array when no item has the type.
        /// </summary>
        public EDMDItem[] GetItemsByType(string type, EDMDItem[] items)
        {
            int count = 0;
            EDMDItem[] foundItems = null;

            if (items != null)
            {
                foreach (EDMDItem item in items)
                {
                    // Case-insensitive match; items with an empty type are skipped.
                    if ((item.ItemType != "") && (item.ItemType.ToUpper() == type.ToUpper()))
                    {
                        // The array grows by one slot for each match, so its length is exactly the
                        // number of matches and it holds no unused slots.
                        Array.Resize(ref foundItems, count + 1);
                        foundItems[count++] = item;
                    }
                }
            }
            return foundItems;
        }
        public double StringToDouble(string s)
        {
            double d = 0;
            // Text that fails to parse gives 0. Parsing uses the current culture.
            Double.TryParse(s, out d);
            return d;
        }
        /// <summary>
        /// TryParse sets i to 0 on failure, so text that is not an integer and out-of-range text
        /// such as "3000000000" both give 0.
        /// </summary>
        public int StringToInteger(string s)
        {
            int i = 0;
            int.TryParse(s, out i);
            return i;
        }
        /// <summary>
        /// bool.TryParse accepts only "true" or "false" in any case, with surrounding whitespace
        /// allowed. "1" or "yes" give false.
        /// </summary>
        public bool StringToBool(string s)
        {
            bool b = false;
            bool.TryParse(s, out b);
            return b;
        }
        /// <summary>
        /// Compares the item's id field with id, ignoring case, and returns the first match.
        /// </summary>
        public EDMDItem GetItemById(string id, EDMDItem[] items)
        {
            if (items != null)
            {
                foreach (EDMDItem item in items)
                {
                    if (item.id.ToUpper() == id.ToUpper())
                    {
                        return item;
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// Collects every feature whose InterStratumFeatureType equals type, ignoring case. The
        /// result is null when none match.
        /// </summary>
        public EDMDInterStratumFeature[] GetFeaturesByType(string type, EDMDInterStratumFeature[] features)
        {
            EDMDInterStratumFeature[] foundFeatures = null;
            int count = 0;

            if (features != null)
            {
                foreach (EDMDInterStratumFeature f in features)
                {
                    // An empty type matches nothing.
                    if ((type != "") && (f.InterStratumFeatureType.ToUpper() == type.ToUpper()))
                    {
                        Array.Resize(ref foundFeatures, count + 1);
                        foundFeatures[count++] = f;
                    }
                }
            }
            return foundFeatures;
        }
        /// <summary>
        /// Looks at the instance Name first and falls back to a REFDES user property.
        /// </summary>
        public EDMDItem GetItemByRefDes(string refDes, EDMDItem[] items)
        {
            // Example: for refDes "U1", the first pass looks for an instance whose Name is exactly
            // "U1". Only when none is found does the second pass look for a user property keyed
            // REFDES with the value "U1".
            EDMDItem it = this.GetItemByInstanceProperty("Name", refDes, items);
            if (it == null)
            {
                it = this.GetItemByInstanceProperty("REFDES", refDes, items);
            }
            return it;
        }

        /// <summary>
        /// The property key is found through GetPropertyByName, so it ignores case, but the value
        /// must equal value exactly.
        /// </summary>
        public EDMDItem GetItemByInstanceProperty(string name, string value, EDMDItem[] items)
        {
            EDMDUserProperty prop = null;
            if (items != null)
            {
                foreach (EDMDItem item in items)
                {
                    if (item.ItemInstance != null)
                    {
                        // The special case applies only when name is exactly "Name". It checks the
                        // instance's own Name before any user property that is also keyed "Name".
                        if (name == "Name")
                        {
                            if (item.ItemInstance.Name == value)
                            {
                                return item;
                            }
                        }

                        // When the Name test fails, a user property whose key is name can still
                        // match the item.
                        prop = GetPropertyByName(name, item.ItemInstance.UserProperty);
                    }
                    if (prop != null)
                    {
                        if (prop.GetValue() == value)
                        {
                            return item;
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the first item whose identifier Number equals number exactly. Items without an
        /// Identifier are skipped.
        /// </summary>
        public EDMDItem GetItemByIdentifierNumber(string number, EDMDItem[] items)
        {
            if (items != null)
            {
                foreach (EDMDItem item in items)
                {
                    // Because null Numbers are skipped, a null number never matches anything.
                    if ((item.Identifier != null) && (item.Identifier.Number != null))
                    {
                        if (item.Identifier.Number == number)
                        {
                            return item;
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the first item whose instance ObjectName equals name exactly, including case.
        /// The array overload GetItemsByInstanceName ignores case.
        /// </summary>
        public EDMDItem GetItemByInstanceName(string name, EDMDItem[] items)
        {
            if (items != null)
            {
                foreach (EDMDItem item in items)
                {
                    if((item.ItemInstance != null) && (item.ItemInstance.InstanceName != null))
                    {
                        if (item.ItemInstance.InstanceName.ObjectName == name)
                        {
                            return item;
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Uses the same matching rules as GetItemByInstanceProperty but collects every match, in
        /// array order.
        /// </summary>
        public EDMDItem[] GetItemsByInstanceProperty(string name, string value, EDMDItem[] items)
        {
            EDMDItem[] outputItems = null;
            EDMDUserProperty prop = null;
            if (items != null)
            {
                foreach (EDMDItem item in items)
                {
                    if (item.ItemInstance != null)
                    {
                        // An item whose Name and property both match is added twice.
                        if (name == "Name")
                        {
                            if (item.ItemInstance.Name == value)
                            {
                                EDMD.Common.AddItem(ref outputItems, item, "", false);
                            }
                        }

                        // Runs even after a Name match, which is why the same item can appear
                        // twice.
                        prop = GetPropertyByName(name, item.ItemInstance.UserProperty);
                        if (prop != null)
                        {
                            if (prop.GetValue() == value)
                            {
                                EDMD.Common.AddItem(ref outputItems, item, "", false);
                            }
                        }
                    }
                }
            }
            return outputItems;
        }

        /// <summary>
        /// Compares each instance's Item text with itemname, ignoring case. An empty itemname, or
        /// no match, gives null.
        /// </summary>
        public EDMDItemInstance[] GetItemInstancesByItemName(string itemname, EDMDItem[] items)
        {
            EDMDItemInstance[] foundInstances = null;
            int count = 0;
            if (items != null)
            {
                foreach (EDMDItem item in items)
                {
                    // Only placed instances are collected.
                    if ((item.ItemInstance != null) && (item.ItemInstance.IsPlaced()))
                        if ((item.ItemInstance.Item != "") && (itemname != "") && (item.ItemInstance.Item.ToUpper() == itemname.ToUpper()))
                        {
                            Array.Resize(ref foundInstances, count + 1);
                            foundInstances[count++] = item.ItemInstance;
                        }
                }
            }
            return foundInstances;
        }

        /// <summary>
        /// Collects every non-null ItemInstance, whether placed or not, in array order. The result
        /// is null when there are none.
        /// </summary>
        public EDMDItemInstance[] GetItemInstances(EDMDItem[] items)
        {
            EDMDItemInstance[] foundInstances = null;
            int count = 0;
            if (items != null)
            {
                foreach (EDMDItem item in items)
                {
                    if (item.ItemInstance != null)
                    {
                        Array.Resize(ref foundInstances, count + 1);
                        foundInstances[count++] = item.ItemInstance;
                    }
                }
            }
            return foundInstances;
        }

        /// <summary>
        /// Returns the first item whose Shape equals shapeId, ignoring case. An empty or null Shape
        /// and an empty shapeId never match.
        /// </summary>
        public EDMDItem GetItemByShapeId(string shapeId, EDMDItem[] items)
        {
            if (items != null)
            {
                foreach (EDMDItem item in items)
                {
                    if ((item.Shape != null) && (item.Shape != "") && (shapeId != "") && (item.Shape.ToUpper() == shapeId.ToUpper()))
                    {
                        return item;
                    }
                }
            }
            return null;
        }
        #endregion

        #region Property Methods
        /// <summary>
        /// Returns the first property whose Key ObjectName equals name, ignoring case. The result
        /// is null when props is null or nothing matches.
        /// </summary>
        public EDMDUserProperty GetPropertyByName(string name, EDMDUserProperty[] props)
        {
            if (props != null)
            {
                foreach (EDMDUserProperty prop in props)
                {
                    // When either the key or the name is empty, an exact comparison is used, so an
                    // empty name matches only an empty key.
                    if ((prop.Key.ObjectName != "") && (name != ""))
                    {
                        if (prop.Key.ObjectName.ToUpper() == name.ToUpper())
                        {
                            return prop;
                        }
                    }
                    else
                    {
                        if (prop.Key.ObjectName == name)
                        {
                            return prop;
                        }
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// Uses the same key matching as GetPropertyByName but only looks at properties whose
        /// runtime type is EDMDUserAnyProperty.
        /// </summary>
        public EDMDUserAnyProperty GetAnyPropertyByName(string name, EDMDUserProperty[] props)
        {
            if (props != null)
            {
                foreach (EDMDUserProperty prop in props)
                {
                    // Exact type test, so subclasses of EDMDUserAnyProperty are not returned.
                    if (prop.GetType() == typeof(EDMDUserAnyProperty))
                    {
                        if ((prop.Key.ObjectName != "") && (name != ""))
                        {
                            if (prop.Key.ObjectName.ToUpper() == name.ToUpper())
                            {
                                return (EDMDUserAnyProperty)(object)prop;
                            }
                        }
                        else
                        {
                            if (prop.Key.ObjectName == name)
                            {
                                return (EDMDUserAnyProperty)(object)prop;
                            }
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Gets the property through GetPropertyByName, so the key is matched ignoring case.
        /// </summary>
        public string GetPropertyValueByName(string name, EDMDUserProperty[] props)
        {
            EDMDUserProperty prop = GetPropertyByName(name, props);
            if (prop != null)
            {
                return prop.GetValue();
            }

            // "" is returned both for a missing property and for an empty value.
            return "";
        }
        #endregion

        #region UnitsConversion
        /// <summary>
        /// Example of a round trip: Basic maps to IDFMetric, and UnitsEnumFromIDFUnits turns that
        /// back into Metric. Basic therefore does not survive the trip.
        /// </summary>
        public static clsECADRevisions.IDFUnits UnitsEnumToIDFUnits(EDMDBase.UnitsEnum units)
        {
            switch (units)
            {
                case EDMDBase.UnitsEnum.Inches:
                    return clsECADRevisions.IDFUnits.IDFInches;
                case EDMDBase.UnitsEnum.Metric:
                    return clsECADRevisions.IDFUnits.IDFMetric;
                case EDMDBase.UnitsEnum.Mils:
                    return clsECADRevisions.IDFUnits.IDFMils;
            }

            // Basic and any unlisted value map to metric.
            return clsECADRevisions.IDFUnits.IDFMetric;
        }
        /// <summary>
        /// Any IDF unit not listed maps to Metric.
        /// </summary>
        public static EDMDBase.UnitsEnum UnitsEnumFromIDFUnits(clsECADRevisions.IDFUnits units)
        {
            switch (units)
            {
                case clsECADRevisions.IDFUnits.IDFInches:
                    return EDMDBase.UnitsEnum.Inches;
                case clsECADRevisions.IDFUnits.IDFMetric:
                    return EDMDBase.UnitsEnum.Metric;
                case clsECADRevisions.IDFUnits.IDFMils:
                    return EDMDBase.UnitsEnum.Mils;
            }
            return EDMDBase.UnitsEnum.Metric;
        }

        /// <summary>
        /// Export code 0 is mils, 1 (same as the CAD host) and 2 (millimetres) are metric; every other
        /// code is metric.
        /// </summary>
        public static EDMDBase.UnitsEnum UnitsEnumFromExportUnits(byte units)
        {
            // Example: code 0 gives Mils, while codes 1, 2 and any other code such as 5 give
            // Metric.
            switch (units)
            {
                case 0:
                    return EDMDBase.UnitsEnum.Mils;
                case 1:
                    return EDMDBase.UnitsEnum.Metric;
                case 2:
                    return EDMDBase.UnitsEnum.Metric;
            }
            return EDMDBase.UnitsEnum.Metric;
        }

        /// <summary>
        /// Length factors are millimetres per unit: 1 mil = 0.0254 mm, 1 in = 25.4 mm and 1 basic
        /// unit = 1/38100 in, as the PADS reader takes it.
        /// </summary>
        const double UnitsMils = 0.0254;
        /// <summary>
        /// 1 in = 25.4 mm, so Inches to Metric multiplies by this and Metric to Inches divides by
        /// it.
        /// </summary>
        const double UnitsInch = 25.4;
        /// <summary>
        /// About 0.000666667 mm per basic unit, so 1 mm is 1500 basic units and 1 in is 38100.
        /// </summary>
        const double UnitsBasic = 25.4 / 38100;
        const double UnitsMM = 1.0;
        /// <summary>
        /// Degrees per tenth of a degree.
        /// </summary>
        const double UnitsArc = 0.1;
        /// <summary>
        /// Example: 90 degrees gives 900 tenths or about 1.5708 radians, and 900 tenths gives 90
        /// degrees.
        /// </summary>
        public static double ConvertAngularUnits(double valIn, EDMDBase.AngularUnitsEnum UnitsIn, EDMDBase.AngularUnitsEnum UnitsOut)
        {
            // Each pair of input and output units has its own return. The break after an inner
            // switch is reached only for an output unit that is not listed.
            switch (UnitsIn)
            {
                case EDMDBase.AngularUnitsEnum.Degs:
                    switch (UnitsOut)
                    {
                        case EDMDBase.AngularUnitsEnum.Degs:
                            return valIn;
                        case EDMDBase.AngularUnitsEnum.Rads:
                            return valIn * (Math.PI / 180);
                        case EDMDBase.AngularUnitsEnum.TenthsDegs:
                            return valIn * 10;
                    }
                    break;
                case EDMDBase.AngularUnitsEnum.Rads:
                    switch (UnitsOut)
                    {
                        case EDMDBase.AngularUnitsEnum.Degs:
                            return valIn * (180 / Math.PI);
                        case EDMDBase.AngularUnitsEnum.Rads:
                            return valIn;
                        case EDMDBase.AngularUnitsEnum.TenthsDegs:
                            // Goes through degrees. Example: 1 rad is about 57.2958 degrees, which
                            // is about 572.958 tenths.
                            return valIn * (180 / Math.PI) * 10.0;
                    }
                    break;
                case EDMDBase.AngularUnitsEnum.TenthsDegs:

                    switch (UnitsOut)
                    {
                        case EDMDBase.AngularUnitsEnum.Degs:
                            return valIn * UnitsArc;
                        case EDMDBase.AngularUnitsEnum.Rads:
                            // Example: 1800 tenths times 0.1 is 180 degrees, which is π radians.
                            return valIn * UnitsArc * (Math.PI / 180);
                        case EDMDBase.AngularUnitsEnum.TenthsDegs:
                            return valIn;
                    }
                    break;

            }

            // Unknown unit pairs return the input unchanged.
            return valIn;
        }
        /// <summary>
        /// Converts lengths between units. Example: 2 in gives 50.8 mm or 2000 mil, and 100 mil
        /// gives 2.54 mm.
        /// </summary>
        public static double ConvertUnits(double valIn, EDMDBase.UnitsEnum UnitsIn, EDMDBase.UnitsEnum UnitsOut)
        {
            // Results converted into Basic are rounded with Math.Round. Results in the other units
            // keep their fractions.
            switch (UnitsIn)
            {
                case EDMDBase.UnitsEnum.Inches:
                    switch (UnitsOut)
                    {
                        case EDMDBase.UnitsEnum.Inches:
                            return valIn;
                        case EDMDBase.UnitsEnum.Metric:
                            return valIn * UnitsInch;
                        case EDMDBase.UnitsEnum.Mils:
                            // Dividing by 0.001 multiplies by 1000.
                            return valIn / 0.001;
                        case EDMDBase.UnitsEnum.Basic:
                            // Example: 1 in is 25.4 mm, and 25.4 divided by about 0.000666667
                            // gives 38100 basic units.
                            return Math.Round(valIn * UnitsInch / UnitsBasic);
                    }
                    break;

                case EDMDBase.UnitsEnum.Metric:
                    switch (UnitsOut)
                    {
                        case EDMDBase.UnitsEnum.Inches:
                            return valIn / UnitsInch;
                        case EDMDBase.UnitsEnum.Metric:
                            return valIn;
                        case EDMDBase.UnitsEnum.Mils:
                            // Example: 1 mm divided by 0.0254 is about 39.37 mil.
                            return valIn / UnitsMils;
                        case EDMDBase.UnitsEnum.Basic:
                            // Example: 0.01 mm is 15 basic units. A value such as 0.0101 mm, about
                            // 15.15, rounds to 15.
                            return Math.Round(valIn / UnitsBasic);
                    }

                    break;

                case EDMDBase.UnitsEnum.Mils:
                    switch (UnitsOut)
                    {
                        case EDMDBase.UnitsEnum.Inches:
                            // 1 mil is a thousandth of an inch, so 500 mil gives 0.5 in.
                            return valIn * 0.001;
                        case EDMDBase.UnitsEnum.Metric:
                            return valIn * UnitsMils;
                        case EDMDBase.UnitsEnum.Mils:
                            return valIn;
                        case EDMDBase.UnitsEnum.Basic:
                            // Example: 1 mil is 38.1 basic units and rounds to 38. Converting 38
                            // back gives about 0.9974 mil, so the rounding loses precision.
                            return Math.Round(valIn * UnitsMils / UnitsBasic);
                    }
                    break;

                case EDMDBase.UnitsEnum.Basic:
                    switch (UnitsOut)
                    {
                        case EDMDBase.UnitsEnum.Inches:
                            // Example: 38100 basic units times the factor is 25.4 mm, and dividing
                            // by 25.4 gives 1 in.
                            return valIn * UnitsBasic / UnitsInch;
                        case EDMDBase.UnitsEnum.Metric:
                            return valIn * UnitsBasic;
                        case EDMDBase.UnitsEnum.Mils:
                            return valIn * UnitsBasic / UnitsMils;
                        case EDMDBase.UnitsEnum.Basic:
                            // Basic to Basic still rounds. Math.Round uses round-half-to-even by
                            // default, so 2.5 gives 2 and 3.5 gives 4.
                            return Math.Round(valIn);
                    }
                    break;
            }

            // An undefined UnitsIn or UnitsOut value returns the input unchanged.
            return valIn;
        }

        /// <summary>
        /// Exact, case-sensitive match; any other spelling, including mixed case, falls back to
        /// metric.
        /// </summary>
        public static EDMDBase.UnitsEnum UnitsFromString(string units)
        {
            // A null string matches no case and falls to the default, so it gives Metric too.
            switch (units)
            {
                case "IDX_DESIGN_SUMMARY_UNITS_BASIC":
                    return EDMDBase.UnitsEnum.Basic;
                case "BASIC":
                    return EDMDBase.UnitsEnum.Basic;
                case "basic":
                    return EDMDBase.UnitsEnum.Basic;
                case "IDX_DESIGN_SUMMARY_UNITS_INCHES":
                    return EDMDBase.UnitsEnum.Inches;
                case "IDX_DESIGN_SUMMARY_UNITS_INCH":
                    return EDMDBase.UnitsEnum.Inches;
                case "INCHES":
                    return EDMDBase.UnitsEnum.Inches;
                case "inches":
                    return EDMDBase.UnitsEnum.Inches;
                case "IN":
                    return EDMDBase.UnitsEnum.Inches;
                case "in":
                    return EDMDBase.UnitsEnum.Inches;
                case "IDX_DESIGN_SUMMARY_UNITS_MM":
                    return EDMDBase.UnitsEnum.Metric;
                case "MM":
                    return EDMDBase.UnitsEnum.Metric;
                case "mm":
                    return EDMDBase.UnitsEnum.Metric;
                case "IDX_DESIGN_SUMMARY_UNITS_MILS":
                    return EDMDBase.UnitsEnum.Mils;
                case "IDX_DESIGN_SUMMARY_UNITS_MIL":
                    return EDMDBase.UnitsEnum.Mils;
                case "MILS":
                    return EDMDBase.UnitsEnum.Mils;
                case "mils":
                    return EDMDBase.UnitsEnum.Mils;
                case "MIL":
                    return EDMDBase.UnitsEnum.Mils;
                case "mil":
                    return EDMDBase.UnitsEnum.Mils;
                default:
                    return EDMDBase.UnitsEnum.Metric;

            }
        }

        /// <summary>
        /// Like UnitsFromString, this needs an exact match. Mixed case, null and unknown text all
        /// give Degs, and TenthsDegs is never returned.
        /// </summary>
        public static EDMDBase.AngularUnitsEnum AngularUnitsFromString(string units)
        {
            switch (units)
            {
                case "DEGREES":
                    return EDMDBase.AngularUnitsEnum.Degs;
                case "degrees":
                    return EDMDBase.AngularUnitsEnum.Degs;
                case "DEGS":
                    return EDMDBase.AngularUnitsEnum.Degs;
                case "degs":
                    return EDMDBase.AngularUnitsEnum.Degs;
                case "RADIANS":
                    return EDMDBase.AngularUnitsEnum.Rads;
                case "radians":
                    return EDMDBase.AngularUnitsEnum.Rads;
                case "RADS":
                    return EDMDBase.AngularUnitsEnum.Rads;
                case "rads":
                    return EDMDBase.AngularUnitsEnum.Rads;
                default:
                    return EDMDBase.AngularUnitsEnum.Degs;
            }
        }
        /// <summary>
        /// TenthsDegs has no text form and gives "".
        /// </summary>
        public static string AngularUnitsToString(EDMDBase.AngularUnitsEnum angUnits)
        {
            // Both texts returned here, "degrees" and "radians", are read back to the same unit by
            // AngularUnitsFromString.
            switch (angUnits)
            {
                case EDMDBase.AngularUnitsEnum.Degs:
                    return "degrees";
                case EDMDBase.AngularUnitsEnum.Rads:
                    return "radians";
                default:
                    return "";
            }
        }
        /// <summary>
        /// Gives the long IDX summary name for each unit.
        /// </summary>
        public static string UnitsToString(EDMDBase.UnitsEnum units)
        {
            // Each text returned here is read back to the same unit by UnitsFromString, since it
            // accepts the singular INCH and MIL forms.
            switch (units)
            {
                case EDMDBase.UnitsEnum.Basic:
                    return "IDX_DESIGN_SUMMARY_UNITS_BASIC";
                case EDMDBase.UnitsEnum.Inches:
                    return "IDX_DESIGN_SUMMARY_UNITS_INCH";
                case EDMDBase.UnitsEnum.Metric:
                    return "IDX_DESIGN_SUMMARY_UNITS_MM";
                case EDMDBase.UnitsEnum.Mils:
                    return "IDX_DESIGN_SUMMARY_UNITS_MIL";
                default:
                    return "";
            }
        }
        /// <summary>
        /// Gives a short lower-case label for each unit. Values outside the enum give "".
        /// </summary>
        public static string UnitsToSmallString(EDMDBase.UnitsEnum units)
        {
            switch (units)
            {
                case EDMDBase.UnitsEnum.Basic:
                    return "basic";
                case EDMDBase.UnitsEnum.Inches:
                    return "inch";
                case EDMDBase.UnitsEnum.Metric:
                    return "mm";
                case EDMDBase.UnitsEnum.Mils:
                    return "mil";
                default:
                    return "";
            }
        }
        /// <summary>
        /// Basic has no short unit symbol and gives "".
        /// </summary>
        public static string UnitsToFundamentalString(EDMDBase.UnitsEnum units)
        {
            // The symbols "in", "mm" and "mil" are each read back to the same unit by
            // UnitsFromString.
            switch (units)
            {
                case EDMDBase.UnitsEnum.Basic:
                    return "";
                case EDMDBase.UnitsEnum.Inches:
                    return "in";
                case EDMDBase.UnitsEnum.Metric:
                    return "mm";
                case EDMDBase.UnitsEnum.Mils:
                    return "mil";
                default:
                    return "";
            }
        }
        #endregion
    }
}
