/*
 * Converts a parsed EDMD data set into cwUDTDEF board and component objects. ToUDTBoard builds the
 * board: an outline extrusion from its first shape, a subtracted extrusion for each later inverted
 * shape, and then cut-outs. ToUDTParts turns assembly components and their latest item instances
 * into parts that share a part-number and package key, and sets each placement's change state by
 * looking for the same instance ID in earlier revisions and in mChanges. Curve geometry goes
 * through ShapeFromCompositeCurve, which calls CheckPoints so that each new curve joins the end of
 * the previous segment. GetLatestInstances reads parents through GetParent, which are set by
 * SetParent in SetItemInstanceParents.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Xml.Serialization;
using cwUDTDEF;

namespace EDMD30
{
  public partial class EDMDDataSetBody : EDMDBase
  {
    /// <summary>
    /// Three separate flags for the kind of change an instance has. This is a nested class, not the
    /// clsInstance.InstanceChanged enum that the conversion methods below assign.
    /// </summary>
    public class InstanceChanged
    {
      public bool IsAdded;
      public bool IsDeleted;
      public bool IsMoved;
    }

    /// <summary>
    /// Builds the board from the main board item: its name, its height in metric, one instance, an
    /// outline extrusion and subtracted extrusions for holes. The height is returned through
    /// boardHeight. When no board item is found, the board still gets an ID, an instance and
    /// cut-outs, but no shape or height.
    /// </summary>
    public clsBoard ToUDTBoard(EDMDMain.EDMDBoardInfo boardInfo, clsECADRevisions prevRevs, ref clsImportError[] importErrs, ref double boardHeight)
    {
      clsBoard ret = new clsBoard();

      string thickness = "";
      double height = 0;
      EDMDCompositeCurve[] cCurves = null;
      clsExtrusion ext = null;
      EDMDShapeElement[] shapes = null;


      // The Expedition lookup is tried first. The ProE lookup runs only when it finds nothing.
      EDMDItem mainItem = GetBoardItemFromExpedition();

      if (mainItem == null)
      {
        mainItem = GetBoardItemFromProE();
      }
      if (mainItem != null)
      {
        thickness = GetPropertyValueByName("THICKNESS", mainItem.ItemInstance.UserProperty);
        ret.Name = boardInfo.boardName;

        // A missing THICKNESS property leaves the height at 0. A value that is present but not
        // numeric makes double.Parse throw.
        if (thickness != "")
        {
          height = double.Parse(thickness);
        }
        // The thickness is read in the data set's units (mUnits) and converted to metric before it
        // is handed back to the caller.
        boardHeight = ConvertUnits(height, mUnits, UnitsEnum.Metric);

        shapes = GetShapes(GetStratum(mainItem.ItemInstance));

        if (shapes != null)
        {
          // Only the first shape element defines the outer outline. The remaining elements are
          // looked at in the loop below.
          cCurves = GetCompositeCurves(GetDefiningShape(shapes[0]));
        }

        clsInstance inst = ret.AddInstance();
        inst.OnTop = true;
        inst.ID = mainItem.Identifier.Number;
        inst.EDMDAssemblyID = mainItem.Identifier.Number;

        ret.Type = clsBaseComponent.ComponentType.cwBoard;
        ret.Name = boardInfo.boardName;

        // The first extrusion is reused if the shape already has one, so the outline always goes
        // into Extrusions[0].
        if (ret.Shape.nExtrusions == 0)
        {
          ext = ret.Shape.AddExtrusion();
        }
        else
        {
          ext = ret.Shape.Extrusions[0];
        }

        if (cCurves != null)
        {
          this.ShapeFromCompositeCurves(cCurves, ext);
          // The loop starts at 1 because shape 0 is the outline. Only inverted shapes are used,
          // and each one gets its own cwSubtract extrusion, so it is cut out of the board. Shapes
          // that are not inverted are ignored.
          for (int i=1; i<shapes.Length; i++)
          {
            if (shapes[i].Inverted)
            {
              cCurves = GetCompositeCurves(GetDefiningShape(shapes[i]));
              ext = ret.Shape.AddExtrusion();
              ext.ExtrudeType = clsExtrusion.enmExtrudeType.cwSubtract;
              this.ShapeFromCompositeCurves(cCurves, ext);
            }
          }  
        }
      }

      // The board ID comes from boardInfo, not from the EDMD identifier. The instance IDs set
      // above come from the EDMD identifier.
      ret.ID = boardInfo.ToString();
      // This guarantees at least one instance when no main item was found and the block above was
      // skipped.
      if (ret.Instances == null)
        ret.AddInstance();
      
      ToUDTCutOuts(boardInfo, ret, prevRevs);
      
      return ret;
    }

    /// <summary>
    /// Returns the first component whose PartNumber and Name both equal the part's. Revisions are
    /// searched from index 0 upward, then each board in turn. Returns null when prevRevs is null or
    /// nothing matches.
    /// </summary>
    private cwUDTDEF.clsComponent FindComponentInPreviousRevision(cwUDTDEF.clsComponent part, cwUDTDEF.clsECADRevisions prevRevs)
    {
      if (prevRevs != null)
      {
        foreach (cwUDTDEF.clsRevision rev in prevRevs.Revisions)
        {
          if (rev.objECAD.Boards != null)
          {
            foreach (cwUDTDEF.clsBoard brd in rev.objECAD.Boards)
            {
              if (brd.Components != null)
              {
                foreach (cwUDTDEF.clsComponent comp in brd.Components)
                {
                  if (comp.PartNumber == part.PartNumber && comp.Name == part.Name)
                  {
                    return comp;
                  }
                }
              }
            }
          }
        }
      }


      return null;
    }

    /// <summary>
    /// Finds the instance with the same ID in earlier revisions, starting with the last revision in
    /// the array. The board collection searched is chosen by geoType. On a match, the matching
    /// geometry, or a component's Shape, is returned through shape. The method returns null, with
    /// shape null, when inst is null, prevRevs is null or no match exists.
    /// </summary>
    private cwUDTDEF.clsInstance FindInstanceInPreviousRevision(EDMDMain.EDMDBoardInfo boardInfo, cwUDTDEF.clsBaseComponent.ComponentType geoType, cwUDTDEF.clsInstance inst, cwUDTDEF.clsECADRevisions prevRevs, ref cwUDTDEF.clsBaseGeometry shape)
    {
      Object[] geosArray = null;
      cwUDTDEF.clsInstance[] instsArray = null;
      cwUDTDEF.clsInstance cwInst = null;

      // shape is cleared first so that a caller never sees the geometry left over from an earlier
      // call when there is no match.
      shape = null;

      if (inst == null)
      {
        return null;
      }

      if (prevRevs != null)
      {
        for (int r=prevRevs.Revisions.Length-1; r>=0; r--)
        {
          EDMDMain.EDMDBoardInfo boardInfoPrev;
          cwUDTDEF.clsRevision rev = prevRevs.Revisions[r];

          if (rev.objECAD.Boards != null)
          {
            boardInfoPrev = new EDMDMain.EDMDBoardInfo(rev.objECAD.Boards[0].ID);

            foreach (cwUDTDEF.clsBoard brd in rev.objECAD.Boards)
            {


              // Each component type selects one collection on the board. Any type not listed gives
              // null, so that board is skipped.
              switch (geoType)
              {
                case cwUDTDEF.clsBaseComponent.ComponentType.cwBoardVia:
                  geosArray = brd.ViaKeepOuts;
                  break;
                case cwUDTDEF.clsBaseComponent.ComponentType.cwBoardTrace:
                  geosArray = brd.TraceKeepOuts;
                  break;
                case cwUDTDEF.clsBaseComponent.ComponentType.cwBoardTestpoint:
                  geosArray = brd.TestPKeepOuts;
                  break;
                case cwUDTDEF.clsBaseComponent.ComponentType.cwBoardSilk:
                  geosArray = brd.SilkKeepOuts;
                  break;
                case cwUDTDEF.clsBaseComponent.ComponentType.cwBoardViaRouteKpO:
                  geosArray = brd.RouteKeepOuts;
                  break;
                case cwUDTDEF.clsBaseComponent.ComponentType.cwBoardHole:
                  geosArray = brd.HoleKeepOuts;
                  break;
                case cwUDTDEF.clsBaseComponent.ComponentType.cwBoardCoponentKeepIn:
                  geosArray = brd.CompKeepOuts;
                  break;
                case cwUDTDEF.clsBaseComponent.ComponentType.cwBoardMessage:
                  geosArray = brd.Notes;
                  break;
                case cwUDTDEF.clsBaseComponent.ComponentType.cwBoardComponentKeepOut:
                  geosArray = brd.CompKeepIns;
                  break;
                case cwUDTDEF.clsBaseComponent.ComponentType.cwBoardSMD:
                case cwUDTDEF.clsBaseComponent.ComponentType.cwBoardDIP:
                  geosArray = brd.Components;

                  break;
                case cwUDTDEF.clsBaseComponent.ComponentType.cwBoardMinTraceHole:
                  geosArray = brd.NonPlatedHoles;
                  break;
                case cwUDTDEF.clsBaseComponent.ComponentType.cwBoardPad:
                  geosArray = brd.Pads;
                  break;
                case cwUDTDEF.clsBaseComponent.ComponentType.cwBoardMinViaHole:
                  geosArray = brd.PlatedHoles;
                  break;
                case cwUDTDEF.clsBaseComponent.ComponentType.cwBoardRouteKeepIn:
                  geosArray = brd.RouteKeepIns;
                  break;
                case cwUDTDEF.clsBaseComponent.ComponentType.cwBoardTraceKeepIn:
                  geosArray = brd.Traces;
                  break;
                default:
                  geosArray = null;
                  break;
              }

              if (geosArray != null)
              {
                foreach (Object geo in geosArray)
                {
                  // Collections hold different classes, so their public Instances field is read
                  // through reflection instead of through a shared type.
                  System.Reflection.FieldInfo inf = geo.GetType().GetField("Instances");
                  if (inf != null)
                  {
                    instsArray = (clsInstance[])inf.GetValue(geo);
                  }
                  if (instsArray != null)
                  {
                    foreach (cwUDTDEF.clsInstance inst1 in instsArray)
                    {
                      // Instances marked cwRejected in a revision never count as a match, so the
                      // search continues into older revisions.
                      if (inst.ID == inst1.ID && inst1.Changed != clsInstance.InstanceChanged.cwRejected)
                      {
                        cwInst = inst1;
                        // Only the direct base type is checked. Geometry objects are themselves
                        // the shape, while components supply their Shape property. Any other class
                        // leaves shape null but still returns the instance.
                        if (geo.GetType().BaseType == typeof(cwUDTDEF.clsBaseGeometry))
                        {
                          shape = (cwUDTDEF.clsBaseGeometry)geo;
                        }
                        else if (geo.GetType().BaseType == typeof(cwUDTDEF.clsBaseComponent))
                        {
                          shape = ((cwUDTDEF.clsBaseComponent)geo).Shape;
                        }
                        return cwInst;
                      }
                    }
                  }
                 }
              }
            }
          }
        }
      }

      return cwInst;
    }

    /// <summary>
    /// Returns true when any change in any abstract change of mChanges names this instance's ID as
    /// deleted. Returns false when there are no changes.
    /// </summary>
    private Boolean IsInstanceDeleted(clsInstance inst)
    {
      if (mChanges != null && mChanges.AbstractChanges != null)
      {
        foreach (EDMDAbstractChange ch in mChanges.AbstractChanges)
        {
          if (ch.Change != null)
          {
            foreach (EDMDChange change in ch.Change)
            {
              if (change.DeletedInstanceName != null && change.DeletedInstanceName.ObjectName == inst.ID)
              {
                return true;
              }
            }
          }
        }
      }
      return false;
    }
    
    /// <summary>
    /// Unlike the overload above, this checks only the first change of each abstract change,
    /// through GetFirstChange.
    /// </summary>
    private Boolean IsInstanceDeleted(String instId)
    {
      if (mChanges != null && mChanges.AbstractChanges != null)
      {
        foreach (EDMDAbstractChange ch in mChanges.AbstractChanges)
        {
          if (ch.Change != null && ch.GetFirstChange().DeletedInstanceName != null && ch.GetFirstChange().DeletedInstanceName.ObjectName == instId)
          {
            return true;
          }
        }
      }
      return false;
    }
    
    /// <summary>
    /// Appends every curve to the same extrusion in order, with no translation or rotation, because
    /// the transform passed is null.
    /// </summary>
    private void ShapeFromCompositeCurves(EDMDCompositeCurve[] cCurves, cwUDTDEF.clsExtrusion ext)
    {
      foreach (EDMDCompositeCurve curve in cCurves)
        ShapeFromCompositeCurve(curve, ext, null);
    }

    /// <summary>
    /// Tries the polyline's points first, then the arc's points, then a circle. For a circle it
    /// returns a single-element array holding the centre point. curveName takes the polyline's
    /// name, or the circle's name, and is empty otherwise. Returns null if none of the three give
    /// points.
    /// </summary>
    private EDMDCartesianPoint[] GetPointsFromCurve(EDMDCompositeCurve cCurve, out string curveName)
    {

      EDMDAngleProperty arc = null;
      EDMDCartesianPoint[] points = null;
      EDMDCircleCenter circle = null;

      EDMDPolyLine polyLine = GetPolyLine(cCurve);
      curveName = "";
      arc = null;

      if (polyLine != null)
      {
        curveName = polyLine.Name;
      }
      points = GetPoints(polyLine);
      if (points == null)
      {
        arc = GetArc(cCurve);
        points = GetPoints(arc);
      }
      if (points == null)
      {
        circle = GetCircle(cCurve);
        if (circle != null)
        {
          // Resizing a null array creates a new array of length 1, which then holds the centre
          // point.
          Array.Resize<EDMDCartesianPoint>(ref points, 1);
          points[0] = GetPointById(circle.Center, CartesianPoints());
          curveName = circle.Name;
        }
      }
      return points;
    }

    /// <summary>
    /// Keeps the outline continuous. If the new points start at the end of the extrusion's last
    /// segment, nothing changes. If they end there, the points are reversed. Otherwise the last
    /// segment's ends are swapped once and the test is repeated. For example, last segment
    /// (0,0)-(10,0) and points (0,0)…(0,5): no end meets (10,0), so the segment becomes
    /// (10,0)-(0,0). Now (0,0) matches and the method returns. If nothing matches even after the
    /// swap, the method returns with the segment still swapped and the points unchanged.
    /// </summary>
    private void CheckPoints(EDMDCartesianPoint[] points, clsExtrusion ext)
    {
      Double x1;
      Double x2;
      Double y1;
      Double y2;
      Double p11X = 0;
      Double p12X = 0;
      Double p11Y = 0;
      Double p12Y = 0;
      Boolean flipped = false;

      if (ext != null)
      {
        if (ext.nLineSegments > 0)
        {

          while (true)
          {
            // The last segment is read again on each pass so that the second pass sees the swapped
            // end points.
            x1 = ext.LineSegments[ext.LineSegments.Length - 1].x1;
            y1 = ext.LineSegments[ext.LineSegments.Length - 1].y1;
            x2 = ext.LineSegments[ext.LineSegments.Length - 1].x2;
            y2 = ext.LineSegments[ext.LineSegments.Length - 1].y2;

            if (points == null)
            {
              return;
            }

            // The points are in mUnits, while the segments are already metric, so the points are
            // converted before they are compared.
            p11X = ConvertUnits(StringToDouble(points[0].X.Value), mUnits, UnitsEnum.Metric);
            p11Y = ConvertUnits(StringToDouble(points[0].Y.Value), mUnits, UnitsEnum.Metric);
            p12X = ConvertUnits(StringToDouble(points[points.Length - 1].X.Value), mUnits, UnitsEnum.Metric);
            p12Y = ConvertUnits(StringToDouble(points[points.Length - 1].Y.Value), mUnits, UnitsEnum.Metric);
              
            // Coordinates are rounded to 4 decimals, so gaps smaller than this rounding count as
            // the same point.
            if (Math.Round(p11X, 4) == Math.Round(x2, 4) && Math.Round(p11Y, 4) == Math.Round(y2, 4))
            {
              return;
            }
            else if (Math.Round(p12X, 4) == Math.Round(x2, 4) && Math.Round(p12Y, 4) == Math.Round(y2, 4))
            {
              // Only the last point meets the segment end. Leaving the loop leads to reversing the
              // points, so that the curve starts there.
              break;
            }
            else
            {
              if (flipped)
              {
                return;
              }
              else
              {
                // The flipped flag limits the swap to a single try. A second miss returns instead
                // of swapping back.
                flipped = true;
                ext.LineSegments[ext.LineSegments.Length - 1].x2 = x1;
                ext.LineSegments[ext.LineSegments.Length - 1].x1 = x2;
                ext.LineSegments[ext.LineSegments.Length - 1].y2 = y1;
                ext.LineSegments[ext.LineSegments.Length - 1].y1 = y2;
              }

            }
          }

          Array.Reverse(points);
        }
      }
    }

    /// <summary>
    /// Appends one curve to ext. Polyline or arc points go through CheckPoints and then become line
    /// segments shifted by the transform's X and Y. A circle is turned into segments by its own
    /// ToLineSegment. After that, the transform's rotation in degrees is applied about the centre
    /// that ext reports.
    /// </summary>
    private void ShapeFromCompositeCurve(EDMDCompositeCurve cCurve, clsExtrusion ext, EDMDTransformation transform)
    {
      EDMDAngleProperty arc = null;
      EDMDCartesianPoint[] points = null;
      EDMDCircleCenter circle = null;

      EDMDPolyLine polyLine = GetPolyLine(cCurve);
      double xTransVal = 0;
      double yTransVal = 0;
      double rotVal = 0;
      double xPointCentre = 0;
      double yPointCentre = 0;

      // With no transform, the shift and rotation stay 0, so the rotation step below is skipped.
      if (transform != null)
      {
        xTransVal = transform.GetX();
        yTransVal = transform.GetY();
        rotVal = transform.GetRotation(AngularUnitsEnum.Degs);
      }
      arc = null;
      points = GetPoints(polyLine);

      //if polyline has no points then process arc
      if (points == null)
      {
        arc = GetArc(cCurve);
        points = GetPoints(arc);
      }
      //if a polyline has points, or else if arc has points then
      if (points != null)
      {
        // A named polyline renames the component that owns this extrusion, when that chain of
        // parents exists.
        if (polyLine != null)
        {
          if (!string.IsNullOrEmpty(polyLine.Name))
          {
            if (ext.parentGeometry != null && ext.parentGeometry.parentComponent != null)
            {
              ext.parentGeometry.parentComponent.Name = polyLine.Name;
            }
          }
        }

        // CheckPoints may reverse the points or swap the last segment, so it must run before the
        // new segments are appended.
        CheckPoints(points, ext);
        PointArrayToUDTLineSegments(points, ext, arc, xTransVal, yTransVal);
      }
      else
      {
        circle = GetCircle(cCurve);
        if (circle != null)
        {
          // The circle is used only when neither the polyline nor the arc gave points.
          circle.ToLineSegment(ext, CartesianPoints(), xTransVal, yTransVal, mUnits);          
        }
      }

      // A rotation of zero skips the call to find the centre.
      if (rotVal != 0)
      {
        ext.GetCentre(ref xPointCentre, ref yPointCentre);
        ext.Rotate(rotVal, xPointCentre, yPointCentre);
      }
    }
    
    private EDMDCompositeCurve[] ShapeToCompositeCurves(clsExtrusion ext)
    {
      EDMDCompositeCurve[] cCurves = null;
      
      EDMDAngleProperty arc = null;
      EDMDCartesianPoint[] points = null;
      EDMDCircleCenter circle = null;

      foreach (EDMDCompositeCurve cCurve in cCurves)
      {
        arc = null;
        points = GetPoints(GetPolyLine(cCurve));
        if (points == null)
        {
          arc = GetArc(cCurve);
          points = GetPoints(arc);
        }
        if (points != null)
        {
          PointArrayToUDTLineSegments(points, ext, arc, 0, 0);
        }
        else
        {
          circle = GetCircle(cCurve);
          if (circle != null)
          {
            circle.ToLineSegment(ext, CartesianPoints(), 0, 0, mUnits);
          }
        }
      }
      return cCurves;
    }

    /// <summary>
    /// Linear search of the component's instances by ID. Returns the first match, or null for a
    /// null component, a null instance list or no match.
    /// </summary>
    private cwUDTDEF.clsInstance FindInstance(String instId, cwUDTDEF.clsComponent comp)
    {
      if (comp == null)
        return null;

      if (comp.Instances == null)
        return null;


      foreach (cwUDTDEF.clsInstance inst in comp.Instances)
      {
        if (inst.ID == instId)
        {
          return inst;
        }
          
      }

      return null;
    }

    /// <summary>
    /// Same search as the overload above, for any clsBaseComponent.
    /// </summary>
    private cwUDTDEF.clsInstance FindInstance(String instId, cwUDTDEF.clsBaseComponent geo)
    {
      if (geo == null)
        return null;

      if (geo.Instances == null)
        return null;


      foreach (cwUDTDEF.clsInstance inst in geo.Instances)
      {
        if (inst.ID == instId)
        {
          return inst;
        }

      }

      return null;
    }
    
    /// <summary>
    /// For a baseline, returns the items as they are. Otherwise keeps only the items that have an
    /// Identifier with a non-zero Sequence, gathered through EDMD.Common.AddItem. The result is
    /// null if none qualify.
    /// </summary>
    private EDMDItem[] GetLatestItems(Boolean baseLine, EDMDItem[] items)
    {
      if (items == null) return null;
      if (baseLine) return items;

      EDMDItem[] retItems = null;
      Hashtable tHashtable;
      
      tHashtable = new Hashtable(items.Length);
      foreach (EDMDItem item in items)
      {
        if (item.Identifier != null && item.Identifier.Sequence != 0)
        {
          EDMD.Common.AddItem<EDMDItem>(ref retItems, item, "", false);
        }
      }
      return retItems;
    }

    /// <summary>
    /// Keeps one instance for each InstanceName.ObjectName: the one whose parent item has the
    /// highest Identifier.Sequence. Instances with a null ObjectName are dropped. Parents come from
    /// GetParent, so SetItemInstanceParents must have run first.
    /// </summary>
    private EDMDItemInstance[] GetLatestInstances(EDMDItemInstance[] instances)
    {
      if (instances == null) return null;

      EDMDItemInstance instance = null;
      EDMDItem item1 = null;
      EDMDItem item2 = null;
      EDMDItemInstance[] retInstances = null;

      Hashtable HTInstances;

      HTInstances = new Hashtable(instances.Length);

      foreach (EDMDItemInstance inst in instances)
      {
        // A name already seen is compared with the stored instance. A new name is stored as it is.
        if (inst.InstanceName.ObjectName != null && HTInstances.ContainsKey(inst.InstanceName.ObjectName))
        {
          instance = (EDMDItemInstance)HTInstances[inst.InstanceName.ObjectName];
          item2 = instance.GetParent();
          item1 = inst.GetParent();
          if (item1 != null && item1.Identifier != null && item2.Identifier != null)
          {
            // A strictly greater sequence is needed to replace. For example, "U1" with parent
            // sequences 2 then 3 keeps the sequence 3 instance, while equal sequences keep the
            // first one seen.
            if (item1.Identifier.Sequence > item2.Identifier.Sequence)
            {
              if (instance.GetParent() != null && inst.GetParent() != null)
              {
                // When the newer parent has no Accept, it takes the Accept of the parent it
                // replaces, so the acceptance is not lost by the swap.
                if (instance.GetParent().Accept != null && inst.GetParent().Accept == null)
                {
                  inst.GetParent().Accept = instance.GetParent().Accept;
                }
              }
              HTInstances[inst.InstanceName.ObjectName] = inst;
            }
          }
        }
        else if (inst.InstanceName.ObjectName != null)
        {
          HTInstances.Add(inst.InstanceName.ObjectName, inst);
        }
      }

      // The result follows Hashtable key order, so it does not keep the input order.
      foreach (String key in HTInstances.Keys)
      {
        EDMD.Common.AddItem<EDMDItemInstance>(ref retInstances, (EDMDItemInstance)HTInstances[key], "", false);
      }

      return retInstances;
    }

    /// <summary>
    /// Links each item's ItemInstance back to the item. GetParent in GetLatestInstances and in the
    /// part conversion depends on this link.
    /// </summary>
    private void SetItemInstanceParents()
    {
      EDMDItem[] items = Items();

      if (items == null)
      {
        return;
      }

      foreach (EDMDItem item in items)
      {
        if (item.ItemInstance != null)
        {
          item.ItemInstance.SetParent(item);
        }
      }
    }
    
    /// <summary>
    /// Wraps each functional item shape from both FunctionalItemShape5 and FunctionalItemShape9 as
    /// an assembly component. All of them are appended to AssemblyComponent5, so the part
    /// conversion handles them like the other assembly components.
    /// </summary>
    private void AddMechanicalComponentsToAssembly()
    {
      if (this.FunctionalItemShape5 != null)
      {
        foreach (EDMDFunctionalItemShape comp in this.FunctionalItemShape5)
        {
          EDMD.Common.AddItem<EDMDAssemblyComponent>(ref this.AssemblyComponent5, new EDMDAssemblyComponent(comp), "", false);
        }
      }
      if (this.FunctionalItemShape9 != null)
      {
        foreach (EDMDFunctionalItemShape comp in this.FunctionalItemShape9)
        {
          EDMD.Common.AddItem<EDMDAssemblyComponent>(ref this.AssemblyComponent5, new EDMDAssemblyComponent(comp), "", false);
        }
      }
    }
    
    /// <summary>
    /// For each assembly component that has an item, builds a template part (height and shape).
    /// Then, for each of the item's latest instances, copies the template, fills in the names and
    /// picks a shared part by key. A placement instance is added with its position, change state
    /// and layer. Returns one entry per distinct key, or null when nothing was built.
    /// </summary>
    private clsComponent[] ToUDTParts(EDMDMain.EDMDBoardInfo boardInfo, UnitsEnum units, AngularUnitsEnum angUnits, clsECADRevisions prevRevs, ref clsImportError[] importErrs, Boolean isAltiumFile, Boolean isMentorFile)
    {
      string heightStr = "";
      double heightNum = 0;

      double xLoc = 0;
      double yLoc = 0;
      double angle = 0;

      String refDesStr = "";
      String partNumber = "";
      String packageName = "";
      String itemPartNumber = "";
      String itemPackageName = "";
      String partNumberRef = "";

      clsInstance refDesSelectedItemInstance = null;
      string side = "";
      double zPos = 0;

      clsBaseGeometry previousShape = null;
      EDMDCompositeCurve[] cCurves = null;
      EDMDItem item = null;
      EDMDItemInstance[] itemInstances = null;
      EDMDCurveSet2d defShape;
      clsComponent part = null;
      clsExtrusion ext = null;
      // Maps the key built from upper-case part number and package to a single part, so placements
      // with the same key share it across all assembly components.
      Hashtable udtCompsToParts = new Hashtable();
      clsComponent[] udtCompsArray = null;

      //Add Assembly components which are FunctionalItemShapes to additional Assembly Content variable
      //so they can be processed for keep-outs and keep-ins.
      AddMechanicalComponentsToAssembly();
      
      if (AssemblyComponents() != null)
      {
        foreach (EDMDAssemblyComponent assemblyComp in AssemblyComponents())
        {
          // Assembly components whose shape id has no item are skipped and produce no part.
          item = GetItemByShapeId(assemblyComp.id, Items());
          if (item != null)
          {
            part = new clsComponent();
            heightStr = GetPropertyValueByName("HEIGHT", item.UserProperty);
            heightNum = StringToDouble(heightStr);
            //Check height property - if identified as an Altium or Mentor file - has value of zero and get height from CurveSet2d definition
            if ((isAltiumFile || isMentorFile) && heightNum == 0)
            {
              // The height comes from the CurveSet2d that is the defining shape of this
              // component's shape element. The first match ends both loops.
              foreach (EDMDShapeElement shapeElem in this.mShapes)
              {
                if (shapeElem.id == assemblyComp.ShapeElement)
                {
                  foreach (EDMDCurveSet2d5 CurveSet2d in this.CurveSet2d5)
                  {
                    if (CurveSet2d.id == shapeElem.DefiningShape)
                    {
                      Double LowerBound = StringToDouble(CurveSet2d.LowerBound.Value);
                      Double UpperBound = StringToDouble(CurveSet2d.UpperBound.Value);

                      // For example, a LowerBound of 0.2 and an UpperBound of 1.8 give a height of
                      // 1.6 in mUnits, which is converted to metric below.
                      heightNum = (UpperBound - LowerBound);
                      break;
                    }
                  }
                  break;
                }
              }
            }
            part.Height = ConvertUnits(heightNum, mUnits, UnitsEnum.Metric);  
            part.ID = assemblyComp.id;

            defShape = GetDefiningShape(GetShapeById(assemblyComp.ShapeElement));
            cCurves = GetCompositeCurves(defShape);

            itemPartNumber = GetPropertyValueByName("PARTNUM", item.UserProperty);

            if (item.PackageName != null)
            {
              itemPackageName = item.PackageName.ObjectName;
            }

            // With no composite curves, the part is left with no extrusions at all, not an empty
            // one.
            if (cCurves != null)
            {
              if (part.Shape.nExtrusions == 0)
              {
                ext = part.Shape.AddExtrusion();
              }
              else
              {
                ext = part.Shape.Extrusions[0];
              }

              ShapeFromCompositeCurves(cCurves, ext);
            }
            else
            {
              part.Shape.nExtrusions = 0;
              part.Shape.Extrusions = null;
            }

            itemInstances = GetItemInstancesByItemName(item.id, Items());

            // Only the latest instance for each name is kept, so older placements of the same name
            // do not add duplicate instances.
            itemInstances = GetLatestInstances(itemInstances);

            if (itemInstances != null)
            {
              // Each placement starts from a copy of the item's part, so a part number or package
              // of its own never renames a part already stored.
              clsComponent itemPart = part;
              foreach (EDMDItemInstance itemInstance in itemInstances)
              {
                part = (clsComponent)itemPart.CopyOf();
                xLoc = itemInstance.GetX(mUnits, UnitsEnum.Metric);
                yLoc = itemInstance.GetY(mUnits, UnitsEnum.Metric);
                angle = itemInstance.GetRotation(AngularUnitsEnum.Degs);
                int iEDMDMirror = StringToInteger(GetPropertyValueByName("MIRROR", itemInstance.UserProperty));


                refDesStr = GetPropertyValueByName("REFDES", itemInstance.UserProperty);
                partNumber = GetPropertyValueByName("PARTNUM", itemInstance.UserProperty);
                packageName = GetPropertyValueByName("PKGNAME", itemInstance.UserProperty);
                side = itemInstance.GetSide();
                zPos = StringToDouble(GetPropertyValueByName("MNTOFFSET", itemInstance.UserProperty));
                partNumberRef = "";


                // The reference designator falls back in this order: the REFDES property, then the
                // instance Name, then its Item.
                if (refDesStr == "")
                {
                  refDesStr = itemInstance.Name;
                }
                if (String.IsNullOrEmpty(refDesStr))
                {
                  refDesStr = itemInstance.Item;
                }
                if (partNumber == "")
                {
                  partNumber = itemPartNumber;
                }
                if (packageName == "")
                {
                  packageName = itemPackageName;
                }
                if (side == "")
                {
                  side = "TOP";
                }
                // The key joins the parts in upper case. For example, PARTNUM "abc" with PKGNAME
                // "so8" gives "ABC_SO8" and the name "so8". Only the package gives "_SO8", with
                // the part number set to "so8". Only the part number gives "ABC" and the name
                // "abc". With neither, the key is "" and the template's names stay.
                if (partNumber != "")
                {
                  part.PartNumber = partNumber;
                  partNumberRef = partNumber.ToUpper();
                  if (packageName == "")
                  {
                    part.Name = partNumber;
                  } 
                }
                if (packageName != "")
                {
                  part.Name = packageName;
                  partNumberRef = partNumberRef + "_" + packageName.ToUpper();
                  if (partNumber == "")
                  {
                    partNumber = packageName;
                    part.PartNumber = partNumber;
                  } 
                }   

                // Reusing the stored part means the copy made for this placement is dropped when
                // the key already exists.
                if (udtCompsToParts.ContainsKey(partNumberRef))
                {
                  part = (clsComponent)udtCompsToParts[partNumberRef];
                }
                else
                {
                  udtCompsToParts.Add(partNumberRef, part);
                }

                // The instance is added to the stored part. When the key existed, it is not added
                // to this placement's copy.
                clsInstance udtInst = part.AddInstance();
                udtInst.ID = itemInstance.InstanceName.ObjectName;
                udtInst.EDMDAssemblyID = GetItemByInstance(itemInstance, Items()).Identifier.Number;
                // GetStatus can also set the hasRejections field through ref.
                udtInst.Status = itemInstance.GetStatus(Items(), ref hasRejections, mChanges);

                // With changes present, a change note is written for a request and a response note
                // for a response.
                if (mChanges != null)
                {
                  if (!IsResponse())
                  {
                    udtInst.EDMDChangeNote = itemInstance.GetChangeNote(Items(), mChanges, false);
                  }
                  else
                  {
                    udtInst.EDMDResponseNote = itemInstance.GetChangeNote(Items(), mChanges, true);
                  }
                }
                
                //find instance in previously output part list
                refDesSelectedItemInstance = FindInstanceInPreviousRevision(boardInfo, part.Type, udtInst, prevRevs, ref previousShape);
                // A shape found in a previous revision replaces the shared part's shape, for every
                // placement of that part.
                if(previousShape != null)
                {
                  part.Shape = previousShape;
                }

                // The change state is decided in this order. With no previous revisions, it is
                // unchanged. If the instance is not found, it is added. If it is deleted in the
                // changes, it is rejected. For a request, it is moved. For a response, the
                // previous state is copied.
                if (prevRevs == null)
                {
                  udtInst.Changed = clsInstance.InstanceChanged.cwUnchanged;
                }
                // if not found in previously output part list, used later to determine added flag
                else if (refDesSelectedItemInstance == null)
                {
                  udtInst.Changed = clsInstance.InstanceChanged.cwAdded;
                }
                else if (IsInstanceDeleted(udtInst))
                {
                  udtInst.Changed = cwUDTDEF.clsInstance.InstanceChanged.cwRejected;
                }
                else if (IsResponse() == false)
                {
                  udtInst.Changed = clsInstance.InstanceChanged.cwMoved;
                }
                else
                {
                  udtInst.Changed = refDesSelectedItemInstance.Changed;
                }

                // find position difference between current and previous instance positions
                if (udtInst.Changed == clsInstance.InstanceChanged.cwMoved)
                {
                  // Each difference is the previous value minus the current value. For example, a
                  // previous Xpos of 12 and a current value of 10 give a dLocation.Xpos of 2.
                  udtInst.dLocation.Xpos = refDesSelectedItemInstance.Xpos - ConvertUnits(xLoc, units, UnitsEnum.Metric);
                  udtInst.dLocation.Ypos = refDesSelectedItemInstance.Ypos - ConvertUnits(yLoc, units, UnitsEnum.Metric);
                  udtInst.dLocation.Rotation = refDesSelectedItemInstance.Rotation - ConvertAngularUnits(angle, angUnits, AngularUnitsEnum.Degs);
                }

                udtInst.Xpos = ConvertUnits(xLoc, units, UnitsEnum.Metric);
                udtInst.Ypos = ConvertUnits(yLoc, units, UnitsEnum.Metric);
                udtInst.Rotation = ConvertAngularUnits(angle, angUnits, AngularUnitsEnum.Degs);
                udtInst.RefDes = refDesStr;
                // The side test is case-sensitive. A missing side was set to "TOP" above, so such
                // placements count as on top.
                udtInst.OnTop = side=="TOP";
                
                udtInst.Placement = clsInstance.InstancePlacement.cwTopBottom;
                if (mChanges != null)
                {
                  // revStatus is a shared field, overwritten by each placement, so the last
                  // placement processed decides it.
                  this.revStatus = itemInstance.GetParent().GetRevisionStatus(Items());
                }

                udtInst.Owner = GetUDTOwner(item.Identifier.SystemScope);

                udtInst.Zpos = zPos;
                udtInst.PartNumber = partNumber;

                // The layer number is set only when the instance's stratum name matches a known
                // stratum.
                string layerName = itemInstance.GetStratumName();
                EDMDStratum stratum = GetStratumFromName(layerName);
                if (stratum != null)
                {
                  udtInst.Location.layer = (int)stratum.GetLayerNo();
                }
              }
            }
          }
        }

        //Find UDT Part/components that have already been created and put them in an Array of UDT components for return
        if (udtCompsToParts.Count > 0)
        {
          // The array order follows the Hashtable, not the order of the input.
          Array.Resize<clsComponent>(ref udtCompsArray, udtCompsToParts.Count);
          udtCompsToParts.Values.CopyTo(udtCompsArray, 0);
        }
      }
      
      //Return variable
      return udtCompsArray;
    }
  }
}
