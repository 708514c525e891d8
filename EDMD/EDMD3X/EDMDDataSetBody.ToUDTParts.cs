/*
 * Converts a parsed EDMD data set body into the UDT model. ToUDTBoard builds the board from its
 * stratum item and shapes, and ToUDTParts turns assembly components and their item instances into
 * components grouped by part number and package. Curve geometry goes through
 * ShapeFromCompositeCurve, which takes polyline, arc or circle data, lines polyline points up
 * against the last segment with CheckPoints and appends segments to an extrusion. When previous
 * revisions are supplied, each part instance is matched against them to mark it added, moved,
 * deleted or unchanged and to reuse the stored shape. The shared fields mUnits and mChanges drive
 * unit conversion and change lookups.
 */
using System;
using System.Collections;
using System.Collections.Generic;

using System.Xml.Serialization;
using System.CodeDom.Compiler;
using System.Reflection;
using cwUDTDEF;
using cwOPTDEF;
using cwLanguage;
using System.IO;

namespace EDMD3X
{
    public partial class EDMDDataSetBody : EDMDBase
    {
        /// <summary>
        /// Static, so one value is shared by every EDMDDataSetBody in the process; XmlIgnore keeps
        /// it out of XML serialization.
        /// </summary>
        [XmlIgnore]
        public static string ECADSystemName = "";

        /// <summary>
        /// Three independent flags, so any combination of added, deleted and moved can be set on
        /// one object at once.
        /// </summary>
        public class InstanceChanged
        {
            public bool IsAdded;
            public bool IsDeleted;
            public bool IsMoved;
        }

        /// <summary>
        /// Turns an EDMDDataSetBody from the EDMD 3.1 spec into a UDT class
        /// </summary>
        /// <param name="boardInfo">its board name will be stored in the new clsBoard</param>
        public clsBoard ToUDTBoard(EDMDMain.EDMDBoardInfo boardInfo, clsECADRevisions prevRevs, ref clsImportError[] importErrs, ref double boardHeight, bool isChangeFile)
        {
            // The board is always returned, even when no stratum item is found; in that case it
            // only gets its name, ID, a default instance and the cut-outs.
            clsBoard outBoard = new clsBoard();
            // size
            string heightStr = "";
            double height = 0;
            EDMDCompositeCurve[] curves = null;

            clsExtrusion boardExt = null;
            EDMDShapeElement[] shapes = null;
            // stratum
            EDMDItem stratum = GetBoardItemFromExpedition();
            // Expedition-style lookup first, with the ProE-style lookup as the fallback; when both
            // give null, all stratum-based size and shape data is skipped.
            if (stratum == null)
                stratum = GetBoardItemFromProE();
            if (stratum != null)
            {
                // An empty THICKNESS leaves height at 0, while a non-numeric value makes
                // double.Parse throw, which is not caught here.
                heightStr = GetPropertyValueByName("THICKNESS", stratum.ItemInstance.UserProperty);
                outBoard.Name = boardInfo.boardName;
                if (heightStr != "")
                    height = double.Parse(heightStr);
                
                // boardHeight is written back to the caller only on this path, so with no stratum
                // the caller's value stays as it was.
                boardHeight = ConvertUnits(height, mUnits, UnitsEnum.Metric);
                outBoard.Height = boardHeight;
                // shape
                shapes = GetShapes(GetStratum(stratum.ItemInstance));
                // The first shape defines the outer outline; any later shapes are only used as
                // cut-outs below.
                if (shapes != null)
                    curves = GetCompositeCurves(GetDefiningShape(shapes[0]));

                // instance
                clsInstance instance = outBoard.AddInstance();
                instance.OnTop = true;

                instance.ID = stratum.Identifier.Number;
                instance.EDMDAssemblyID = stratum.Identifier.Number;

                // type
                outBoard.Type = clsBaseComponent.ComponentType.GEO_BOARD;
                // size
                outBoard.Name = boardInfo.boardName;
                // Reuses the first extrusion when the new board's shape already has one, so the
                // outline is not added twice.
                if (outBoard.Shape.nExtrusions == 0)
                    boardExt = outBoard.Shape.AddExtrusion();
                else
                    boardExt = outBoard.Shape.Extrusions[0];

                if (curves != null)
                {
                    ShapeFromCompositeCurves(curves, boardExt);

                    // Only the older project mode turns inverted shapes into subtract extrusions
                    // here; in the new mode, later shapes are not used at this point.
                    if (!clsOptions.Instance.UseNewIDX3Project)
                    {
                        // Starts at 1 because shapes[0] already gave the outline; each inverted
                        // shape becomes its own Subtract extrusion, e.g. two inverted shapes give
                        // three extrusions in total.
                        for (int i = 1; i < shapes.Length; i++)
                        {
                            if (shapes[i].Inverted)
                            {
                                curves = GetCompositeCurves(GetDefiningShape(shapes[i]));
                                boardExt = outBoard.Shape.AddExtrusion();
                                boardExt.ExtrudeType = clsExtrusion.enmExtrudeType.Subtract;
                                ShapeFromCompositeCurves(curves, boardExt);
                            }
                        }
                    }
                }
            }
            // The board ID comes from the whole board info string, not only its board name.
            outBoard.ID = boardInfo.ToString();
            if (string.IsNullOrEmpty(outBoard.Name))
                outBoard.Name = boardInfo.boardName;
            // Makes sure a board built without a stratum still has one instance.
            if (outBoard.Instances == null)
                outBoard.AddInstance();
            // Cut-outs are added last, after the outline extrusions exist.
            ToUDTCutOuts(boardInfo, outBoard, prevRevs,isChangeFile);
            
            return outBoard;
        }

        /// <summary>
        /// Returns the first component whose part number and name both match, scanning revisions in
        /// array order and boards in order; null when prevRevs is null or nothing matches.
        /// </summary>
        clsComponent FindComponentInPreviousRevision(clsComponent part, clsECADRevisions prevRevs)
        {
            if (prevRevs != null)
                foreach (clsRevision revRes in prevRevs.Revisions)
                    if (revRes.objECAD.Boards != null)
                        foreach (clsBoard board in revRes.objECAD.Boards)
                            if (board.Components != null)
                                foreach (clsComponent comp in board.Components)
                                    if (comp.PartNumber == part.PartNumber &&
                                        comp.Name == part.Name)
                                        return (comp);
            return (null);
        }

        /// <summary>
        /// Finds the most recent non-deleted instance of a previous revision whose ID matches inst,
        /// and returns through shape the geometry or component shape that owns it. shape is cleared
        /// first, so it is null whenever no match is returned.
        /// </summary>
        clsInstance FindInstanceInPreviousRevision(EDMDMain.EDMDBoardInfo boardInfo, clsComponent.ComponentType geoType, clsInstance inst, clsECADRevisions prevRevs, ref clsBaseGeometry shape)
        {
            object[] objs = null;
            clsInstance[] insts = null;
            clsInstance foundInst = null;
            shape = null;

            if (inst == null)
                return (null);
            
            if (prevRevs != null)
                // search backwards for latest, in case this item was deleted and re-added
                for (int i = prevRevs.Revisions.Length - 1; i >= 0; i--)
                {

                    clsRevision res = prevRevs.Revisions[i];

                    if (res.objECAD.Boards != null)
                    {
                        // The board info is built from the first board's ID of each revision; the
                        // board loop below still searches every board.
                        EDMDMain.EDMDBoardInfo boardinfoStr = new EDMDMain.EDMDBoardInfo(res.objECAD.Boards[0].ID);

                        foreach (clsBoard board in res.objECAD.Boards)
                        {
                            //search through board instances
                            switch (geoType)
                            {
                                // Maps the geometry type to the board collection that holds that
                                // kind of object; types with no entry leave objs null, so that
                                // board is not searched.
                                case clsComponent.ComponentType.GEO_ROKOTS:
                                    objs = board.ViaKeepOuts;
                                    break;
                                case clsComponent.ComponentType.GEO_RTKOTS:
                                    objs = board.TraceKeepOuts;
                                    break;
                                case clsComponent.ComponentType.GEO_RTPKOTS:
                                    objs = board.TestPKeepOuts;
                                    break;
                                case clsComponent.ComponentType.GEO_RSKOTS:
                                    objs = board.SilkKeepOuts;
                                    break;
                                case clsComponent.ComponentType.GEO_RRKOTS: // Component Keep Out
                                    objs = board.RouteKeepOuts;
                                    break;
                                case clsComponent.ComponentType.GEO_RNHKOTS:
                                    objs = board.HoleKeepOuts;
                                    break;

                                case clsComponent.ComponentType.GEO_COKOTS:
                                    objs = board.CompKeepOuts;
                                    break;
                                case clsComponent.ComponentType.GEO_ANNOTATION:
                                    objs = board.Notes;
                                    break;
                                case clsComponent.ComponentType.GEO_COKINS:
                                    objs = board.CompKeepIns;
                                    break;

                                // Both component and functional item shape types are looked up
                                // among the board's components.
                                case clsComponent.ComponentType.GEO_COMPONENT:
                                    objs = board.Components;
                                    break;
                                case clsComponent.ComponentType.GEO_FUNCITEMSHAPE:
                                    objs = board.Components;
                                    break;
                                case clsComponent.ComponentType.GEO_NONPLATEDHOLE:
                                    objs = board.NonPlatedHoles;
                                    break;
                                case clsComponent.ComponentType.GEO_PAD:
                                    objs = board.Pads;
                                    break;
                                case clsComponent.ComponentType.GEO_PLATEDHOLE:
                                    objs = board.PlatedHoles;
                                    break;
                                case clsComponent.ComponentType.GEO_ROUTEKEEPIN:
                                    objs = board.RouteKeepIns;
                                    break;
                                case clsComponent.ComponentType.GEO_TRACE:
                                    objs = board.Traces;
                                    break;
                                default:
                                    objs = null;
                                    break;
                            }
                            if (objs != null)
                                foreach (object dynamicObj in objs)
                                {
                                    // Reflection reads a public field called "Instances", so any
                                    // collection type with such a field of type clsInstance[] can
                                    // be searched without a shared base type.
                                    FieldInfo fieldInfo = dynamicObj.GetType().GetField("Instances");
                                    if (fieldInfo != null)
                                    {
                                        insts = (clsInstance[])fieldInfo.GetValue(dynamicObj);
                                    }

                                    if (insts != null)
                                        foreach (clsInstance prevInst in insts)
                                        {
                                            // New project mode matches by substring, since the new
                                            // ID embeds the older one as the sample shows; the
                                            // older mode needs an exact match.
                                            if (clsOptions.Instance.UseNewIDX3Project)
                                            {
                                                // Sample inst.ID: "ECAD_CAID_ALT_DESIGN_fbe3b82a9ab342f69ef9d3a5991c51e5_LY_Board_20" 
                                                // prevInst.ID: "fbe3b82a9ab342f69ef9d3a5991c51e5_LY_Board"
                                                if (inst.ID.Contains(prevInst.ID))
                                                {
                                                    // A previous instance marked Deleted is passed over,
                                                    // so the search goes on to older revisions, where
                                                    // the item may still exist.
                                                    if (prevInst.Changed != clsInstance.InstanceChanged.Deleted)
                                                    {
                                                        foundInst = prevInst;

                                                        // Only the direct base type is checked, so a class
                                                        // two levels below clsBaseGeometry or
                                                        // clsBaseComponent leaves shape null while the
                                                        // instance is still returned.
                                                        if (dynamicObj.GetType().BaseType == typeof(clsBaseGeometry))
                                                            shape = (clsBaseGeometry)dynamicObj;
                                                        else if (dynamicObj.GetType().BaseType == typeof(clsBaseComponent))
                                                            shape = ((clsBaseComponent)dynamicObj).Shape;

                                                        return (foundInst);
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                if (inst.ID == prevInst.ID)
                                                {
                                                    if (prevInst.Changed != clsInstance.InstanceChanged.Deleted)
                                                    {
                                                        foundInst = prevInst;

                                                        if (dynamicObj.GetType().BaseType == typeof(clsBaseGeometry))
                                                            shape = (clsBaseGeometry)dynamicObj;
                                                        else if (dynamicObj.GetType().BaseType == typeof(clsBaseComponent))
                                                            shape = ((clsBaseComponent)dynamicObj).Shape;

                                                        return (foundInst);
                                                    }
                                                }
                                            }
                                        }
                                }
                        }
                    }
                }
            // Reached only when nothing matched, so this is null.
            return (foundInst);
        }

        /// <summary>
        /// True when any change in any abstract change names inst.ID as a deleted instance; false
        /// when there are no changes.
        /// </summary>
        bool IsInstanceDeleted(clsInstance inst)
        {
            if (mChanges != null)
                if (mChanges.AbstractChanges != null)
                    foreach (EDMDAbstractChange abChanges in mChanges.AbstractChanges)
                        if (abChanges.Change != null)
                            foreach (EDMDChange change in abChanges.Change)
                                if (change.DeletedInstanceName != null &&
                                    change.DeletedInstanceName.ObjectName == inst.ID)
                                    return (true);
            return (false);
        }

        /// <summary>
        /// Unlike the overload above, only the first change of each abstract change is compared
        /// with instId.
        /// </summary>
        bool IsInstanceDeleted(string instId)
        {
            if (mChanges != null)
                if (mChanges.AbstractChanges != null)
                    foreach (EDMDAbstractChange abChanges in mChanges.AbstractChanges)
                        if (abChanges.Change != null)
                        {
                            if (abChanges.GetFirstChange().DeletedInstanceName != null && abChanges.GetFirstChange().DeletedInstanceName.ObjectName == instId)
                                return (true);
                        }

            return (false);
        }

        /// <summary>
        /// Appends every curve to the same extrusion, in order, with no placement offset or
        /// rotation.
        /// </summary>
        void ShapeFromCompositeCurves(EDMDCompositeCurve[] cCurves, clsExtrusion ext)
        {
            foreach (EDMDCompositeCurve cCurve in cCurves)
                ShapeFromCompositeCurve(cCurve, ext, null);
        }

        /// <summary>
        /// Builds the curves into ext, then moves all of its line segments by the transformation's
        /// dx and dy and rotates the whole extrusion about its centre.
        /// </summary>
        void ShapeFromCompositeCurves_New(EDMDCompositeCurve[] cCurves, clsExtrusion ext, EDMDTransformation objTransformation)
        {
            foreach (EDMDCompositeCurve cCurve in cCurves)
                ShapeFromCompositeCurve(cCurve, ext, null);


            if (objTransformation != null)
            {
                double lineSetX = 0.0;
                double lineSetY = 0.0;

                // A value that does not parse leaves the offset at 0, so that axis is not moved.
                double.TryParse(objTransformation.dx.Value, out lineSetX);
                double.TryParse(objTransformation.dy.Value, out lineSetY);

                // The offset is applied to every segment of ext, including any that were there
                // before this call.
                foreach (clsLineSegment objLineSeg in ext.LineSegments)
                {
                    objLineSeg.x1 = objLineSeg.x1 + lineSetX;
                    objLineSeg.x2 = objLineSeg.x2 + lineSetX;

                    objLineSeg.y1 = objLineSeg.y1 + lineSetY;
                    objLineSeg.y2 = objLineSeg.y2 + lineSetY;
                }

                {
                    double xCenter = 0, yCenter = 0;
                    // The rotation runs even when the angle is 0; the centre is taken after the
                    // move, so the shape turns in place.
                    ext.GetCentre(ref xCenter, ref yCenter);

                    double angleDegrees = objTransformation.GetRotation(AngularUnitsEnum.Degs);

                    ext.Rotate(angleDegrees, xCenter, yCenter);
                }
            }
        }

        /// <summary>
        /// Returns the curve's points from its polyline, else its arc, else a one-element array
        /// holding the circle centre; null when none are present.
        /// </summary>
        EDMDCartesianPoint[] GetPointsFromCurve(EDMDCompositeCurve cCurve, out string curveName)
        {
            EDMDPolyLine polyLine = GetPolyLine(cCurve);
            EDMDAngleProperty arc = null;
            EDMDCartesianPoint[] points = null;
            EDMDCircleCenter circle = null;

            curveName = "";

            arc = null;
            if (polyLine != null)
                curveName = polyLine.Name;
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
                    // Resizing a null array creates a one-element array to hold the circle centre.
                    Array.Resize<EDMDCartesianPoint>(ref points, 1);
                    points[0] = GetPointById(circle.Center, CartesianPoints());
                    curveName = circle.Name;
                }
            }
            return (points);
        }

        /// <summary>
        /// Turns points around, or flips the last segment of ext, so the new points begin where the
        /// existing outline ends. Both sides are compared in metric, rounded to 4 decimals.
        /// </summary>
        void CheckPoints(EDMDCartesianPoint[] points, clsExtrusion ext)
        {
            double ptX1 = 0;
            double ptX2 = 0;
            double ptY1 = 0;
            double ptY2 = 0;
            Double pt2X1 = 0, pt2Y1 = 0, pt2X2 = 0, pt2Y2 = 0;
            bool wrongWayFirst = false;

            // Does nothing when the extrusion has no segments yet, since there is no end point to
            // join to.
            if (ext != null && (ext.nLineSegments > 0))
                while (true)
                {
                    pt2X1 = ext.LineSegments[ext.LineSegments.Length - 1].x1;
                    pt2Y1 = ext.LineSegments[ext.LineSegments.Length - 1].y1;
                    ptX2 = ext.LineSegments[ext.LineSegments.Length - 1].x2;
                    ptY2 = ext.LineSegments[ext.LineSegments.Length - 1].y2;
                    if (points == null)
                        break;
                    double startPtX = ConvertUnits(StringToDouble(points[0].X.Value), mUnits, UnitsEnum.Metric);
                    ptY1 = ConvertUnits(StringToDouble(points[0].Y.Value), mUnits, UnitsEnum.Metric);
                    double endPtX = ConvertUnits(StringToDouble(points[points.Length - 1].X.Value), mUnits, UnitsEnum.Metric);
                    double endPtY = ConvertUnits(StringToDouble(points[points.Length - 1].Y.Value), mUnits, UnitsEnum.Metric);
                    // Example: last segment (0,0)-(5,0) with points from (5,0) to (9,0) matches
                    // here, and nothing changes.
                    if (Math.Round(startPtX, 4) == Math.Round(ptX2, 4) && Math.Round(ptY1, 4) == Math.Round(ptY2, 4)) // perfect, first segment is fine: so return
                        break;
                    else if (Math.Round(endPtX, 4) == Math.Round(ptX2, 4) && Math.Round(endPtY, 4) == Math.Round(ptY2, 4))
                    {//reverse the array of points and break
                        Array.Reverse(points);
                        break;
                    }
                    else if (wrongWayFirst)
                        break;
                    else
                    {//switch x1,y1 and x2,y2 for now and try again
                        // Example: last segment (0,0)-(5,0) with points starting at (0,0); the
                        // segment becomes (5,0)-(0,0), and the next pass matches the start point.
                        wrongWayFirst = true;
                        ext.LineSegments[ext.LineSegments.Length - 1].x2 = pt2X1;
                        ext.LineSegments[ext.LineSegments.Length - 1].x1 = ptX2;
                        ext.LineSegments[ext.LineSegments.Length - 1].y2 = pt2Y1;
                        ext.LineSegments[ext.LineSegments.Length - 1].y1 = ptY2;
                    }
                }
        }
        /// <summary>
        /// Appends one curve's geometry to ext: polyline points first, else an arc, else a circle
        /// turned into segments. The transform's X and Y offset each point, and its rotation turns
        /// the whole extrusion about its centre afterwards.
        /// </summary>
        void ShapeFromCompositeCurve(EDMDCompositeCurve cCurve, clsExtrusion ext, EDMDTransformation transform = null)
        {
            EDMDPolyLine polyLine = GetPolyLine(cCurve);
            EDMDAngleProperty arc = null;
            EDMDCartesianPoint[] points = null;
            EDMDCircleCenter circle = null;
            double xLoc = 0;
            double yLoc = 0;
            double rotation = 0;
            double xCent = 0;
            double yCent = 0;
            if (transform != null)
            {
                xLoc = transform.GetX();
                yLoc = transform.GetY();
                rotation = transform.GetRotation(AngularUnitsEnum.Degs);
            }

            arc = null;
            points = GetPoints(polyLine);
            if (points == null)
            {
                arc = GetArc(cCurve);
                points = GetPoints(arc);
            }
            if (points != null)
            {
                // A named polyline renames the component that owns this extrusion, if it has one;
                // later curves with names overwrite earlier ones.
                if (polyLine != null && !string.IsNullOrEmpty(polyLine.Name))
                {
                    if (ext.parentGeometry != null && ext.parentGeometry.parentComponent != null)
                        ext.parentGeometry.parentComponent.Name = polyLine.Name;
                }
                // Must run before the segments are made, since it may reverse points or flip the
                // last segment so the outline stays joined.
                CheckPoints(points,ext);
                PointArrayToUDTLineSegments(points, ext, arc, xLoc, yLoc);
            }
            else
            {
                circle = GetCircle(cCurve);
                if (circle != null)
                    circle.ToLineSegment(ext, CartesianPoints(), xLoc, yLoc, mUnits);
            }
            // The rotation centre is the centre of the whole extrusion, so segments added by
            // earlier calls are turned too.
            if (0.0 != rotation)
            {
                ext.GetCentre(ref xCent, ref yCent);
                ext.Rotate(rotation, xCent, yCent);
            }
        }

        /// <summary>
        /// Goes through the same polyline, arc and circle steps as ShapeFromCompositeCurve, adding
        /// segments to ext with no offset, and returns rtn.
        /// </summary>
        EDMDCompositeCurve[] ShapeToCompositeCurves(clsExtrusion ext)
        {
            EDMDCompositeCurve[] rtn = null;
            EDMDAngleProperty arc = null;
            EDMDCartesianPoint[] points = null;
            EDMDCircleCenter circle = null;

            foreach (EDMDCompositeCurve cCurve in rtn)
            {
                arc = null;
                points = GetPoints(GetPolyLine(cCurve));
                if (points == null)
                {
                    arc = GetArc(cCurve);
                    points = GetPoints(arc);
                }
                if (points != null)
                    PointArrayToUDTLineSegments(points, ext, arc, 0, 0);
                else
                {
                    circle = GetCircle(cCurve);
                    if (circle != null)
                        circle.ToLineSegment(ext, CartesianPoints(), 0, 0, mUnits);
                }
            }
            return (rtn);
        }

        /// <summary>
        /// Exact ID match over the component's instances; null for a null component, no instances
        /// or no match.
        /// </summary>
        clsInstance FindInstance(string instId, clsComponent comp)
        {
            if (comp == null)
                return (null);
            if (comp.Instances == null)
                return (null);
            foreach (clsInstance inst in comp.Instances)
                if (inst.ID == instId)
                    return (inst);
            return (null);
        }

        /// <summary>
        /// Same lookup as the overload above, for any clsBaseComponent.
        /// </summary>
        clsInstance FindInstance(string instId, clsBaseComponent geo)
        {
            if (geo == null)
                return (null);
            if (geo.Instances == null)
                return (null);
            foreach (clsInstance inst in geo.Instances)
                if (inst.ID == instId)
                    return (inst);
            return (null);
        }

        /// <summary>
        /// For a baseline the items come back unchanged; otherwise only items with an Identifier
        /// whose Sequence is 0 or more are passed to AddItem.
        /// </summary>
        EDMDItem[] GetLatestItems(bool baseLine, EDMDItem[] items)
        {
            EDMDItem[] rtnItems = null;
            Hashtable itemsByName;
            if (items == null)
                return (null);
            if (baseLine)
                return (items);
            itemsByName = new Hashtable(items.Length);
            foreach (EDMDItem item in items)
                if (item.Identifier != null)
                    if (!baseLine || item.Identifier.Sequence != 0)
                        if (!baseLine)
                            if (item.Identifier.Sequence >= 0)
                                EDMD.Common.AddItem<EDMDItem>(ref rtnItems, item, "", false);
            return (rtnItems);
        }

        /// <summary>
        /// Make sure that only the latest occurrence of each instance in an approved change is returned.
        /// </summary>
        /// <param name="instances"></param>
        EDMDItemInstance[] GetLatestInstances(EDMDItemInstance[] instances)
        {
            // Keeps one instance per instance name: a later one replaces the stored one only when
            // its parent item's Sequence is higher. For example, two instances named U1 under
            // items with Sequence 1 and 3 leave the one under 3.
            if (instances == null)
                return (null);
            EDMDItemInstance oldInstance = null;
            EDMDItem instanceItem = null;
            EDMDItem oldItem = null;
            EDMDItemInstance[] rtnItemInstances = null;
            Hashtable itemInstancesByName = new Hashtable(instances.Length);
            // Instances whose name is null are dropped entirely.
            foreach (EDMDItemInstance instance in instances)
                if (instance.InstanceName.ObjectName != null && itemInstancesByName.ContainsKey(instance.InstanceName.ObjectName))
                {
                    oldInstance = (EDMDItemInstance)itemInstancesByName[instance.InstanceName.ObjectName];

                    oldItem = oldInstance.GetParent();
                    instanceItem = instance.GetParent();

                    if (instanceItem != null && instanceItem.Identifier != null && oldItem.Identifier != null && instanceItem.Identifier.Sequence > oldItem.Identifier.Sequence)
                    {
                        // When the newer parent has no Accept, the older parent's Accept is copied
                        // onto it, so an approval from an earlier sequence is kept.
                        if (oldInstance.GetParent() != null && instance.GetParent() != null && oldInstance.GetParent().Accept != null && instance.GetParent().Accept == null)
                            instance.GetParent().Accept = oldInstance.GetParent().Accept;

                        itemInstancesByName[instance.InstanceName.ObjectName] = instance;
                    }
                }
                else if (instance.InstanceName.ObjectName != null)
                    itemInstancesByName.Add(instance.InstanceName.ObjectName, instance);

            // The result follows Hashtable key order, not input order.
            foreach (string key in itemInstancesByName.Keys)
            {
                EDMD.Common.AddItem<EDMDItemInstance>(ref rtnItemInstances, (EDMDItemInstance)itemInstancesByName[key], "", false);
            }
            return rtnItemInstances;
        }

        void SetItemInstanceParents()
        {
            // Links each item's instance back to its item; items with no ItemInstance are skipped.
            EDMDItem[] items = Items();

            if (items == null)
                return;

            foreach (EDMDItem item in items)
            { 
                if(item.ItemInstance !=null)
                    item.ItemInstance.SetParent(item);
            }

        }
        /// <summary>
        /// Wraps each functional item shape from FunctionalItemShape5 and FunctionalItemShape9 in
        /// an assembly component and adds it to AssemblyComponent5, so ToUDTParts handles
        /// mechanical items like electrical ones.
        /// </summary>
        void AddMechanicalComponentsToAssembly()
        {
            if (FunctionalItemShape5 != null)
                foreach (EDMDFunctionalItemShape fis in FunctionalItemShape5)
                    EDMD.Common.AddItem<EDMDAssemblyComponent>(ref AssemblyComponent5, new EDMDAssemblyComponent(fis), "", false);
            if (FunctionalItemShape9 != null)
                foreach (EDMDFunctionalItemShape fis in FunctionalItemShape9)
                    EDMD.Common.AddItem<EDMDAssemblyComponent>(ref AssemblyComponent5, new EDMDAssemblyComponent(fis), "", false);
        }

        /// <summary>
        /// Builds one component per distinct part number and package key, with one instance per
        /// latest item instance. Heights and positions come out in metric, and instances are
        /// classified against prevRevs. Returns null when no component was made.
        /// </summary>
        clsComponent[] ToUDTParts(EDMDMain.EDMDBoardInfo boardInfo, UnitsEnum units, AngularUnitsEnum angUnits, clsECADRevisions prevRevs, ref clsImportError[] importErrs, bool isAltiumFile, bool isMentorFile, bool isChangeFile)
        {
            
            string heightStr = "";
            double x = 0, y = 0, rot = 0;
            string refDes = "";
            string midPartNo = "";
            string itemPartNo = "";
            string side = "";
            double mountOffset = 0;
            double height = 0;
            string pkgName = "";
            clsBaseGeometry shape = null;
            clsInstance prevInstance = null;
            EDMDCompositeCurve[] curves = null;
            EDMDItem item = null;
            EDMDItemInstance[] itemInstances = null;
            EDMDCurveSet2d shapeProf = null;
            clsComponent outPart = null;
            clsExtrusion partExt = null;
            Hashtable foundParts = new Hashtable();
            clsComponent[] outParts = null;
            double minZ = 0, maxZ = 0; // curve lower and upper local z values, for extrude height when height ==0
            string itemCompName = "";
            // Runs first so the assembly components read below include the functional item shapes.
            AddMechanicalComponentsToAssembly();
            if (AssemblyComponents() != null)
                foreach (EDMDAssemblyComponent ac in AssemblyComponents())
                {
                    // Assembly components with no matching item produce nothing.
                    item = GetItemByShapeId(ac.id, Items());

                    if (item != null)
                    {
                        if (clsOptions.Instance.UseNewIDX3Project)
                        {
                            // Check if part is deleted. If so, ignore it in Change File
                            if (isChangeFile)
                            {
                                // In a change file under the new project mode, an item with
                                // Sequence 0 is kept only when some change deletes its identifier
                                // number; other sequence-0 items are skipped.
                                if (item.Identifier.Sequence == 0)
                                {
                                    bool itemIsDeleted = false;
                                    if (mChanges != null)
                                    {
                                        if (mChanges.AbstractChanges != null)
                                        {
                                            foreach (EDMDTransaction achanges in mChanges.AbstractChanges)
                                            {
                                                if (achanges.Change != null)
                                                {
                                                    foreach (EDMDChange change in achanges.Change)
                                                    {
                                                        if (change.DeletedInstanceName != null &&
                                                            change.DeletedInstanceName.ObjectName == item.Identifier.Number)
                                                        {
                                                            itemIsDeleted = true;
                                                            break;
                                                        }
                                                    }
                                                }
                                                // Stops scanning once the item is found deleted in
                                                // any transaction.
                                                if (itemIsDeleted)
                                                    break;
                                            }
                                        }
                                    }

                                    if (!itemIsDeleted)
                                        continue;
                                }
                            }
                        }
                        outPart = new clsComponent();
                        minZ = 0;
                        maxZ = 0;

                        // HEIGHT is read from the item, not from each instance, so all placements
                        // share it.
                        heightStr = GetPropertyValueByName("HEIGHT", item.UserProperty);



                        height = StringToDouble(heightStr);
                        if (clsOptions.Instance.UseNewIDX3Project)
                        {
                            // A height of zero, whether missing or unparsable, is taken from the
                            // profile bounds. For example, a LowerBound of 0.2 and an UpperBound
                            // of 1.7 give 1.5 in file units, converted to metric below as a HEIGHT
                            // read from the item is.
                            if (0 == height)
                            {
                                if (mShapes != null)
                                    foreach (EDMDShapeElement shape3D in mShapes)
                                    {
                                        // Only the first shape element with this id is looked at;
                                        // break leaves it if no curve set matches.
                                        if (shape3D.id == ac.ShapeElement)
                                        {
                                            foreach (EDMDCurveSet2d shapeProf2d in CurveSet2d5)
                                            {
                                                if (shapeProf2d.id == shape3D.DefiningShape)
                                                {
                                                    minZ = StringToDouble(shapeProf2d.LowerBound.Value);
                                                    maxZ = StringToDouble(shapeProf2d.UpperBound.Value);
                                                    height = maxZ - minZ;
                                                    // goto leaves both nested loops at once once the
                                                    // bounds are found.
                                                    goto bottom;
                                                }
                                            }
                                            break;
                                        }
                                    }
                            }
                        }
                        else
                        {
                            // In the older mode only Altium and Mentor files get the profile-bound
                            // fallback, and minZ and maxZ stay 0.
                            if (isAltiumFile || isMentorFile)
                            {
                                if (0 == height)
                                    foreach (EDMDShapeElement shape3D in mShapes)
                                    {
                                        if (shape3D.id == ac.ShapeElement)
                                        {
                                            foreach (EDMDCurveSet2d5 shapeProf2d in CurveSet2d5)
                                            {
                                                if (shapeProf2d.id == shape3D.DefiningShape)
                                                {
                                                    double minYProfZ = StringToDouble(shapeProf2d.LowerBound.Value);
                                                    height = StringToDouble(shapeProf2d.UpperBound.Value) - minYProfZ;
                                                    goto bottom;
                                                }
                                            }
                                            break;
                                        }
                                    }
                            }
                        }
                    bottom: ;

                        // The same metric height is used for every placement copied from this
                        // part.
                        outPart.Height = ConvertUnits(height, mUnits, UnitsEnum.Metric);

                        outPart.ID = ac.id;
                        shapeProf = GetDefiningShape(GetShapeById(ac.ShapeElement));
                        curves = GetCompositeCurves(shapeProf);
                        itemPartNo = GetPropertyValueByName("PARTNUM", item.UserProperty);
                        // An item without a package name gives no component and no instances.
                        if (item.PackageName != null)
                        {
                            pkgName = item.PackageName.ObjectName;
                            if (curves != null)
                            {
                                // size
                                if (outPart.Shape.nExtrusions == 0)
                                    partExt = outPart.Shape.AddExtrusion();
                                else
                                    partExt = outPart.Shape.Extrusions[0];

                                ShapeFromCompositeCurves(curves, partExt);
                                // The z bounds are copied only onto an ADD extrusion. minZ and
                                // maxZ are 0 when the current component had a non-zero height.
                                if (clsOptions.Instance.UseNewIDX3Project &&
                                    partExt.ExtrudeType == clsExtrusion.enmExtrudeType.ADD)
                                {
                                    partExt.zMin = minZ;
                                    partExt.zMax = maxZ;
                                }
                            }
                            else
                            {
                                // With no curves the part keeps no extrusions.
                                outPart.Shape.nExtrusions = 0;
                                outPart.Shape.Extrusions = null;
                            }

                            // Instances are gathered by item id and then cut down to the latest
                            // occurrence per name.
                            itemInstances = GetItemInstancesByItemName(item.id, Items());
                            itemInstances = GetLatestInstances(itemInstances);
                            // Each placement starts from a copy of the item's part, so a part
                            // number or package of its own never renames a part already stored.
                            clsComponent itemPart = outPart;
                            if (itemInstances != null)
                                foreach (EDMDItemInstance itemInstance in itemInstances)
                                {
                                    outPart = (clsComponent)itemPart.CopyOf();
                                    // GetX and GetY are given both mUnits and metric, so these
                                    // positions are taken as already converted to metric.
                                    x = itemInstance.GetX(mUnits, UnitsEnum.Metric);
                                    y = itemInstance.GetY(mUnits, UnitsEnum.Metric);
                                    rot = itemInstance.GetRotation(AngularUnitsEnum.Degs);
                                    StringToInteger(GetPropertyValueByName("MIRROR", itemInstance.UserProperty));
                                    // Reference designator falls back from REFDES to the instance
                                    // Name, then to the Item value.
                                    refDes = GetPropertyValueByName("REFDES", itemInstance.UserProperty);
                                    midPartNo = GetPropertyValueByName("PARTNUM", itemInstance.UserProperty);
                                    pkgName = GetPropertyValueByName("PKGNAME", itemInstance.UserProperty);
                                    side = itemInstance.GetSide();
                                    mountOffset = StringToDouble(GetPropertyValueByName("MNTOFFSET", itemInstance.UserProperty));

                                    itemCompName = "";

                                    // parts
                                    if (refDes == "")
                                        refDes = itemInstance.Name;

                                    if (string.IsNullOrEmpty(refDes))
                                        refDes = itemInstance.Item;

                                    // Instance-level PARTNUM and PKGNAME override the item's;
                                    // empty ones fall back to the item part number and package
                                    // name.
                                    if (midPartNo == "")
                                        midPartNo = itemPartNo;

                                    if (pkgName == "")
                                        pkgName = item.PackageName.ObjectName;

                                    if (side == "")
                                        side = "TOP";

                                    // Example: PARTNUM abc and PKGNAME so8 give key ABC_SO8,
                                    // PartNumber abc and Name so8; empty PARTNUM gives key _SO8
                                    // with so8 as part number too.
                                    if (midPartNo != "")
                                    {
                                        outPart.PartNumber = midPartNo;
                                        itemCompName = midPartNo.ToUpper();
                                        if (pkgName == "")
                                            outPart.Name = midPartNo;
                                    }
                                    

                                    if (pkgName != "")
                                    {
                                        outPart.Name = pkgName;
                                        itemCompName = itemCompName + "_" + pkgName.ToUpper();

                                        if (midPartNo == "")
                                        {
                                            midPartNo = pkgName;
                                            outPart.PartNumber = midPartNo;
                                        }
                                    }


                                    // Placements are grouped by the upper-cased "PARTNUM_PKGNAME"
                                    // key, so later placements of the same part and package are
                                    // added to the component created first. The copy made for
                                    // this placement is then dropped, along with the height and
                                    // shape set on it above.
                                    if (foundParts.ContainsKey(itemCompName))
                                        outPart = (clsComponent)foundParts[itemCompName];
                                    else
                                        foundParts.Add(itemCompName, outPart);
                                    // instances
                                    clsInstance instance = outPart.AddInstance();

                                    // The instance name is the ID matched against earlier
                                    // revisions and deleted-instance changes.
                                    instance.ID = itemInstance.InstanceName.ObjectName;
                                    instance.EDMDAssemblyID = GetItemByInstance(itemInstance, Items()).Identifier.Number;
                                    // hasRejections is a field passed by reference, so a rejection
                                    // seen here stays set for the whole data set.
                                    instance.Status = itemInstance.GetStatus(Items(), ref hasRejections, mChanges, isChangeFile);
                                    if (mChanges != null)
                                    {
                                        if (!IsResponse())
                                        {
                                            instance.EDMDChangeNote = itemInstance.GetChangeNote(Items(), mChanges, false);
                                        }
                                        else
                                        {
                                            instance.EDMDResponseNote = itemInstance.GetChangeNote(Items(), mChanges, true);
                                        }
                                    }

                                    // Looked up by the part's type; a previous shape found there
                                    // replaces the shape of the stored component, which other
                                    // placements share.
                                    prevInstance = FindInstanceInPreviousRevision(boardInfo, outPart.Type, instance, prevRevs, ref shape);
                                    if (shape != null)
                                        outPart.Shape = shape;
                                    // Without previous revisions every instance is UNCHANGED; a
                                    // match that is not deleted counts as MOVED outside responses,
                                    // and in a response it keeps the previous state.
                                    if (prevRevs == null)
                                        instance.Changed = clsInstance.InstanceChanged.UNCHANGED;
                                    else if (prevInstance == null)
                                        instance.Changed = clsInstance.InstanceChanged.ADDED;
                                    else if (IsInstanceDeleted(instance))
                                        instance.Changed = clsInstance.InstanceChanged.Deleted;
                                    else if (!IsResponse())
                                        instance.Changed = clsInstance.InstanceChanged.MOVED;
                                    else
                                        instance.Changed = prevInstance.Changed;
                                    // dLocation holds previous minus new values; e.g. previous
                                    // Xpos 10 and new 12 in metric give -2.
                                    if (instance.Changed == clsInstance.InstanceChanged.MOVED)
                                    {
                                        instance.dLocation.Xpos = prevInstance.Xpos - ConvertUnits(x, units, UnitsEnum.Metric);
                                        instance.dLocation.Ypos = prevInstance.Ypos - ConvertUnits(y, units, UnitsEnum.Metric);
                                        instance.dLocation.Rotation = prevInstance.Rotation - ConvertAngularUnits(rot, angUnits, AngularUnitsEnum.Degs);
                                    }
                                    instance.Xpos = ConvertUnits(x, units, UnitsEnum.Metric);
                                    instance.Ypos = ConvertUnits(y, units, UnitsEnum.Metric);
                                    instance.Rotation = ConvertAngularUnits(rot, angUnits, AngularUnitsEnum.Degs);
                                    instance.RefDes = refDes;

                                    // Only the exact string TOP puts the part on top; any other
                                    // side value means bottom.
                                    instance.OnTop = (side == "TOP");

                                    instance.Placement = clsInstance.InstancePlacement.Placed;
                                    instance.Owner = GetUDTOwner(itemInstance.InstanceName.SystemScope);
                                    // The MNTOFFSET value is stored as given, with no unit
                                    // conversion here.
                                    instance.Zpos = mountOffset;

                                    instance.PartNumber = midPartNo;
                                    // The instance's stratum, when found, sets the layer number of
                                    // its location.
                                    EDMDStratum stratum = GetStratumFromName(itemInstance.GetStratumName());
                                    if (stratum != null)
                                    {
                                        instance.Location.layer = stratum.GetLayerNo();
                                    }

                                    if (mChanges != null)
                                    {
                                        if (!IsResponse())
                                        {
                                            instance.EDMDChangeNote = itemInstance.GetChangeNote(Items(), mChanges, false);
                                        }
                                        else
                                        {
                                            instance.EDMDResponseNote = itemInstance.GetChangeNote(Items(), mChanges, true);
                                        }
                                        // revStatus is a field and is overwritten by each
                                        // instance, so the last instance processed sets it.
                                        revStatus = ((EDMDItemInstance)itemInstance).GetParent().GetRevisionStatus(Items());
                                    }

                                }//component instance foreach
                        }  //package name not null
                    }   //item not null
                } //ac foreach
                    
            // Hashtable order decides the order of the returned parts; with no parts, outParts
            // stays null.
            if (foundParts.Count > 0)
            { 
                Array.Resize<clsComponent>(ref outParts, foundParts.Count);
                foundParts.Values.CopyTo(outParts, 0);
            }
            
            return (outParts);
        }   //ToUDT
    }
    /// <summary>
    /// Registers this type under the foundation EDMDDataSetBody name; it adds no members, so it
    /// behaves just like EDMDDataSetBody.
    /// </summary>
    [EDMDType("foundation", "EDMDDataSetBody")]
    public class EDMDDataSetBody5 : EDMDDataSetBody //this is the new definition of the Data Set Body, retaining 3.X definitions
    {

    }//class

}
