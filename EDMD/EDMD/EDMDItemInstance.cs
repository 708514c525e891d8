/*
 * Represents one placed instance of an item (component, mounting hole or board outline) and stores
 * its position, rotation, side and attributes in a form chosen by schema version. Under EDMD52
 * each value is a named user property such as XLOC or ROTATION, updated in place or appended.
 * Under other versions position and rotation go into a Transformation created on first use.
 * Getters prefer the Transformation when it exists and otherwise parse the user properties. Change
 * notes and revision status come from the items that match this instance, with the item set by
 * SetParent as fallback.
 */
using cwOPTDEF;
using System;
using System.Xml.Serialization;
using cwUDTDEF;

namespace EDMD
{
	[System.Xml.Serialization.XmlType(AnonymousType = true, IncludeInSchema = false)]
	[XmlInclude(typeof(EDMDItemInstance5)), XmlInclude(typeof(EDMDItemInstance9))]
	public class EDMDItemInstance : EDMDBase
	{
		/// <summary>
		/// Fallback item for GetChangeNote and GetStatus when no item in the supplied array matches
		/// this instance. It is set only through SetParent.
		/// </summary>
		private EDMDItem mParentItem;

		[EDMDElement("pdm")]
		public string Item;

		[EDMDElement("UserProperty", "foundation")]
		public EDMDUserProperty[] UserProperty = null;

		[EDMDElement("pdm")]
		public EDMDName InstanceName = null;

		[EDMDElement("foundation")]
		public string Name = null;

		[EDMDElement("pdm")]
		public EDMDTransformation Transformation = null;

		[System.Xml.Serialization.XmlIgnore()]
		public string AssociatedPart
		{
			get
			{
				// Returns "" when no such property exists.
				EDMDUserProperty propertyByName = GetPropertyByName("ICMIDX_ATTRIBUTE_HOLE_ASSOCIATED_PART", UserProperty);
				if (propertyByName != null)
				{
					return propertyByName.GetValue();
				}
				return "";
			}
			set
			{
				EDMDUserProperty propertyByName = GetPropertyByName("ICMIDX_ATTRIBUTE_HOLE_ASSOCIATED_PART", UserProperty);
				// Null or empty input is stored as "BOARD", so this setter never writes an empty
				// value.
				if (string.IsNullOrEmpty(value))
				{
					value = "BOARD";
				}
				if (propertyByName == null)
				{
					// A missing property is created under the fixed scope "MCAD" rather than a
					// caller-supplied scope.
					propertyByName = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCAD", "ICMIDX_ATTRIBUTE_HOLE_ASSOCIATED_PART"), value);
					Common.AddItem<EDMDUserProperty>(ref UserProperty, propertyByName, "", false);
					return;
				}
				propertyByName.SetValue(value);
			}
		}

		public void SetX(double x, string scope, Namespaces.EDMDSchemaVersion ver)
		{
			// EDMD52 keeps the coordinate as an XLOC user property. An existing property is
			// updated in place so no duplicate is appended; SetY and SetRotation follow the same
			// pattern.
			if (ver == Namespaces.EDMDSchemaVersion.EDMD52)
			{
				EDMDUserProperty propertyByName = GetPropertyByName("XLOC", UserProperty);
				if (propertyByName != null)
				{
					propertyByName.SetValue(x.ToString());
					return;
				}
				propertyByName = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "XLOC"), x.ToString());
				Common.AddItem(ref UserProperty, propertyByName, "", false);
				return;
			}
			else
			{
				// Other versions create the Transformation on first use and write the translation
				// there instead of to properties.
				if (Transformation == null)
				{
					Transformation = new EDMDTransformation();
				}
				Transformation.SetX(x);
			}
		}

		public void SetY(double y, string scope, Namespaces.EDMDSchemaVersion ver)
		{
			if (ver == Namespaces.EDMDSchemaVersion.EDMD52)
			{
				EDMDUserProperty propertyByName = GetPropertyByName("YLOC", UserProperty);
				if (propertyByName != null)
				{
					propertyByName.SetValue(y.ToString());
					return;
				}
				propertyByName = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "YLOC"), y.ToString());
				Common.AddItem(ref UserProperty, propertyByName, "", false);
				return;
			}
			else
			{
				if (Transformation == null)
				{
					Transformation = new EDMDTransformation();
				}
				Transformation.SetY(y);
			}
		}

		public void SetRotation(double rotation, string scope, string side, EDMDBase.AngularUnitsEnum units, Namespaces.EDMDSchemaVersion ver)
		{
			if (ver == Namespaces.EDMDSchemaVersion.EDMD52)
			{
				// The EDMD52 path stores the raw number; it ignores both side and units.
				EDMDUserProperty propertyByName = GetPropertyByName("ROTATION", UserProperty);
				if (propertyByName != null)
				{
					propertyByName.SetValue(rotation.ToString());
					return;
				}
				propertyByName = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "ROTATION"), rotation.ToString());
				Common.AddItem(ref UserProperty, propertyByName, "", false);
				return;
			}
			else
			{
				if (Transformation == null)
				{
					Transformation = new EDMDTransformation();
				}
				// The side is passed on, so a BOTTOM placement is stored as a reflected matrix.
				Transformation.SetRotation(rotation, side, units);
			}
		}

		public bool IsPlaced()
		{
			GetPropertyValueByName("PLACED", UserProperty);
			return true;
		}

		public double GetX(EDMDBase.UnitsEnum unitsIn, EDMDBase.UnitsEnum unitsOut)
		{
			// The Transformation takes priority whenever it exists, even if an XLOC property is
			// also present. The value is converted from unitsIn to unitsOut.
			if (Transformation != null)
			{
				return ConvertUnits(Transformation.GetX(), unitsIn, unitsOut);
			}
			return ConvertUnits(StringToDouble(GetPropertyValueByName("XLOC", UserProperty)), unitsIn, unitsOut);
		}

		public double GetY(EDMDBase.UnitsEnum unitsIn, EDMDBase.UnitsEnum unitsOut)
		{
			if (Transformation != null)
			{
				return ConvertUnits(Transformation.GetY(), unitsIn, unitsOut);
			}
			return ConvertUnits(StringToDouble(GetPropertyValueByName("YLOC", UserProperty)), unitsIn, unitsOut);
		}

		public string GetSide()
		{
			// When a Transformation exists, the side is derived from the shape of its matrix;
			// otherwise it is read from the SIDE property.
			if (Transformation != null)
			{
				return Transformation.GetSide();
			}
			return GetPropertyValueByName("SIDE", UserProperty);
		}

		/// <summary>
		/// Normalizes degrees into the range [0, 360). For example, -90 becomes 270 and 450 becomes
		/// 90.
		/// </summary>
		private double GetAbsRotation(double rotation)
		{
			while (rotation < 0.0)
			{
				rotation += 360.0;
			}
			while (rotation >= 360.0)
			{
				rotation -= 360.0;
			}
			return rotation;
		}

		public double GetRotation(EDMDBase.AngularUnitsEnum unitsOut)
		{
			double num = 0.0;
			if (Transformation != null)
			{
				num = Transformation.GetRotation(EDMDBase.AngularUnitsEnum.Degs);
				num = GetAbsRotation(num);
				// With rotateBottomComponents set, a bottom-side angle is turned by half a turn
				// and stays within [0, 360). For example, 90 becomes 270 and 200 becomes 20.
				if (EDMDMain.rotateBottomComponents && GetSide() == "BOTTOM")
				{
					if (num >= 180.0)
					{
						num -= 180.0;
					}
					else
					{
						num += 180.0;
					}
				}
				return num;
			}
			// The property path does not normalize; a bottom-side angle is simply negated, so 90
			// is returned as -90.
			if (EDMDMain.rotateBottomComponents && GetSide() == "BOTTOM")
			{
				return -StringToDouble(GetPropertyValueByName("ROTATION", UserProperty));
			}
			return StringToDouble(GetPropertyValueByName("ROTATION", UserProperty));
		}

		public string GetChangeNote(EDMDItem[] items, EDMDChanges changes, bool response)
		{
			string result = "";
			if (changes != null)
			{
				// Looks up the items in items that match this instance. When none match, the
				// parent item is tried on its own.
				EDMDItem[] itemsByInstanceName = GetItemsByInstanceName(this, items);
				if (itemsByInstanceName == null && mParentItem != null)
				{
				    Common.AddItem<EDMDItem>(ref itemsByInstanceName, mParentItem, string.Empty, false);
				}
				if (itemsByInstanceName != null)
				{
					EDMDItem[] array = itemsByInstanceName;
					// The first item whose identifier Number has a non-empty note wins. The result
					// stays "" if changes is null or nothing matches.
					for (int i = 0; i < array.Length; i++)
					{
						result = changes.GetNote(array[i].Identifier.Number, response);
						if (!string.IsNullOrEmpty(result))
						{
							break;
						}
					}
				}
			}
			return result;
		}

		public clsInstance.RevisionStatus GetStatus(EDMDItem[] items, ref bool hasRejections, EDMDChanges changes)
		{
			EDMDItem[] itemsByInstanceName = GetItemsByInstanceName(this, items);
			if (itemsByInstanceName == null && GetParent() != null)
			{
				Common.AddItem<EDMDItem>(ref itemsByInstanceName, GetParent(), "", false);
			}
			if (itemsByInstanceName != null)
			{
				// The first item whose status is not eAliasUnchanged decides the result.
				// hasRejections is only ever set to true here and never cleared, so a caller can
				// accumulate it over many instances.
				foreach (EDMDItem edmditem in itemsByInstanceName)
				{
					if (edmditem.GetInstanceStatus(changes) != clsInstance.RevisionStatus.eAliasUnchanged)
					{
						if (edmditem.GetInstanceStatus(changes) == clsInstance.RevisionStatus.eAliasRejected)
						{
							hasRejections = true;
						}
						return edmditem.GetInstanceStatus(changes);
					}
				}
			}
			return clsInstance.RevisionStatus.eAliasUnchanged;
		}

		public void SetStratumName(string stratumName, string scope)
		{
			// Updates an existing STRATUMNAME property, or appends a new one under the given
			// scope.
			EDMDUserProperty propertyByName = GetPropertyByName("STRATUMNAME", UserProperty);
			if (propertyByName != null)
			{
				propertyByName.SetValue(stratumName);
				return;
			}
			propertyByName = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "STRATUMNAME"), stratumName);
			Common.AddItem(ref UserProperty, propertyByName, "", false);
		}

		public string GetStratumName()
		{
			return GetPropertyValueByName("STRATUMNAME", UserProperty);
		}

		public void SetParent(EDMDItem item)
		{
			mParentItem = item;
		}

		public EDMDItem GetParent()
		{
			return mParentItem;
		}

		public EDMDItemInstance()
		{
		}

		public EDMDItemInstance(string item, EDMDMain.EDMDBoardInfo boardInfo, string scope)
		{
			this.Item = item;
			// Names the instance with the board info's string form, under the given scope.
			this.InstanceName = new EDMDName(scope, boardInfo.ToString());
		}

		public EDMDItemInstance(string item, EDMDName name)
		{
			Item = item;
			InstanceName = name;
		}

		/// <summary>
		/// Component placement. For EDMD52 the part attributes become user properties and position
		/// follows as properties. For other versions only refdes is kept, as Name, and position
		/// goes into a Transformation that is reflected for a bottom placement.
		/// </summary>
		public EDMDItemInstance(string item, EDMDName name, double xLoc, double yLoc, double rotation, int mirror, string refdes, string partnum, string pkgname, bool onTop, double mntoffset, string scope, EDMDBase.AngularUnitsEnum angUnits, Namespaces.EDMDSchemaVersion version)
		{
			string str = "TOP";
			if (!onTop)
			{
				str = "BOTTOM";
			}
			this.Item = item;
			this.InstanceName = name;
			if (version == Namespaces.EDMDSchemaVersion.EDMD52)
			{
				Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "MIRROR"), mirror.ToString()), "", false);
				Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "REFDES"), refdes), "", false);
				Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PARTNUM"), partnum), "", false);
				Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PKGNAME"), pkgname), "", false);
				// SIDE is written as TOP or BOTTOM from onTop. GetSide and GetRotation read it
				// back when no Transformation exists.
				Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "SIDE"), str), "", false);
				Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "MNTOFFSET"), mntoffset.ToString()), "", false);
			}
			else
			{
				// Outside EDMD52, mirror, part number, package and mounting offset are not stored
				// at all.
				Name = refdes;
			}
			// These calls run after the version branch and choose the same storage form. Under
			// EDMD52 the properties therefore end in this order: MIRROR, REFDES, PARTNUM, PKGNAME,
			// SIDE, MNTOFFSET, then XLOC, YLOC and ROTATION.
			SetX(xLoc, scope, version);
			SetY(yLoc, scope, version);
			SetRotation(rotation, scope, str, angUnits, version);
		}

		/// <summary>
		/// Mounting-hole placement. Position follows the version rule of SetX, SetY and
		/// SetRotation, with the side fixed at TOP. MHNAME and PADSTACK are appended as user
		/// properties for every schema version.
		/// </summary>
		public EDMDItemInstance(string item, EDMDName name, double xLoc, double yLoc, double rotation, string scope, string mtgHoleName, string padstack, Namespaces.EDMDSchemaVersion version, EDMDBase.AngularUnitsEnum angUnits) : this(item, name)
		{
			SetX(xLoc, scope, version);
			SetY(yLoc, scope, version);
			SetRotation(rotation, scope, "TOP", angUnits, version);
			Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "MHNAME"), mtgHoleName), "", false);
			Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PADSTACK"), padstack), "", false);
		}

		/// <summary>
		/// Version-free component placement. The chained constructor appends XLOC, YLOC and
		/// ROTATION, the part attributes follow, and no Transformation is created.
		/// </summary>
		public EDMDItemInstance(string item, EDMDName name, double xLoc, double yLoc, double rotation, int mirror, string refdes, string partnum, string pkgname, bool onTop, double mntoffset, string scope) : this(item, name, xLoc, yLoc, rotation, scope)
		{
			string str = "TOP";
			if (!onTop)
			{
				str = "BOTTOM";
			}
			Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "MIRROR"), mirror.ToString()), "", false);
			Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "REFDES"), refdes), "", false);
			Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PARTNUM"), partnum), "", false);
			Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PKGNAME"), pkgname), "", false);
			Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "SIDE"), str), "", false);
			Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "MNTOFFSET"), mntoffset.ToString()), "", false);
		}

		/// <summary>
		/// Appends the position as raw property strings, with no unit or angle conversion.
		/// </summary>
		public EDMDItemInstance(string item, EDMDName name, double xLoc, double yLoc, double rotation, string scope) : this(item, name)
		{
			Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "XLOC"), xLoc.ToString()), "", false);
			Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "YLOC"), yLoc.ToString()), "", false);
			Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "ROTATION"), rotation.ToString()), "", false);
		}

		/// <summary>
		/// Version-free mounting hole: the position properties come first, then MHNAME and
		/// PADSTACK.
		/// </summary>
		public EDMDItemInstance(string item, EDMDName name, double xLoc, double yLoc, double rotation, string mtgHoleName, string padstack, string scope) : this(item, name, xLoc, yLoc, rotation, scope)
		{
			Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "MHNAME"), mtgHoleName), "", false);
			Common.AddItem<EDMDUserProperty>(ref UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PADSTACK"), padstack), "", false);
		}

		/// <summary>
		/// Builds a board outline instance whose properties are exactly TYPE=BOARDOUTLINE and
		/// THICKNESS. Outside EDMD52, the object name of the instance name is overwritten with
		/// "BoardOutline".
		/// </summary>
		public static EDMDItemInstance GetDefaultBoardInstance(double thickness, EDMDMain.EDMDBoardInfo boardInfo, string boardGeometryItem, string scope, Namespaces.EDMDSchemaVersion version)
		{
			EDMDItemInstance boardInstance = new EDMDItemInstance(boardGeometryItem, new EDMDName(scope, boardInfo.ToString()));
			EDMDItemInstance target = boardInstance;
			// The array is created as EDMDUserSimpleProperty10[]. Because of array covariance,
			// storing any other EDMDUserProperty subtype directly into it would throw
			// ArrayTypeMismatchException.
			EDMDUserProperty[] array = new EDMDUserSimpleProperty10[2];
			target.UserProperty = array;
			boardInstance.UserProperty[0] = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "TYPE"), "BOARDOUTLINE");
			boardInstance.UserProperty[1] = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "THICKNESS"), thickness.ToString());
			if (version != Namespaces.EDMDSchemaVersion.EDMD52)
			{
				boardInstance.InstanceName.ObjectName = "BoardOutline";
			}
			return boardInstance;
		}

		public EDMDItemInstance(string item, EDMDName name, string type, double thickness, string scope, string side) : this(item, name)
		{
			EDMDItemInstance target = this;
			// Replaces the user properties with exactly TYPE, THICKNESS and SIDE, in that order.
			// The same array covariance rule applies to this array.
			EDMDUserProperty[] array = new EDMDUserSimpleProperty10[3];
			target.UserProperty = array;
			UserProperty[0] = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "TYPE"), type);
			UserProperty[1] = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "THICKNESS"), thickness.ToString());
			UserProperty[2] = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "SIDE"), side);
		}

		public clsKeepout.RoutingLayers GetRoutingLayer()
		{
			// Maps the SIDE property to a routing layer without regard to case. For example,
			// "bottom" gives eBottom, while a missing, empty or unrecognized value gives eUnknown.
			string propertyValueByName = GetPropertyValueByName("SIDE", UserProperty);
			if (string.IsNullOrEmpty(propertyValueByName))
			{
				return clsKeepout.RoutingLayers.eUnknown;
			}
			string side = propertyValueByName.ToUpper();
			if (side != null)
			{
				if (side == "ALL")
				{
					return clsKeepout.RoutingLayers.eAll;
				}
				if (side == "BOTH")
				{
					return clsKeepout.RoutingLayers.eBoth;
				}
				if (side == "BOTTOM")
				{
					return clsKeepout.RoutingLayers.eBottom;
				}
				if (side == "INNER")
				{
					return clsKeepout.RoutingLayers.eInner;
				}
				if (side == "TOP")
				{
					return clsKeepout.RoutingLayers.eTop;
				}
			}
			return clsKeepout.RoutingLayers.eUnknown;
		}
	}
}
