/*
 * Models one placed occurrence of an item, such as a component, mounting hole, board outline or
 * area, in an XML exchange document. Placement is stored in one of two ways. For the IDX3_4x
 * schema the setters write XLOC, YLOC and ROTATION as named user properties; for other versions
 * they fill a Transformation that is created on first use. The getters pick their source by
 * whether Transformation exists, not by the schema version. Other data lives in the UserProperty
 * array, where an existing entry is updated and a missing one is appended. Revision status and
 * change notes come from the items whose name matches this instance, falling back to the parent
 * set through SetParent.
 */
#region Using Directives
using System;
using System.Data;
using System.Xml.Serialization;
#endregion
namespace EDMD3X
{
  /// <summary>
  /// Base of the two schema-tagged subclasses; XmlInclude lets XmlSerializer accept them wherever
  /// this type is declared.
  /// </summary>
  [XmlInclude(typeof(EDMDItemInstance5))]
  [XmlInclude(typeof(EDMDItemInstance9))]
  [System.Xml.Serialization.XmlType(AnonymousType = true, IncludeInSchema = false)]
  public class EDMDItemInstance : EDMDBase
  {

    /// <summary>
    /// Fallback item for GetChangeNote and GetStatus when the lookup by instance name returns null;
    /// it is only set through SetParent.
    /// </summary>
    EDMDItem mParentItem = null;
    /// <summary>
    /// Named user properties. The array starts null and grows through EDMD.Common.AddItem, which
    /// takes the field by ref so the field itself can be reassigned.
    /// </summary>
    [EDMDElement("UserProperty", "foundation")]
    public EDMDUserProperty[] UserProperty;

    #region Database Mappings

    [EDMDElement("pdm")]
    public EDMDName InstanceName;
    /// <summary>
    /// Holds the reference designator for components of non-IDX3_4x versions; the IDX3_4x component
    /// constructor stores it as a REFDES property instead.
    /// </summary>
    [EDMDElement("foundation")]
    public string Name;
    /// <summary>
    /// Placement for non-IDX3_4x versions. It stays null until a position or rotation setter
    /// creates it, and once present it makes GetX, GetY, GetSide and GetRotation read from it
    /// instead of the user properties.
    /// </summary>
    [EDMDElement("pdm")]
    public EDMDTransformation Transformation;
    [EDMDElement("pdm")]
    public string Item;
     
    /// <summary>
    /// Not serialized itself; it reads and writes the user property
    /// ICMIDX_ATTRIBUTE_HOLE_ASSOCIATED_PART, which carries the value in the XML.
    /// </summary>
    [XmlIgnore]
    public string AssociatedPart
    {
      get
      {
        EDMDUserProperty o = GetPropertyByName("ICMIDX_ATTRIBUTE_HOLE_ASSOCIATED_PART", UserProperty);
        if (o != null)
        {
          return o.GetValue();
        }
        // An absent property reads as an empty string, not null.
        return "";
      }
      set
      {
        EDMDUserProperty o = GetPropertyByName("ICMIDX_ATTRIBUTE_HOLE_ASSOCIATED_PART", UserProperty);
        // Null or empty assignments are stored as BOARD.
        if (string.IsNullOrEmpty(value))
        {
          value = "BOARD";
        }
        if (o == null)
        {
          // The property is created under the fixed scope MCADSYSTEM, not under a caller-supplied
          // scope as the other properties in this class are.
          o = new EDMDUserSimpleProperty10(false, false, new EDMDName("MCADSYSTEM", "ICMIDX_ATTRIBUTE_HOLE_ASSOCIATED_PART"), value);
          EDMD.Common.AddItem<EDMDUserProperty>(ref UserProperty, o, "", false);
        }
        else
        {
          o.SetValue(value);
        }
      }
    }

    #endregion Database Mappings


    /// <summary>
    /// For IDX3_4x, x goes into the XLOC property, updating an existing entry or appending a new
    /// one; scope is only used when the entry is created. For other versions x is written into
    /// Transformation, which is created first if needed. No unit conversion is done here.
    /// </summary>
    public void SetX(double x, string scope, Namespaces.EDMDSchemaVersion ver)
    {
      if (ver == Namespaces.EDMDSchemaVersion.IDX3_4x)
      {
        EDMDUserProperty u = this.GetPropertyByName("XLOC", this.UserProperty);
        if (u != null)
        {
          u.SetValue(x.ToString());
          return;
        }
        u = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "XLOC"), x.ToString());
        EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, u, "", false);
        return;
      }
      // Creating Transformation only here keeps it null for IDX3_4x instances, and that is what
      // makes the getters read the XLOC, YLOC and ROTATION properties for them.
      if (Transformation == null)
      {
        Transformation = new EDMDTransformation();
      }
      Transformation.SetX(x);
    }

    /// <summary>
    /// Same routing as SetX, using the YLOC property or the Y value of Transformation.
    /// </summary>
    public void SetY(double y, string scope, Namespaces.EDMDSchemaVersion ver)
    {
      if (ver == Namespaces.EDMDSchemaVersion.IDX3_4x)
      {
        EDMDUserProperty u = this.GetPropertyByName("YLOC", this.UserProperty);
        if (u != null)
        {
          u.SetValue(y.ToString());
          return;
        }
        u = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "YLOC"), y.ToString());
        EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, u, "", false);
        return;
      }

      if (Transformation == null)
      {
        Transformation = new EDMDTransformation();
      }
      Transformation.SetY(y);
    }

    /// <summary>
    /// Same routing as SetX, using the ROTATION property. Side and units are passed only to
    /// Transformation, so for IDX3_4x the raw number is stored without any unit or side.
    /// </summary>
    public void SetRotation(double rotation, string scope, string side, EDMDBase.AngularUnitsEnum units, Namespaces.EDMDSchemaVersion ver)
    {
      if (ver == Namespaces.EDMDSchemaVersion.IDX3_4x)
      {
        EDMDUserProperty u = this.GetPropertyByName("ROTATION", this.UserProperty);
        if (u != null)
        {
          u.SetValue(rotation.ToString());
          return;
        }
        u = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "ROTATION"), rotation.ToString());
        EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, u, "", false);
        return;
      }

      if (Transformation == null)
      {
        Transformation = new EDMDTransformation();
      }
      Transformation.SetRotation(rotation, side, units);
    }

    public bool IsPlaced()
    {
      string placed = this.GetPropertyValueByName("PLACED", this.UserProperty);
      return true;
    }

    /// <summary>
    /// The source is Transformation when present, otherwise the parsed XLOC property. Either value
    /// is then converted from unitsIn to unitsOut by EDMDBase.ConvertUnits.
    /// </summary>
    public double GetX(EDMDBase.UnitsEnum unitsIn, EDMDBase.UnitsEnum unitsOut)
    {
      if(Transformation != null)
      {
        return EDMDBase.ConvertUnits(Transformation.GetX(), unitsIn, unitsOut);
      }
      else
      {
        return EDMDBase.ConvertUnits(this.StringToDouble(this.GetPropertyValueByName("XLOC", this.UserProperty)), unitsIn, unitsOut);
      }
    }

    /// <summary>
    /// Mirrors GetX, using the Y value and the YLOC property.
    /// </summary>
    public double GetY(EDMDBase.UnitsEnum unitsIn, EDMDBase.UnitsEnum unitsOut)
    {
      if (Transformation != null)
      {
        return EDMDBase.ConvertUnits(Transformation.GetY(), unitsIn, unitsOut);
      }
      else
      {
        return EDMDBase.ConvertUnits(this.StringToDouble(this.GetPropertyValueByName("YLOC", this.UserProperty)), unitsIn, unitsOut);
      }      
    }

    /// <summary>
    /// Returns the side held by Transformation when present, otherwise the text of the SIDE user
    /// property.
    /// </summary>
    public string GetSide()
    {
      if (Transformation != null)
      {
        return Transformation.GetSide();
      }
      else
      {
        return this.GetPropertyValueByName("SIDE", this.UserProperty);
      }
    }

    /// <summary>
    /// Wraps an angle into the range [0, 360) by adding or removing whole turns: -90 gives 270, 450
    /// gives 90 and 720 gives 0.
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

    /// <summary>
    /// With a Transformation, the angle is read in degrees and wrapped into [0, 360). If
    /// EDMDMain.rotateBottomComponents is set and the side is bottom, it is then turned half a
    /// turn, so 270 becomes 90 and 45 becomes 225. Without a Transformation, the ROTATION property
    /// is parsed as stored and is not wrapped. Under the same flag it is negated for bottom-side
    /// instances, so 90 becomes -90.
    /// </summary>
    public double GetRotation(EDMDBase.AngularUnitsEnum unitsOut)
    {
      double f = 0;
      if (Transformation != null)
      {
        f = Transformation.GetRotation(EDMDBase.AngularUnitsEnum.Degs);
        f = GetAbsRotation(f);
        if ((EDMDMain.rotateBottomComponents) &&
            (GetSide() == cwUDTDEF.clsCommonBoardDefs.cnBottom))
        {
          if (f >= 180)
          {
            f -= 180;
          }
          else
          {
            f += 180;
          }
        }
        return f;
      }
      else
      {
        if (!EDMDMain.rotateBottomComponents)
        {
          return this.StringToDouble(this.GetPropertyValueByName("ROTATION", this.UserProperty));
        }
        if (this.GetSide() != cwUDTDEF.clsCommonBoardDefs.cnBottom)
        {
          return this.StringToDouble(this.GetPropertyValueByName("ROTATION", this.UserProperty));
        }
        return -this.StringToDouble(this.GetPropertyValueByName("ROTATION", this.UserProperty));
      }
    }

    /// <summary>
    /// Parameterless constructor that XmlSerializer needs to create instances while reading.
    /// </summary>
    public EDMDItemInstance()
    {
    }

    /// <summary>
    /// Returns an empty string when changes is null or when no candidate item has a note.
    /// Candidates are the items matching this instance's name, or the parent item when that lookup
    /// returns null. The first non-empty note, looked up by identifier number, wins.
    /// </summary>
    public string GetChangeNote(EDMDItem[] items, EDMDChanges changes, bool response)
    {
      string note = "";
      if (changes != null)
      {
        EDMDItem[] foundItems = GetItemsByInstanceName(this, items);
        // The fallback applies only to a null result, not to an empty array.
        if (foundItems == null && mParentItem != null)
        {
          EDMD.Common.AddItem<EDMDItem>(ref foundItems, mParentItem, "", false);
        }
        if (foundItems != null)
        {
          foreach (EDMDItem i in foundItems)
          {
            note = changes.GetNote(i.Identifier.Number, response);
            if (!string.IsNullOrEmpty(note))
            {
              break;
            }
          }
        }
      }
      return note;
    }

    /// <summary>
    /// Walks the same candidate items as GetChangeNote and returns the first status other than
    /// IS_UNCHANGED that passes the filter below; if none does, it returns IS_UNCHANGED.
    /// hasRejections is only ever set to true here and never cleared, so a caller can collect it
    /// across many instances.
    /// </summary>
    public cwUDTDEF.clsInstance.RevisionStatus GetStatus(EDMDItem[] items, ref bool hasRejections, EDMDChanges changes, bool isChangeFile)
    {
      EDMDItem[] foundItems = GetItemsByInstanceName(this, items);
      if (foundItems == null && this.GetParent() != null)
      {
        EDMD.Common.AddItem<EDMDItem>(ref foundItems, this.GetParent(), "", false);
      }

      if ( foundItems != null )
      {        
        foreach (EDMDItem foundItem in foundItems)
        {
          if (foundItem.GetInstanceStatus(changes) != cwUDTDEF.clsInstance.RevisionStatus.IS_UNCHANGED)
          {
            // Every item passes when the new IDX3 project option is off. With the option on, a
            // lone item passes in a file that is not a change file; otherwise only items whose
            // identifier Sequence is not 0 pass, which skips identifiers built by
            // EDMDIdentifier.ToPredecessorItem.
            if (!cwOPTDEF.clsOptions.Instance.UseNewIDX3Project ||
                (!isChangeFile && foundItems.Length <= 1) ||
                foundItem.Identifier.Sequence != 0)
            {
              if (foundItem.GetInstanceStatus(changes) == cwUDTDEF.clsInstance.RevisionStatus.IS_ADDED_REJECTED)
              {
                hasRejections = true;
              }
              
              return foundItem.GetInstanceStatus(changes);
            }
          }
        }
      }

      return cwUDTDEF.clsInstance.RevisionStatus.IS_UNCHANGED;
    }

    /// <summary>
    /// Updates STRATUMNAME in place when present; otherwise appends it under the given scope.
    /// </summary>
    public void SetStratumName(string stratumName, string scope)
    {
      EDMDUserProperty o = this.GetPropertyByName("STRATUMNAME", this.UserProperty);
      if (o != null)
      {
        o.SetValue(stratumName);
        return;
      }
      EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "STRATUMNAME"), stratumName), "", false);
    }

    public string GetStratumName()
    {
      return this.GetPropertyValueByName("STRATUMNAME", this.UserProperty);
    }

    /// <summary>
    /// Sets the fallback item used by GetChangeNote and GetStatus.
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
    /// The instance name is the text of boardInfo in the given scope. No user properties or
    /// placement are set.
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
    /// Component constructor. For IDX3_4x, mirror, refdes, part number, package, side and mounting
    /// offset become user properties; for other versions only refdes is kept, as Name. Placement
    /// then goes through SetX, SetY and SetRotation, so the version decides between position
    /// properties and Transformation, and the side is handed to Transformation.
    /// </summary>
    public EDMDItemInstance(string item, EDMDName name, double xLoc, double yLoc, double rotation, int mirror, string refdes, string partnum, string pkgname, bool onTop, double mntoffset, string scope, EDMDBase.AngularUnitsEnum angUnits, Namespaces.EDMDSchemaVersion version)
    {
      // The side text is cnTop unless onTop is false.
      string side = cwUDTDEF.clsCommonBoardDefs.cnTop;
      if (!onTop)
      {
        side = cwUDTDEF.clsCommonBoardDefs.cnBottom;
      }

      this.Item = item;
      this.InstanceName = name;
      if (version == Namespaces.EDMDSchemaVersion.IDX3_4x)
      {
        EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "MIRROR"), mirror.ToString()), "", false);
        EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "REFDES"), refdes), "", false);
        EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PARTNUM"), partnum), "", false);
        EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PKGNAME"), pkgname), "", false);
        EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "SIDE"), side), "", false);
        EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "MNTOFFSET"), mntoffset.ToString()), "", false);
      }
      else
      {
        Name = refdes;
      }

      this.SetX(xLoc, scope, version);
      this.SetY(yLoc, scope, version);
      this.SetRotation(rotation, scope, side, angUnits, version);

    }

    /// <summary>
    /// Mounting-hole constructor. Placement is routed by version, with the side fixed to top, while
    /// MHNAME and PADSTACK are always added as user properties.
    /// </summary>
    public EDMDItemInstance(string item, EDMDName name, double xLoc, double yLoc, double rotation, string scope, string mtgHoleName, string padstack, Namespaces.EDMDSchemaVersion version, EDMDBase.AngularUnitsEnum angUnits) : this(item, name)
    {
      this.SetX(xLoc, scope, version);
      this.SetY(yLoc, scope, version);
      this.SetRotation(rotation, scope, cwUDTDEF.clsCommonBoardDefs.cnTop, angUnits, version);
      EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "MHNAME"), mtgHoleName), "", false);
      EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PADSTACK"), padstack), "", false);
    }


    /// <summary>
    /// Version-free component constructor. The chained constructor first writes XLOC, YLOC and
    /// ROTATION as properties, so Transformation stays null, and the component properties follow
    /// them in the array.
    /// </summary>
    public EDMDItemInstance(string item, EDMDName name, double xLoc, double yLoc, double rotation, int mirror, string refdes, string partnum, string pkgname, bool onTop, double mntoffset, string scope) : this(item, name, xLoc, yLoc, rotation, scope)
    {
      string side = cwUDTDEF.clsCommonBoardDefs.cnTop;
      if (!onTop)
      {
        side = cwUDTDEF.clsCommonBoardDefs.cnBottom;
      }

      EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "MIRROR"), mirror.ToString()), "", false);
      EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "REFDES"), refdes), "", false);
      EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PARTNUM"), partnum), "", false);
      EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PKGNAME"), pkgname), "", false);
      EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "SIDE"), side), "", false);
      EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "MNTOFFSET"), mntoffset.ToString()), "", false);
    }

    /// <summary>
    /// Always stores placement as XLOC, YLOC and ROTATION properties whatever the schema version,
    /// so the getters read those properties.
    /// </summary>
    public EDMDItemInstance(string item, EDMDName name, double xLoc, double yLoc, double rotation, string scope) : this(item, name)
    {
      EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "XLOC"), xLoc.ToString()), "", false);
      EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "YLOC"), yLoc.ToString()), "", false);
      EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "ROTATION"), rotation.ToString()), "", false);
      
    }

    /// <summary>
    /// Version-free mounting-hole constructor: the chained constructor adds the position
    /// properties, then MHNAME and PADSTACK are appended.
    /// </summary>
    public EDMDItemInstance(string item, EDMDName name, double xLoc, double yLoc, double rotation, string mtgHoleName, string padstack, string scope) : this(item, name, xLoc, yLoc, rotation, scope)
    {
      EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "MHNAME"), mtgHoleName), "", false);
      EDMD.Common.AddItem<EDMDUserProperty>(ref this.UserProperty, new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "PADSTACK"), padstack), "", false);
    }

    /// <summary>
    /// Builds the board-outline instance with exactly two properties, TYPE set to BOARDOUTLINE and
    /// THICKNESS. The instance name keeps the boardInfo text for IDX3_4x and is renamed
    /// BoardOutline for other versions. Placement is left unset.
    /// </summary>
    public static EDMDItemInstance GetDefaultBoardInstance(double thickness, EDMDMain.EDMDBoardInfo boardInfo, string boardGeometryItem, string scope, Namespaces.EDMDSchemaVersion version)
    {
      EDMDItemInstance itemInstance =  new EDMDItemInstance(boardGeometryItem, new EDMDName(scope, boardInfo.ToString()));
      // The two-argument constructor adds no properties, so this array is the whole property list.
      itemInstance.UserProperty = new EDMDUserSimpleProperty10[2];
      itemInstance.UserProperty[0] = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "TYPE"), "BOARDOUTLINE");
      itemInstance.UserProperty[1] = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "THICKNESS"), thickness.ToString());
      if (version != Namespaces.EDMDSchemaVersion.IDX3_4x)
      {        
        itemInstance.InstanceName.ObjectName = "BoardOutline";
      }

      return itemInstance;
    }

    /// <summary>
    /// Area constructor. Only the exact, case-sensitive type Placement Group Area stores just SIDE.
    /// Any other type stores TYPE, THICKNESS and SIDE, in that order.
    /// </summary>
    public EDMDItemInstance(string item, EDMDName name, string type, double thickness, string scope, string side) : this(item, name)
    {
      if (type == "Placement Group Area")
      {
        this.UserProperty = new EDMDUserSimpleProperty10[1];
        UserProperty[0] = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "SIDE"), side);

      }
      else
      {
        this.UserProperty = new EDMDUserSimpleProperty10[3];
        UserProperty[0] = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "TYPE"), type);
        UserProperty[1] = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "THICKNESS"), thickness.ToString());
        UserProperty[2] = new EDMDUserSimpleProperty10(false, false, new EDMDName(scope, "SIDE"), side);
      }
    }

    /// <summary>
    /// Reads only the SIDE property, even when a Transformation exists. A missing or empty value,
    /// or one that matches no case after upper-casing, gives NONE.
    /// </summary>
    public cwUDTDEF.clsKeepout.RoutingLayers GetRoutingLayer()
    {
      string side = GetPropertyValueByName("SIDE", UserProperty);
      if (string.IsNullOrEmpty(side))
      {
        return cwUDTDEF.clsKeepout.RoutingLayers.NONE;
      }

      switch (side.ToUpper())
      {
        case cwUDTDEF.clsCommonBoardDefs.cnAll:
          {
            return cwUDTDEF.clsKeepout.RoutingLayers.ALL;
          }
        case cwUDTDEF.clsCommonBoardDefs.cnBoth:
          {
            return cwUDTDEF.clsKeepout.RoutingLayers.BOTH;
          }
        case cwUDTDEF.clsCommonBoardDefs.cnBottom:
          {
            return cwUDTDEF.clsKeepout.RoutingLayers.Bottom;
          }
        case cwUDTDEF.clsCommonBoardDefs.cnInner:
          {
            return cwUDTDEF.clsKeepout.RoutingLayers.Inner;
          }
        case cwUDTDEF.clsCommonBoardDefs.cnTop:
          {
            return cwUDTDEF.clsKeepout.RoutingLayers.Top;
          }
      }

      return cwUDTDEF.clsKeepout.RoutingLayers.NONE;

    }
  }

  /// <summary>
  /// Variant tagged for the foundation namespace.
  /// </summary>
  [EDMDType("foundation", "EDMDItemInstance")]
	public class EDMDItemInstance5 : EDMDItemInstance
	{
	}

	/// <summary>
	/// Variant tagged for the pdm namespace, derived from the foundation variant.
	/// </summary>
	[EDMDType("pdm", "EDMDItemInstance")]
	public class EDMDItemInstance9 : EDMDItemInstance5
	{
	}
}
