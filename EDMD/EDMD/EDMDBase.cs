/*
 * Shared base for the EDMD object model: helpers that search arrays of EDMDItem, EDMDItemInstance,
 * user properties and inter-stratum features, string parsing helpers, and conversions between
 * length and angle units and their text names. It keeps no instance state. Every lookup is a
 * linear scan of the array passed in. It returns the first match, or collects matches into a new
 * array that is null rather than empty when nothing matches. Length conversions go through
 * millimetre factors, and any conversion into Basic units is rounded to a whole number.
 */
using System;

namespace EDMD
{
	public abstract class EDMDBase
	{
		/// <summary>
		/// Length units understood by ConvertUnits; Basic has no IDF counterpart, and
		/// UnitsEnumToIDFUnits turns it into millimetres.
		/// </summary>
		public enum UnitsEnum
		{
			Mils,
			Metric,
			Inches,
			Basic
		}

		/// <summary>
		/// The aliases share the value of Degs, so they take the degree paths in
		/// ConvertAngularUnits.
		/// </summary>
		public enum AngularUnitsEnum
		{
			Degs,
			Rads = 1,
			TenthsDegs = 3,
			// Other spellings used by the files.
			Degrees = Degs,
			euDegrees = Degs
		}

		/// <summary>
		/// Length factors are given in millimetres per unit: 1 mil = 0.0254 mm, 1 inch = 25.4 mm and
		/// 1 basic unit = 1/38100 inch, as the PADS reader takes it.
		/// </summary>
		private const double UnitsMils = 0.0254;

		private const double UnitsInch = 25.4;

		private const double UnitsBasic = 25.4 / 38100;

		private const double UnitsMM = 1.0;

		/// <summary>
		/// Degrees per tenth of a degree, applied when converting out of TenthsDegs.
		/// </summary>
		private const double UnitsArc = 0.1;

		/// <summary>
		/// Compares Name with ToUpper on both sides, so case is ignored; the first hit wins and a
		/// null array gives null.
		/// </summary>
		public EDMDItem GetItemByName(string name, EDMDItem[] items)
		{
			if (items != null)
			{
				foreach (EDMDItem edmditem in items)
				{
					if (edmditem.Name.ToUpper() == name.ToUpper())
					{
						return edmditem;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Compares each item's ItemInstance to inst with == and returns the first item that holds
		/// it.
		/// </summary>
		public EDMDItem GetItemByInstance(EDMDItemInstance inst, EDMDItem[] items)
		{
			if (items != null)
			{
				foreach (EDMDItem edmditem in items)
				{
					if (edmditem.ItemInstance == inst)
					{
						return edmditem;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Links an instance back to its items: collects every item whose Identifier.Number equals
		/// the instance's InstanceName.ObjectName, case included. Returns null for a null instance,
		/// a missing InstanceName or no match.
		/// </summary>
		public EDMDItem[] GetItemsByInstanceName(EDMDItemInstance inst, EDMDItem[] items)
		{
			EDMDItem[] array = null;
			if (inst == null)
			{
				return null;
			}
			if (items != null && inst.InstanceName != null)
			{
				foreach (EDMDItem edmditem in items)
				{
					if (edmditem.Identifier != null && edmditem.Identifier.Number == inst.InstanceName.ObjectName)
					{
						Common.AddItem<EDMDItem>(ref array, edmditem, "", false);
					}
				}
			}
			return array;
		}

		/// <summary>
		/// An empty name returns null at once; otherwise the result is the first instance whose
		/// Name equals name exactly, case included.
		/// </summary>
		public EDMDItemInstance GetItemInstanceByName(string name, EDMDItem[] items)
		{
			if (name == "")
			{
				return null;
			}
			if (items != null)
			{
				foreach (EDMDItem edmditem in items)
				{
					if (edmditem.ItemInstance != null && edmditem.ItemInstance.Name == name)
					{
						return edmditem.ItemInstance;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Unlike the instance overload, this compares InstanceName.ObjectName ignoring case and
		/// skips items whose ObjectName is empty, so an empty instName matches nothing.
		/// </summary>
		public EDMDItem[] GetItemsByInstanceName(string instName, EDMDItem[] items)
		{
			EDMDItem[] array = null;
			if (instName == "")
			{
				return null;
			}
			if (items != null && instName != null)
			{
				foreach (EDMDItem edmditem in items)
				{
					if (edmditem.ItemInstance != null && edmditem.ItemInstance.InstanceName != null && edmditem.ItemInstance.InstanceName.ObjectName != "" && edmditem.ItemInstance.InstanceName.ObjectName.ToUpper() == instName.ToUpper())
					{
						Common.AddItem<EDMDItem>(ref array, edmditem, "", false);
					}
				}
			}
			return array;
		}

		/// <summary>
		/// Counts any object array, taking null as zero.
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
		/// Grows the result by one slot per match, so the items keep their order; items with an
		/// empty ItemType are skipped and no match returns null.
		/// </summary>
		public EDMDItem[] GetItemsByType(string type, EDMDItem[] items)
		{
			int num = 0;
			EDMDItem[] array = null;
			if (items != null)
			{
				foreach (EDMDItem edmditem in items)
				{
					if (edmditem.ItemType != "" && edmditem.ItemType.ToUpper() == type.ToUpper())
					{
						Array.Resize<EDMDItem>(ref array, num + 1);
						array[num] = edmditem;
						num++;
					}
				}
			}
			return array;
		}

		/// <summary>
		/// TryParse sets the result to zero on failure, so unparsable or null text yields 0; the
		/// current culture's number format applies.
		/// </summary>
		public double StringToDouble(string s)
		{
			double result = 0.0;
			double.TryParse(s, out result);
			return result;
		}

		public int StringToInteger(string s)
		{
			int result = 0;
			int.TryParse(s, out result);
			return result;
		}

		/// <summary>
		/// Only text that bool.TryParse reads as true gives true; anything else, including null,
		/// gives false.
		/// </summary>
		public bool StringToBool(string s)
		{
			bool result = false;
			bool.TryParse(s, out result);
			return result;
		}

		/// <summary>
		/// Matches id ignoring case; the first hit wins.
		/// </summary>
		public EDMDItem GetItemById(string id, EDMDItem[] items)
		{
			if (items != null)
			{
				foreach (EDMDItem edmditem in items)
				{
					if (edmditem.id.ToUpper() == id.ToUpper())
					{
						return edmditem;
					}
				}
			}
			return null;
		}

		public EDMDInterStratumFeature[] GetFeaturesByType(string type, EDMDInterStratumFeature[] features)
		{
			EDMDInterStratumFeature[] array = null;
			int num = 0;
			if (features != null)
			{
				foreach (EDMDInterStratumFeature edmdinterStratumFeature in features)
				{
					// An empty type matches nothing, even a feature whose type is also empty.
					if (type != "" && edmdinterStratumFeature.InterStratumFeatureType.ToUpper() == type.ToUpper())
					{
						Array.Resize<EDMDInterStratumFeature>(ref array, num + 1);
						array[num] = edmdinterStratumFeature;
						num++;
					}
				}
			}
			return array;
		}

		/// <summary>
		/// Tries the instance Name first and falls back to a user property keyed REFDES, so an item
		/// whose instance name equals refDes wins over one that carries it only as a property.
		/// </summary>
		public EDMDItem GetItemByRefDes(string refDes, EDMDItem[] items)
		{
			EDMDItem edmditem = this.GetItemByInstanceProperty("Name", refDes, items);
			if (edmditem == null)
			{
				edmditem = this.GetItemByInstanceProperty("REFDES", refDes, items);
			}
			return edmditem;
		}

		/// <summary>
		/// The key "Name" is special: the instance's own Name is compared exactly first, and when
		/// that fails a user property called Name is still tried. Other keys go through
		/// GetPropertyByName, so the key match ignores case while the value match is exact.
		/// </summary>
		public EDMDItem GetItemByInstanceProperty(string name, string value, EDMDItem[] items)
		{
			EDMDUserProperty propertyByName = null;
			if (items != null)
			{
				foreach (EDMDItem edmditem in items)
				{
					if (edmditem.ItemInstance != null)
					{
						if (name == "Name" && edmditem.ItemInstance.Name == value)
						{
							return edmditem;
						}
						propertyByName = this.GetPropertyByName(name, edmditem.ItemInstance.UserProperty);
					}
					if (propertyByName != null && propertyByName.GetValue() == value)
					{
						return edmditem;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Exact, case-sensitive match on Identifier.Number; items without an identifier or number
		/// are skipped.
		/// </summary>
		public EDMDItem GetItemByIdentifierNumber(string number, EDMDItem[] items)
		{
			if (items != null)
			{
				foreach (EDMDItem edmditem in items)
				{
					if (edmditem.Identifier != null && edmditem.Identifier.Number != null && edmditem.Identifier.Number == number)
					{
						return edmditem;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Exact-case match on InstanceName.ObjectName, returning the first hit only.
		/// </summary>
		public EDMDItem GetItemByInstanceName(string name, EDMDItem[] items)
		{
			if (items != null)
			{
				foreach (EDMDItem edmditem in items)
				{
					if (edmditem.ItemInstance != null && edmditem.ItemInstance.InstanceName != null && edmditem.ItemInstance.InstanceName.ObjectName == name)
					{
						return edmditem;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Uses the same matching as GetItemByInstanceProperty but gathers every hit instead of the
		/// first; items without an instance are never tested.
		/// </summary>
		public EDMDItem[] GetItemsByInstanceProperty(string name, string value, EDMDItem[] items)
		{
			EDMDItem[] array = null;
			EDMDUserProperty propertyByName = null;
			if (items != null)
			{
				foreach (EDMDItem edmditem in items)
				{
					if (edmditem.ItemInstance != null)
					{
						if (name == "Name" && edmditem.ItemInstance.Name == value)
						{
							Common.AddItem<EDMDItem>(ref array, edmditem, "", false);
						}
						propertyByName = this.GetPropertyByName(name, edmditem.ItemInstance.UserProperty);
						if (propertyByName != null && propertyByName.GetValue() == value)
						{
							Common.AddItem<EDMDItem>(ref array, edmditem, "", false);
						}
					}
				}
			}
			return array;
		}

		public EDMDItemInstance[] GetItemInstancesByItemName(string itemname, EDMDItem[] items)
		{
			EDMDItemInstance[] array = null;
			int num = 0;
			if (items != null)
			{
				foreach (EDMDItem edmditem in items)
				{
					// Only placed instances count, so an unplaced instance of the same item is
					// left out; an empty item name on either side never matches, and the name
					// compare ignores case.
					if (edmditem.ItemInstance != null && edmditem.ItemInstance.IsPlaced() && edmditem.ItemInstance.Item != "" && itemname != "" && edmditem.ItemInstance.Item.ToUpper() == itemname.ToUpper())
					{
						Array.Resize<EDMDItemInstance>(ref array, num + 1);
						array[num] = edmditem.ItemInstance;
						num++;
					}
				}
			}
			return array;
		}

		/// <summary>
		/// Returns the instances in item order, skipping items without one; null when there are
		/// none.
		/// </summary>
		public EDMDItemInstance[] GetItemInstances(EDMDItem[] items)
		{
			EDMDItemInstance[] array = null;
			int num = 0;
			if (items != null)
			{
				foreach (EDMDItem edmditem in items)
				{
					if (edmditem.ItemInstance != null)
					{
						Array.Resize<EDMDItemInstance>(ref array, num + 1);
						array[num] = edmditem.ItemInstance;
						num++;
					}
				}
			}
			return array;
		}

		public EDMDItem GetItemByShapeId(string shapeId, EDMDItem[] items)
		{
			if (items != null)
			{
				foreach (EDMDItem edmditem in items)
				{
					// Shape id match ignoring case; an empty or null shape id never matches.
					if (edmditem.Shape != null && edmditem.Shape != "" && shapeId != "" && edmditem.Shape.ToUpper() == shapeId.ToUpper())
					{
						return edmditem;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// When both the key name and name are non-empty, the compare ignores case; otherwise it is
		/// exact, so an empty name finds only a property whose key name is empty. Example: name
		/// "refdes" finds the key "REFDES".
		/// </summary>
		public EDMDUserProperty GetPropertyByName(string name, EDMDUserProperty[] props)
		{
			if (props != null)
			{
				foreach (EDMDUserProperty edmduserProperty in props)
				{
					if (edmduserProperty.Key.ObjectName != "" && name != "")
					{
						if (edmduserProperty.Key.ObjectName.ToUpper() == name.ToUpper())
						{
							return edmduserProperty;
						}
					}
					else if (edmduserProperty.Key.ObjectName == name)
					{
						return edmduserProperty;
					}
				}
			}
			return null;
		}

		public EDMDUserAnyProperty GetAnyPropertyByName(string name, EDMDUserProperty[] props)
		{
			if (props != null)
			{
				foreach (EDMDUserProperty edmduserProperty in props)
				{
					// Compares the exact runtime type, so a property whose type derives from
					// EDMDUserAnyProperty is not returned.
					if (edmduserProperty.GetType() == typeof(EDMDUserAnyProperty))
					{
						if (edmduserProperty.Key.ObjectName != "" && name != "")
						{
							if (edmduserProperty.Key.ObjectName.ToUpper() == name.ToUpper())
							{
								return (EDMDUserAnyProperty)edmduserProperty;
							}
						}
						else if (edmduserProperty.Key.ObjectName == name)
						{
							return (EDMDUserAnyProperty)edmduserProperty;
						}
					}
				}
			}
			return null;
		}

		/// <summary>
		/// A missing property gives an empty string, not null.
		/// </summary>
		public string GetPropertyValueByName(string name, EDMDUserProperty[] props)
		{
			EDMDUserProperty propertyByName = this.GetPropertyByName(name, props);
			if (propertyByName != null)
			{
				return propertyByName.GetValue();
			}
			return "";
		}

		/// <summary>
		/// Basic and any other value map to millimetres.
		/// </summary>
		public static cwUDTDEF.clsECADRevisions.IDFUnits UnitsEnumToIDFUnits(EDMDBase.UnitsEnum units)
		{
			switch (units)
			{
				case UnitsEnum.Mils:
					return cwUDTDEF.clsECADRevisions.IDFUnits.IDFUnitsMils;
				case UnitsEnum.Metric:
					return cwUDTDEF.clsECADRevisions.IDFUnits.IDFUnitsMM;
				case UnitsEnum.Inches:
					return cwUDTDEF.clsECADRevisions.IDFUnits.IDFUnitsInches;
				default:
					return cwUDTDEF.clsECADRevisions.IDFUnits.IDFUnitsMM;
			}
		}

		/// <summary>
		/// Unknown IDF units fall back to Metric.
		/// </summary>
		public static EDMDBase.UnitsEnum UnitsEnumFromIDFUnits(cwUDTDEF.clsECADRevisions.IDFUnits units)
		{
			switch (units)
			{
				case cwUDTDEF.clsECADRevisions.IDFUnits.IDFUnitsMils:
					return EDMDBase.UnitsEnum.Mils;
				case cwUDTDEF.clsECADRevisions.IDFUnits.IDFUnitsMM:
					return EDMDBase.UnitsEnum.Metric;
				case cwUDTDEF.clsECADRevisions.IDFUnits.IDFUnitsInches:
					return EDMDBase.UnitsEnum.Inches;
				default:
					return EDMDBase.UnitsEnum.Metric;
			}
		}

		/// <summary>
		/// Maps the export units option: 0 (mils) to Mils, 1 (same as the CAD host) and 2 (millimetres)
		/// to Metric; any other byte falls back to metric.
		/// </summary>
		public static EDMDBase.UnitsEnum UnitsEnumFromExportUnits(byte units)
		{
			switch (units)
			{
				case 0:
					return EDMDBase.UnitsEnum.Mils;
				case 1:
					return EDMDBase.UnitsEnum.Metric;
				case 2:
					return EDMDBase.UnitsEnum.Metric;
				default:
					return EDMDBase.UnitsEnum.Metric;
			}
		}

		/// <summary>
		/// Switches on the source unit and then on the target unit; a pair not listed returns valIn
		/// unchanged. Example: 900 TenthsDegs to Degs is 900 * 0.1 = 90, and 90 Degs to Rads is 90
		/// * 0.0174533 ≈ 1.5708.
		/// </summary>
		public static double ConvertAngularUnits(double valIn, EDMDBase.AngularUnitsEnum UnitsIn, EDMDBase.AngularUnitsEnum UnitsOut)
		{
			switch (UnitsIn)
			{
				case EDMDBase.AngularUnitsEnum.Degs:
					switch (UnitsOut)
					{
						case EDMDBase.AngularUnitsEnum.Degs:
							return valIn;
						case EDMDBase.AngularUnitsEnum.Rads:
							return valIn * 0.017453292519943295;
						case EDMDBase.AngularUnitsEnum.TenthsDegs:
							return valIn * 10.0;
					}
					break;
				case EDMDBase.AngularUnitsEnum.Rads:
					switch (UnitsOut)
					{
						case EDMDBase.AngularUnitsEnum.Degs:
							return valIn * 57.29577951308232;
						case EDMDBase.AngularUnitsEnum.Rads:
							return valIn;
						case EDMDBase.AngularUnitsEnum.TenthsDegs:
							return valIn * 57.29577951308232 * 10.0;
					}
					break;
				case EDMDBase.AngularUnitsEnum.TenthsDegs:
					switch (UnitsOut)
					{
						case EDMDBase.AngularUnitsEnum.Degs:
							return valIn * UnitsArc;
						case EDMDBase.AngularUnitsEnum.Rads:
							return valIn * UnitsArc * 0.017453292519943295;
						case EDMDBase.AngularUnitsEnum.TenthsDegs:
							return valIn;
					}
					break;
			}
			return valIn;
		}

		/// <summary>
		/// Each listed pair has its own formula built from the millimetre factors; a pair not
		/// listed returns valIn unchanged. Any result in Basic goes through Math.Round, which
		/// rounds halves to even. Example: 1 mil is 0.0254 mm, and 0.0254 / (25.4 / 38100) = 38.1,
		/// stored as 38; 1 mm gives 1500.
		/// </summary>
		public static double ConvertUnits(double valIn, EDMDBase.UnitsEnum UnitsIn, EDMDBase.UnitsEnum UnitsOut)
		{
			switch (UnitsIn)
			{
				case EDMDBase.UnitsEnum.Mils:
					switch (UnitsOut)
					{
						case EDMDBase.UnitsEnum.Mils:
							return valIn;
						case EDMDBase.UnitsEnum.Metric:
							return valIn * UnitsMils;
						case EDMDBase.UnitsEnum.Inches:
							return valIn * 0.001;
						case EDMDBase.UnitsEnum.Basic:
							return Math.Round(valIn * UnitsMils / UnitsBasic, 0);
					}
					break;
				case EDMDBase.UnitsEnum.Metric:
					switch (UnitsOut)
					{
						case EDMDBase.UnitsEnum.Mils:
							return valIn / UnitsMils;
						case EDMDBase.UnitsEnum.Metric:
							return valIn;
						case EDMDBase.UnitsEnum.Inches:
							return valIn / UnitsInch;
						case EDMDBase.UnitsEnum.Basic:
							return Math.Round(valIn / UnitsBasic, 0);
					}
					break;
				case EDMDBase.UnitsEnum.Inches:
					switch (UnitsOut)
					{
						case EDMDBase.UnitsEnum.Mils:
							// Dividing by 0.001 multiplies by 1000, so 2 inches become 2000 mils.
							return valIn / 0.001;
						case EDMDBase.UnitsEnum.Metric:
							return valIn * UnitsInch;
						case EDMDBase.UnitsEnum.Inches:
							return valIn;
						case EDMDBase.UnitsEnum.Basic:
							return Math.Round(valIn * UnitsInch / UnitsBasic, 0);
					}
					break;
				case EDMDBase.UnitsEnum.Basic:
					switch (UnitsOut)
					{
						case EDMDBase.UnitsEnum.Mils:
							// 38 basic units give 38 * (25.4 / 38100) / 0.0254 ≈ 0.997 mil, so a
							// mil-to-basic-to-mil round trip loses the rounded-off part.
							return valIn * UnitsBasic / UnitsMils;
						case EDMDBase.UnitsEnum.Metric:
							return valIn * UnitsBasic;
						case EDMDBase.UnitsEnum.Inches:
							return valIn * UnitsBasic / UnitsInch;
						case EDMDBase.UnitsEnum.Basic:
							// Even Basic to Basic is rounded, so fractional input never survives.
							return Math.Round(valIn, 0);
					}
					break;
			}
			return valIn;
		}

		/// <summary>
		/// Only the listed spellings match, with exact case; any other text, such as "Inches" or
		/// null, falls back to Metric.
		/// </summary>
		public static EDMDBase.UnitsEnum UnitsFromString(string units)
		{
			switch (units)
			{
				case "IDX_DESIGN_SUMMARY_UNITS_BASIC":
				case "BASIC":
				case "basic":
					return EDMDBase.UnitsEnum.Basic;
				case "IDX_DESIGN_SUMMARY_UNITS_INCHES":
				case "IDX_DESIGN_SUMMARY_UNITS_INCH":
				case "INCHES":
				case "inches":
				case "IN":
				case "in":
					return EDMDBase.UnitsEnum.Inches;
				case "IDX_DESIGN_SUMMARY_UNITS_MM":
				case "MM":
				case "mm":
					return EDMDBase.UnitsEnum.Metric;
				case "IDX_DESIGN_SUMMARY_UNITS_MILS":
				case "IDX_DESIGN_SUMMARY_UNITS_MIL":
				case "MILS":
				case "mils":
				case "MIL":
				case "mil":
					return EDMDBase.UnitsEnum.Mils;
				default:
					return EDMDBase.UnitsEnum.Metric;
			}
		}

		/// <summary>
		/// No text produces TenthsDegs, and unknown text gives degrees.
		/// </summary>
		public static EDMDBase.AngularUnitsEnum AngularUnitsFromString(string units)
		{
			switch (units)
			{
				case "DEGREES":
				case "degrees":
				case "DEGS":
				case "degs":
					return EDMDBase.AngularUnitsEnum.Degs;
				case "RADIANS":
				case "radians":
				case "RADS":
				case "rads":
					return EDMDBase.AngularUnitsEnum.Rads;
				default:
					return EDMDBase.AngularUnitsEnum.Degs;
			}
		}

		/// <summary>
		/// TenthsDegs has no name here and gives an empty string.
		/// </summary>
		public static string AngularUnitsToString(EDMDBase.AngularUnitsEnum angUnits)
		{
			if (angUnits == EDMDBase.AngularUnitsEnum.Degs)
			{
				return "degrees";
			}
			if (angUnits != EDMDBase.AngularUnitsEnum.Rads)
			{
				return "";
			}
			return "radians";
		}

		/// <summary>
		/// Writes the singular IDX names, which UnitsFromString accepts, so each name reads back as
		/// the same unit.
		/// </summary>
		public static string UnitsToString(EDMDBase.UnitsEnum units)
		{
			switch (units)
			{
				case EDMDBase.UnitsEnum.Mils:
					return "IDX_DESIGN_SUMMARY_UNITS_MIL";
				case EDMDBase.UnitsEnum.Metric:
					return "IDX_DESIGN_SUMMARY_UNITS_MM";
				case EDMDBase.UnitsEnum.Inches:
					return "IDX_DESIGN_SUMMARY_UNITS_INCH";
				case EDMDBase.UnitsEnum.Basic:
					return "IDX_DESIGN_SUMMARY_UNITS_BASIC";
				default:
					return "";
			}
		}

		public static string UnitsToSmallString(EDMDBase.UnitsEnum units)
		{
			switch (units)
			{
				case EDMDBase.UnitsEnum.Mils:
					return "mil";
				case EDMDBase.UnitsEnum.Metric:
					return "mm";
				case EDMDBase.UnitsEnum.Inches:
					return "inch";
				case EDMDBase.UnitsEnum.Basic:
					return "basic";
				default:
					return "";
			}
		}

		/// <summary>
		/// Basic has no short unit name here and gives an empty string.
		/// </summary>
		public static string UnitsToFundamentalString(EDMDBase.UnitsEnum units)
		{
			switch (units)
			{
				case EDMDBase.UnitsEnum.Mils:
					return "mil";
				case EDMDBase.UnitsEnum.Metric:
					return "mm";
				case EDMDBase.UnitsEnum.Inches:
					return "in";
				case EDMDBase.UnitsEnum.Basic:
					return "";
				default:
					return "";
			}
		}
	}
}
