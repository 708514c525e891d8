/*
 * Helper base for the EDMD object model. It runs linear searches over EDMDItem arrays by name, id,
 * type, shape, identifier number, instance or user property, and it converts and names length and
 * angle units. Single-result lookups return the first match in array order and return null for a
 * null array or no match. Multi-result lookups return null rather than an empty array when nothing
 * matches. Length factors are expressed in millimetres, angle factors in degrees, and the string
 * mappers move between UnitsEnum and the design-summary, short and fundamental spellings.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace LORRELIO
{
	public abstract class EDMDBase
	{
		private const double UnitsMils = 0.0254;  // convert mils to inches then to mm
		private const double UnitsInch = 25.4;  // convert in to mm
		/// <summary>
		/// Millimetres per basic unit: one inch holds 38100 basic units, so 38100 basic units equal
		/// 25.4 mm.
		/// </summary>
		private const double UnitsBasic = 25.4 / 38100;  // 1/38100 in to mm, as the PADS reader takes it
		private const double UnitsMM = 1.0;  // convert to nothing
		/// <summary>
		/// Degrees per tenth of a degree, so 450 tenths × 0.1 gives 45 degrees.
		/// </summary>
		private const double UnitsArc = 1e-1;  // convert arc to degrees

		public enum UnitsEnum
		{
			Basic = 3,
			Inches = 2,
			Metric = 1,
			Mils = 0
		}

		public enum AngularUnitsEnum
		{
			Degs = 0,
			Rads = 1,
			TenthsDegs = 3,
			// Other spellings used by the files.
			Degrees = Degs,
			euDegrees = Degs
		}

		public EDMDBase()
		{
		}

		/// <summary>
		/// Compares case-insensitively by upper-casing both sides. The first hit is returned, and
		/// null comes back for a null array or no match.
		/// </summary>
		public EDMDItem GetItemByName(string name, EDMDItem[] items)
		{
			if (items != null)
			{
				foreach (EDMDItem item in items)
				{
					if (item.Name.ToUpper() == name.ToUpper())
					{
						return item;
					}
				}
			}
			return null;
		}
		public EDMDItem GetItemByInstance(EDMDItemInstance inst, EDMDItem[] items)
		{
			if (items != null)
			{
				foreach (EDMDItem item in items)
				{
					// Reference identity: the casts to object bypass any == overload, so only the
					// very same instance matches.
					if ((object)item.ItemInstance == (object)inst)
					{ return item; }
				}
			}
			return null;
		}
		// by Name
		public EDMDItem[] GetItemsByInstanceName(EDMDItemInstance inst, EDMDItem[] items)
		{
			// Matches each item's Identifier.Number against the instance's
			// InstanceName.ObjectName, exactly and case-sensitively. Matches are collected through
			// EDMD.Common.AddItem, so itms stays null when nothing matches.
			EDMDItem[] itms = null;
			if (inst == null) { return null; }

			if (items != null)
			{
				if (inst.InstanceName != null)
				{
					foreach (EDMDItem item in items)
					{
						if (item.Identifier != null)
						{
							if (item.Identifier.Number == inst.InstanceName.ObjectName)
							{
								EDMD.Common.AddItem(ref itms, item, "", false);
							}
						}
					}
				}
			}
			return itms;
		}
		// by refdes
		public EDMDItemInstance GetItemInstanceByName(string name, EDMDItem[] items)
		{
			// An empty name returns null at once. Otherwise the first item whose instance Name
			// equals name exactly is returned.
			if (name == "")
				return null;
			if (items != null)
			{
				foreach (EDMDItem item in items)
				{
					if (item.ItemInstance != null)
					{
						if (item.ItemInstance.Name == name)
						{ return item.ItemInstance; }
					}
				}
			}
			return null;
		}

		// by refdes
		public EDMDItem[] GetItemsByInstanceName(string instName, EDMDItem[] items)
		{
			EDMDItem[] itms = null;
			// Empty and null instName both yield null. Items with an empty ObjectName are skipped
			// and the rest compare case-insensitively, so "r1" matches "R1".
			if (instName == "") { return null; }
			if (items != null)
			{
				if (instName != null)
				{
					foreach (EDMDItem item in items)
					{
						if (item.ItemInstance != null)
						{
							if (item.ItemInstance.InstanceName != null)
							{
								if (item.ItemInstance.InstanceName.ObjectName != "")
								{
									if (item.ItemInstance.InstanceName.ObjectName.ToUpper() == instName.ToUpper())
									{
										EDMD.Common.AddItem(ref itms, item, "", false);
									}
								}
							}
						}
					}
				}
			}
			return itms;
		}

		// some usefull sub-function structures
		static public int GetArrayCount(System.Object[] oArr)
		{
			// A null array counts as 0 instead of throwing.
			if (oArr == null)
				return 0;

			return oArr.Length;
		}

		public EDMDItem[] GetItemsByType(string type, EDMDItem[] items)
		{
			// The result grows by one slot per match with Array.Resize, which allocates a new
			// array when itms is null. Three matches therefore give length 3, and with none the
			// result stays null.
			int newSz = 0;
			EDMDItem[] itms = null;
			if (items != null)
			{
				foreach (EDMDItem item in items)
				{
					if (item.ItemType != null)
					{
						// An empty ItemType never matches; otherwise the comparison ignores case.
						if (item.ItemType != "" && item.ItemType.ToUpper() == type.ToUpper())
						{
							System.Array.Resize(ref itms, newSz + 1);
							itms[newSz] = item;
							newSz++;
						}
					}
				}
			}
			return itms;
		}

		public double StringToDouble(string s)
		{
			// TryParse leaves 0.0 on failure, so null or unparseable text reads as zero. Parsing
			// follows the current culture.
			double val = 0.0;
			Double.TryParse(s, out val);
			return val;
		}
		public int StringToInteger(string s)
		{
			// Null, non-numeric or out-of-range text gives 0, so "3000000000" overflows Int32 and
			// returns 0.
			int val = 0;
			Int32.TryParse(s, out val);
			return val;
		}
		public bool StringToBool(string s)
		{
			// Only "true" or "false", in any letter case, parse; anything else gives false.
			bool val = false;
			bool.TryParse(s, out val);
			return val;
		}

		public EDMDItem GetItemById(string id, EDMDItem[] items)
		{
			if (items != null)
			{
				foreach (EDMDItem item in items)
				{
					// The id comparison ignores case, so "abc" finds an item with id "ABC"; the
					// first match wins.
					if (item.id.ToUpper() == id.ToUpper())
					{
						return item;
					}
				}
			}
			return null;
		}
		public EDMDInterStratumFeature[] GetFeaturesByType(string type, EDMDInterStratumFeature[] features)
		{
			EDMDInterStratumFeature[] feats = null;
			int newSz = 0;
			if (features != null)
			{
				foreach (EDMDInterStratumFeature feature in features)
				{
					// An empty type matches no feature. Otherwise InterStratumFeatureType compares
					// case-insensitively, and matches keep their array order.
					if (type != "" && feature.InterStratumFeatureType.ToUpper() == type.ToUpper())
					{
						System.Array.Resize(ref feats, newSz + 1);
						feats[newSz] = feature;
						newSz++;
					}
				}
			}
			return feats;
		}
		public EDMDItem GetItemByRefDes(string refDes, EDMDItem[] items)
		{
			// Tries the instance Name first, then falls back to a user property keyed REFDES. An
			// item is therefore found by "R1" whether the designator sits in Name or in that
			// property.
			EDMDItem item = this.GetItemByInstanceProperty("Name", refDes, items);
			if (item == null)
			{
				item = this.GetItemByInstanceProperty("REFDES", refDes, items);
			}
			return item;
		}
		// associates them by use of the attribute defined at configuration time
		public EDMDItem GetItemByInstanceProperty(string name, string value, EDMDItem[] items)
		{
			EDMDUserProperty prop = null;
			if (items != null)
			{
				foreach (EDMDItem item in items)
				{
					if (item.ItemInstance != null)
					{
						// With name "Name" the instance's own Name is checked first. A user
						// property with that key is still looked up afterwards, so either source
						// can match.
						if (name == "Name")
						{
							if (item.ItemInstance.Name == value)
							{
								return item;
							}
						}
						prop = GetPropertyByName(name, item.ItemInstance.UserProperty);
					}
					if (prop != null)
					{
						// Property values compare exactly, letter case included.
						if (prop.GetValue() == value)
						{
							return item;
						}
					}
				}
			}
			return null;
		}

		public EDMDItem GetItemByIdentifierNumber(string number, EDMDItem[] items)
		{
			if (items != null)
			{
				foreach (EDMDItem item in items)
				{
					// Exact, case-sensitive match on Identifier.Number; items without an
					// identifier or a number are skipped.
					if (item.Identifier != null && item.Identifier.Number != null)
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

		public EDMDItem GetItemByInstanceName(string name, EDMDItem[] items)
		{
			if (items != null)
			{
				foreach (EDMDItem item in items)
				{
					// Returns the first item whose instance's InstanceName.ObjectName equals name
					// exactly.
					if (item.ItemInstance != null
						&& item.ItemInstance.InstanceName != null
						&& item.ItemInstance.InstanceName.ObjectName == name
					)
					{
						return item;
					}
				}
			}

			return null;
		}

		public EDMDItem[] GetItemsByInstanceProperty(string name, string value, EDMDItem[] items)
		{
			EDMDItem[] itms = null;
			EDMDUserProperty prop = null;
			if (items != null)
			{
				foreach (EDMDItem item in items)
				{
					if (item.ItemInstance != null)
					{
						// Both the instance Name and a same-named user property are tested, so one
						// item is passed to AddItem twice when both match.
						if (name == "Name")
						{
							if (item.ItemInstance.Name == value)
							{
								EDMD.Common.AddItem(ref itms, item, "", false);
							}
						}
						prop = GetPropertyByName(name, item.ItemInstance.UserProperty);
						if (prop != null)
						{
							if (prop.GetValue() == value)
							{
								EDMD.Common.AddItem(ref itms, item, "", false);
							}
						}
					}

				}
			}
			return itms;
		}

		public EDMDItemInstance[] GetItemInstancesByItemName(string itemname, EDMDItem[] items)
		{
			EDMDItemInstance[] insts = null;
			int newSz = 0;
			if (items != null)
			{
				foreach (EDMDItem item in items)
				{
					if (item.ItemInstance != null)
					{
						// Only placed instances count, and neither the instance's Item nor
						// itemname may be empty. Item then compares case-insensitively.
						if (item.ItemInstance.IsPlaced())
						{
							if (item.ItemInstance.Item != "" && itemname != "")
							{
								if (item.ItemInstance.Item.ToUpper() == itemname.ToUpper())
								{
									System.Array.Resize(ref insts, newSz + 1);
									insts[newSz] = item.ItemInstance;
									newSz++;
								}
							}
						}
					}
				}
			}
			return insts;
		}

		public EDMDItemInstance[] GetItemInstances(EDMDItem[] items)
		{
			EDMDItemInstance[] insts = null;
			int newSz = 0;
			if (items != null)
			{
				foreach (EDMDItem item in items)
				{
					// Items without an instance are skipped; the rest keep array order.
					if (item.ItemInstance != null)
					{
						System.Array.Resize(ref insts, newSz + 1);
						insts[newSz] = item.ItemInstance;
						newSz++;
					}
				}
			}
			return insts;
		}

		public EDMDItem GetItemByShapeId(string shapeId, EDMDItem[] items)
		{
			if (items != null)
			{
				foreach (EDMDItem item in items)
				{
					if (item.Shape != null)
					{
						// An empty Shape or an empty shapeId never matches; otherwise the first
						// case-insensitive hit is returned.
						if (item.Shape != "" && shapeId != "")
						{
							if (item.Shape.ToUpper() == shapeId.ToUpper())
							{
								return item;
							}
						}
					}
				}
			}
			return null;
		}
		public EDMDItem[] GetItemsByIdentifierNumber(string identifierID, EDMDItem[] items)
		{
			System.Collections.Generic.List<EDMDItem> list = new System.Collections.Generic.List<EDMDItem>();
			if (items != null)
			{
				foreach (EDMDItem item in items)
				{
					// Only items whose ItemType is exactly "single" are considered, compared
					// case-sensitively unlike GetItemsByType. Their Identifier.Number must equal
					// identifierID.
					if (item.ItemType == "single")
					{
						if (item.Identifier.Number == identifierID)
						{
							list.Add(item);
						}
					}
				}
			}
			// An empty list becomes null, the same no-match value the other multi-result lookups
			// give.
			if (list.Count > 0)
				return list.ToArray();

			return null;
		}

		public EDMDUserProperty GetPropertyByName(string name, EDMDUserProperty[] props)
		{
			if (props != null)
			{
				foreach (EDMDUserProperty prop in props)
				{
					// When both key and name are non-empty the comparison ignores case. Otherwise
					// it is exact equality, so an empty name finds only a property with an empty
					// key.
					if (prop.Key.ObjectName != "" && name != "")
					{
						if (prop.Key.ObjectName.ToUpper() == name.ToUpper())
						{
							return prop;
						}
					}
					else // if both are blank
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

		public EDMDUserAnyProperty GetAnyPropertyByName(string name, EDMDUserProperty[] props)
		{
			if (props != null)
			{
				foreach (EDMDUserProperty prop in props)
				{
					// Exact runtime type test, so instances of subclasses of EDMDUserAnyProperty
					// are not returned.
					if (prop.GetType() == typeof(EDMDUserAnyProperty))
					{
						if (prop.Key.ObjectName != "" && name != "")
						{
							if (prop.Key.ObjectName.ToUpper() == name.ToUpper())
							{
								return (EDMDUserAnyProperty)prop;
							}
						}
						else // if both are blank
						{
							if (prop.Key.ObjectName == name)
							{
								return (EDMDUserAnyProperty)prop;
							}
						}
					}
				}
			}
			return null;
		}

		public string GetPropertyValueByName(string name, EDMDUserProperty[] props)
		{
			EDMDUserProperty prop = this.GetPropertyByName(name, props);
			if (prop != null)
			{
				return prop.GetValue();
			}
			// A missing property reads as the empty string, not null.
			return "";
		}

		static public cwUDTDEF.clsECADRevisions.IDFUnits UnitsEnumToIDFUnits(UnitsEnum units)
		{
			switch (units)
			{
				case UnitsEnum.Inches:
					return cwUDTDEF.clsECADRevisions.IDFUnits.Inches;
				case UnitsEnum.Metric:
					return cwUDTDEF.clsECADRevisions.IDFUnits.Metric;
				case UnitsEnum.Mils:
					return cwUDTDEF.clsECADRevisions.IDFUnits.Mils;
			}
			// Basic has no IDF counterpart and, like any unlisted value, maps to Metric.
			return cwUDTDEF.clsECADRevisions.IDFUnits.Metric;
		}

		static public UnitsEnum UnitsEnumFromIDFUnits(cwUDTDEF.clsECADRevisions.IDFUnits units)
		{
			switch (units)
			{
				case cwUDTDEF.clsECADRevisions.IDFUnits.Inches:
					return UnitsEnum.Inches;
				case cwUDTDEF.clsECADRevisions.IDFUnits.Metric:
					return UnitsEnum.Metric;
				case cwUDTDEF.clsECADRevisions.IDFUnits.Mils:
					return UnitsEnum.Mils;
			}
			// IDF units other than the three listed map to Metric.
			return UnitsEnum.Metric;
		}
		/// <summary>
		/// Export byte codes: 0 is mils, 1 (same as the CAD host) and 2 (millimetres) are metric. Any
		/// other code gives Metric.
		/// </summary>
		static public UnitsEnum UnitsEnumFromExportUnits(byte units)
		{
			switch (units)
			{
				case 0:
					return UnitsEnum.Mils;
				case 1:
					return UnitsEnum.Metric;
				case 2:
					return UnitsEnum.Metric;
			}
			return UnitsEnum.Metric;
		}

		public static double ConvertAngularUnits(double valIn, AngularUnitsEnum UnitsIn, AngularUnitsEnum UnitsOut)
		{
			switch (UnitsIn)
			{
				case AngularUnitsEnum.Degs:
					switch (UnitsOut)
					{
						case AngularUnitsEnum.Degs:
							return valIn;
						case AngularUnitsEnum.Rads:
							// For example, 180 degrees × (π/180) gives π radians, and 45 degrees ÷
							// 0.1 gives 450 tenths.
							return (valIn * (System.Math.PI / 180));
						case AngularUnitsEnum.TenthsDegs:
							return (valIn * (1 / UnitsArc));
					}
					break;
				case AngularUnitsEnum.Rads:
					switch (UnitsOut)
					{
						case AngularUnitsEnum.Degs:
							return (valIn * (180 / System.Math.PI));
						case AngularUnitsEnum.Rads:
							return valIn;
						case AngularUnitsEnum.TenthsDegs:
							// Radians reach tenths by way of degrees: π rad becomes 180 degrees,
							// then 1800 tenths.
							return (valIn * (180 / System.Math.PI) * (1 / UnitsArc));
					}
					break;
				case AngularUnitsEnum.TenthsDegs:
					switch (UnitsOut)
					{
						case AngularUnitsEnum.Degs:
							return (valIn * UnitsArc);
						case AngularUnitsEnum.Rads:
							return (valIn * UnitsArc * (System.Math.PI / 180));
						case AngularUnitsEnum.TenthsDegs:
							return valIn;
					}
					break;
			}
			// Pairs the switches do not cover, such as an undefined enum value, return the input
			// unchanged.
			return valIn;
		}

		public static double ConvertUnits(double valIn, UnitsEnum UnitsIn, UnitsEnum UnitsOut)
		{
			switch (UnitsIn)
			{
				case UnitsEnum.Inches:
					switch (UnitsOut)
					{
						case UnitsEnum.Inches:
							return valIn;
						case UnitsEnum.Metric:
							return (valIn * UnitsInch);
						case UnitsEnum.Mils:
							return (valIn / 0.001);
						case UnitsEnum.Basic:
							// Basic results are rounded to whole units: 2 in × 25.4 / (25.4/38100)
							// gives 76200.
							return System.Math.Round(valIn * UnitsInch / UnitsBasic, 0);
					}
					break;
				case UnitsEnum.Metric:
					switch (UnitsOut)
					{
						case UnitsEnum.Inches:
							return (valIn / UnitsInch);
						case UnitsEnum.Metric:
							return valIn;
						case UnitsEnum.Mils:
							// For example, 1 mm / 0.0254 gives about 39.37 mils.
							return (valIn / UnitsMils);
						case UnitsEnum.Basic:
							// For example, 1 mm / (25.4/38100) gives 1500 basic units.
							return System.Math.Round(valIn / UnitsBasic, 0);
					}
					break;
				case UnitsEnum.Mils:
					switch (UnitsOut)
					{
						case UnitsEnum.Inches:
							return (valIn * 0.001);
						case UnitsEnum.Metric:
							return (valIn * UnitsMils);
						case UnitsEnum.Mils:
							return valIn;
						case UnitsEnum.Basic:
							return System.Math.Round(valIn * UnitsMils / UnitsBasic, 0);
					}
					break;
				case UnitsEnum.Basic:
					switch (UnitsOut)
					{
						case UnitsEnum.Inches:
							return (valIn * UnitsBasic / UnitsInch);
						case UnitsEnum.Metric:
							// For example, 76200 basic × 25.4/38100 gives 50.8 mm. Conversions out
							// of Basic are not rounded.
							return (valIn * UnitsBasic);
						case UnitsEnum.Mils:
							return (valIn * UnitsBasic / UnitsMils);
						case UnitsEnum.Basic:
							// Basic to Basic still rounds, so a fractional basic input is snapped
							// to an integer.
							return System.Math.Round(valIn, 0);
					}
					break;
			}
			// Unhandled pairs return the value unconverted.
			return valIn;
		}
		public static UnitsEnum UnitsFromString(string units)
		{
			// Only the exact spellings listed match: all upper case, all lower case, or the
			// design-summary keys. Mixed case such as "Inches", or null, falls through to Metric.
			switch (units)
			{
				case "IDX_DESIGN_SUMMARY_UNITS_BASIC":
				case "BASIC":
				case "basic":
					return UnitsEnum.Basic;
				case "IDX_DESIGN_SUMMARY_UNITS_INCHES":
				case "IDX_DESIGN_SUMMARY_UNITS_INCH":
				case "INCHES":
				case "inches":
				case "IN":
				case "in":
					return UnitsEnum.Inches;
				case "IDX_DESIGN_SUMMARY_UNITS_MM":
				case "MM":
				case "mm":
					return UnitsEnum.Metric;
				case "IDX_DESIGN_SUMMARY_UNITS_MILS":
				case "IDX_DESIGN_SUMMARY_UNITS_MIL":
				case "MILS":
				case "mils":
				case "MIL":
				case "mil":
					return UnitsEnum.Mils;
			}
			return UnitsEnum.Metric;
		}

		public static AngularUnitsEnum AngularUnitsFromString(string units)
		{
			switch (units)
			{
				case "DEGREES":
				case "degrees":
				case "DEGS":
				case "degs":
					return AngularUnitsEnum.Degs;
				case "RADIANS":
				case "radians":
				case "RADS":
				case "rads":
					return AngularUnitsEnum.Rads;
			}
			// Any other text defaults to Degs, so TenthsDegs can never come from a string here.
			return AngularUnitsEnum.Degs;
		}

		public static string AngularUnitsToString(AngularUnitsEnum angUnits)
		{
			switch (angUnits)
			{
				case AngularUnitsEnum.Degs:
					return "degrees";
				case AngularUnitsEnum.Rads:
					return "radians";
			}
			// TenthsDegs has no string form and yields the empty string.
			return "";
		}

		public static string UnitsToString(UnitsEnum units)
		{
			// Each result is among the spellings UnitsFromString accepts, so these keys read back
			// to the same unit.
			switch (units)
			{
				case UnitsEnum.Basic:
					return "IDX_DESIGN_SUMMARY_UNITS_BASIC";
				case UnitsEnum.Inches:
					return "IDX_DESIGN_SUMMARY_UNITS_INCH";
				case UnitsEnum.Metric:
					return "IDX_DESIGN_SUMMARY_UNITS_MM";
				case UnitsEnum.Mils:
					return "IDX_DESIGN_SUMMARY_UNITS_MIL";
			}
			return "";
		}
		public static string UnitsToSmallString(UnitsEnum units)
		{
			// Of these, "basic", "mm" and "mil" are read back by UnitsFromString. "inch" is not
			// among its spellings and would read as Metric.
			switch (units)
			{
				case UnitsEnum.Basic:
					return "basic";
				case UnitsEnum.Inches:
					return "inch";
				case UnitsEnum.Metric:
					return "mm";
				case UnitsEnum.Mils:
					return "mil";
			}
			return "";
		}
		public static string UnitsToFundamentalString(UnitsEnum units)
		{
			// Basic has no fundamental unit name and gives the empty string.
			switch (units)
			{
				case UnitsEnum.Basic:
					return "";
				case UnitsEnum.Inches:
					return "in";
				case UnitsEnum.Metric:
					return "mm";
				case UnitsEnum.Mils:
					return "mil";
			}
			return "";
		}
	}
}
