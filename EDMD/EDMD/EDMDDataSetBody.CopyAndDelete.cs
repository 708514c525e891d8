/*
 * Copies one item and everything it depends on (its definition item, feature, shape element, 2D
 * geometry and points) from this data set body into another, and removes items, shapes and their
 * geometry from this body. CopyCompleteItemTo follows the chain item → definition item → feature →
 * shape element → defining geometry → points, copies each object, adds the copy to the destination
 * through AddObject and points the copies' references at the ids the destination assigned. The
 * delete methods walk the same chain downward: DeleteItem calls DeleteShape, which removes the
 * shape element, its assembly components and its curve set, and the curve set removal cascades to
 * arcs, circles, polylines and points. Each removal method builds a new array of the surviving
 * entries and assigns it back to the field.
 */
using System;
using System.Xml.Serialization;

namespace EDMD
{
    public partial class EDMDDataSetBody : EDMDBase
    {

        /// <summary>
        /// Returns the number of objects added to destBody, counting one for every object AddObject
        /// accepts. For example, an instance whose definition uses an assembly component with a
        /// polyline of four points gives item, definition item, component, shape, polyline and four
        /// points, so 9. When copyReference is false the destination creates fresh ids for the
        /// copies; when it is true the copies go in with createNewId false.
        /// </summary>
        public int CopyCompleteItemTo(string itemId, string refDes, ref EDMDDataSetBody destBody, bool copyReference)
        {
            int returnCode = 0;
            string id = "";

            // A null destination is replaced by a new body, and because destBody is passed by ref
            // the caller receives that body.
            if (destBody == null)
            {
                destBody = new EDMDDataSetBody();
            }


            EDMDItem item = null;
            EDMDItem shapeItem = null;

            EDMDShapeElement shape = null;
            EDMDPolyLine pline = null;
            EDMDCartesianPoint[] points = null;
            EDMDCurveSet2d curveSet = null;
            EDMDCompositeCurve[] compSet = null;
            EDMDCircleCenter circle = null;

            EDMDItemShape itemShape = null;



            // A reference designator takes priority; itemId is used only when refDes is null or
            // empty. If neither finds an item, nothing is copied and 0 is returned.
            if (!string.IsNullOrEmpty(refDes))
            {
                item = GetItemByRefDes(refDes, Items());
            }
            else if (!string.IsNullOrEmpty(itemId))
            {
                // itemId is tried in turn as the item's id, its instance name and its identifier
                // number, and the first match wins.
                item = GetItemById(itemId, Items());
                if (item == null)
                {
                    item = GetItemByInstanceName(itemId, Items());
                }
                if (item == null)
                {
                    item = GetItemByIdentifierNumber(itemId, Items());
                }

            }

            if (item != null)
            {
                // The found item is an instance; its ItemInstance.Item names the definition item
                // whose Shape field points at the feature that carries the geometry.
                shapeItem = item.ItemInstance != null ? GetItemById(item.ItemInstance.Item, Items()) : null;

                if (shapeItem != null)
                {
                    // The feature id is looked up as an assembly component, then a keep-in, then a
                    // keep-out, then an inter-stratum feature. Whichever matches first supplies
                    // the shape element id, and if none match, shape stays null and no geometry is
                    // copied.
                    itemShape = GetAssemblyComponentById(shapeItem.Shape);
                    if (itemShape == null)
                    {
                        itemShape = GetKeepInById(shapeItem.Shape);
                        if (itemShape == null)
                        {
                            itemShape = GetKeepOutById(shapeItem.Shape);
                            if (itemShape == null)
                            {
                                itemShape = GetInterStratumFeatureById(shapeItem.Shape);
                                if (itemShape != null)
                                {
                                    shape = GetShapeById(itemShape.ShapeElement);
                                }

                            }
                            else
                            {
                                shape = GetShapeById(itemShape.ShapeElement);
                            }

                        }
                        else
                        {
                            shape = GetShapeById(itemShape.ShapeElement);
                        }
                    }
                    else
                    {
                        shape = GetShapeById(itemShape.ShapeElement);
                    }



                }
            }

            // Copies are added from the bottom of the chain upward, so each parent can be pointed
            // at the id its child received in the destination. The shared id variable is
            // overwritten by every AddObject call, so each id must be read right after the call
            // that set it.
            if (shape != null)
            {
                // CopyTo receives an empty id, so the copy's id comes from AddObject, which
                // reports the id the object ends up with in the destination.
                shape = (EDMDShapeElement)shape.CopyTo("", copyReference);
                returnCode = returnCode + destBody.AddObject(shape, ref id, !copyReference);
                shape.id = id;
            }

            if (itemShape != null)
            {
                itemShape = (EDMDItemShape)itemShape.CopyTo("", copyReference);
                returnCode = returnCode + destBody.AddObject(itemShape, ref id, !copyReference);
                itemShape.id = id;
                if (shape != null)
                {
                    // The copied feature still names the source shape id; it is switched to the id
                    // the shape copy got in destBody.
                    itemShape.ShapeElement = shape.id;
                }
            }

            if (shapeItem != null)
            {
                shapeItem = (EDMDItem)shapeItem.CopyTo("", copyReference);
                returnCode = returnCode + destBody.AddObject(shapeItem, ref id, !copyReference);
                shapeItem.id = id;
                if (itemShape != null)
                {
                    shapeItem.Shape = itemShape.id;
                }
            }

            // The instance item is copied last. Its ItemInstance is known to be non-null whenever
            // shapeItem is set, because shapeItem was found through it, so the redirect below does
            // not need a null check.
            if (item != null)
            {
                item = (EDMDItem)item.CopyTo("", copyReference);
                returnCode = returnCode + destBody.AddObject(item, ref id, !copyReference);
                item.id = id;
                if (shapeItem != null)
                {
                    item.ItemInstance.Item = shapeItem.id;
                }
            }

            // The shape's defining geometry is copied after the shape has already been added to
            // destBody, so shape.DefiningShape is updated on that same copy afterwards.
            if (shape != null)
            {
                // The defining shape is tried first as a 2D curve set; otherwise as a circle, then
                // a single point, then a polyline.
                curveSet = GetCurveSet(shape.DefiningShape);
                if (curveSet != null)
                {
                    curveSet = (EDMDCurveSet2d)curveSet.CopyTo("", copyReference);
                    returnCode = returnCode + destBody.AddObject(curveSet, ref id, !copyReference);
                    // id now holds the curve set copy's id; the shape copy is pointed at it before
                    // id is reused for the curve's members.
                    shape.DefiningShape = id;
                    compSet = GetCompositeCurves(curveSet);
                    if (compSet != null)
                    {
                        // The copied curve set's member list is cleared and rebuilt from the ids
                        // of the member copies added below, so it never names source ids.
                        curveSet.DetailedGeometricModelElement = null;
                        foreach (EDMDCompositeCurve comp in compSet)
                        {
                            if (comp.angleObj != null)
                            {
                                comp.angleObj = (EDMDAngleProperty)comp.angleObj.CopyTo("", copyReference);
                                returnCode = returnCode + destBody.AddObject(comp.angleObj, ref id, !copyReference);
                                comp.angleObj.id = id;
                                // The arc copy's id is appended to the rebuilt member list of the
                                // copied curve set.
                                Common.AddItem(ref curveSet.DetailedGeometricModelElement, id);
                                points = GetPoints(comp.angleObj);
                                // The arc's end references are cleared and refilled from the point
                                // copies: the first point added becomes StartPoint and any later
                                // point overwrites EndPoint. With two points p1 and p2, StartPoint
                                // gets p1's new id and EndPoint gets p2's.
                                comp.angleObj.StartPoint = "";
                                comp.angleObj.EndPoint = "";
                                if (points != null)
                                {
                                    foreach (EDMDCartesianPoint pnt in points)
                                    {
                                        returnCode = returnCode + destBody.AddObject(pnt.CopyTo("", copyReference), ref id, !copyReference);
                                        if (comp.angleObj.StartPoint == "")
                                        {
                                            comp.angleObj.StartPoint = id;
                                        }
                                        else
                                        {
                                            comp.angleObj.EndPoint = id;
                                        }
                                    }
                                }
                            }
                            else if (comp.circleCentreObj != null)
                            {
                                // For a circle member, the circle copy is added and listed in the
                                // curve set first; its centre point is then looked up in this
                                // body's CartesianPoint5, copied into destBody and the circle is
                                // pointed at the new point id.
                                comp.circleCentreObj = (EDMDCircleCenter)comp.circleCentreObj.CopyTo("", copyReference);
                                returnCode = returnCode + destBody.AddObject(comp.circleCentreObj, ref id, !copyReference);
                                Common.AddItem(ref curveSet.DetailedGeometricModelElement, id);
                                returnCode = returnCode + destBody.AddObject(GetPointById(comp.circleCentreObj.Center, CartesianPoint5).CopyTo("", copyReference), ref id, !copyReference);
                                comp.circleCentreObj.Center = id;
                                points = null;
                            }
                            else
                            {
                                // When a member has neither an arc nor a circle, it is treated as
                                // a polyline.
                                comp.polyLineObj = (EDMDPolyLine)comp.polyLineObj.CopyTo("", copyReference);
                                returnCode = returnCode + destBody.AddObject(comp.polyLineObj, ref id, !copyReference);
                                comp.polyLineObj.id = id;
                                Common.AddItem(ref curveSet.DetailedGeometricModelElement, id);
                                points = GetPoints(comp.polyLineObj);
                                // The polyline copy's point list is cleared and rebuilt in the
                                // original order with the ids of the copied points; the source
                                // points were read beforehand through GetPoints.
                                comp.polyLineObj.Point = null;
                                if (points != null)
                                {
                                    foreach (EDMDCartesianPoint pnt in points)
                                    {
                                        returnCode = returnCode + destBody.AddObject(pnt.CopyTo("", copyReference), ref id, !copyReference);
                                        comp.polyLineObj.AddPoint(id);
                                    }
                                }
                            }

                        }
                    }

                }
                else
                {
                    // Not a curve set: a circle definition is copied together with its centre
                    // point, with the shape pointed at the circle copy and the circle at the
                    // copied centre.
                    circle = GetCircleCentreById(shape.DefiningShape);
                    if (circle != null)
                    {
                        circle = (EDMDCircleCenter)circle.CopyTo("", copyReference);
                        returnCode = returnCode + destBody.AddObject(circle, ref id, !copyReference);
                        shape.DefiningShape = id;
                        returnCode = returnCode + destBody.AddObject(GetPointById(circle.Center, CartesianPoint5).CopyTo("", copyReference), ref id, !copyReference);
                        circle.Center = id;
                        points = null;
                    }
                    else if (GetPointById(shape.DefiningShape, CartesianPoint5) != null)
                    {
                        returnCode = returnCode + destBody.AddObject(GetPointById(shape.DefiningShape, CartesianPoint5).CopyTo("", copyReference), ref id, !copyReference);
                        shape.DefiningShape = id;
                    }
                    else
                    {
                        pline = GetPolyLine(shape.DefiningShape);

                        if (pline != null)
                        {
                            // The source points are read before copying and the copy's point list
                            // is cleared, so the copy receives only the ids of the new destination
                            // points, appended in the original order.
                            points = GetPoints(pline);
                            pline = (EDMDPolyLine)pline.CopyTo("", copyReference);
                            pline.Point = null;
                            returnCode = returnCode + destBody.AddObject(pline, ref id, !copyReference);
                            shape.DefiningShape = id;
                            if (points != null)
                            {
                                foreach (EDMDCartesianPoint pnt in points)
                                {
                                    returnCode = returnCode + destBody.AddObject(pnt.CopyTo("", copyReference), ref id, !copyReference);
                                    pline.AddPoint(id);
                                }
                            }
                        }

                    }

                }

            }

            return returnCode;
        }


        /// <summary>
        /// Adds obj to the array that matches its exact runtime type and returns 1, or returns 0
        /// with newId empty for null or any other type, subclasses included. When createNewId is
        /// true, a type-specific prefix is passed to Common.AddItem for the new id. newId is read
        /// back from obj.id after the add, so it reflects any id Common.AddItem assigned.
        /// </summary>
        int AddObject(EDMDObject obj, ref string newId, bool createNewId)
        {
            // newId is cleared first, so a rejected object leaves the caller's id empty and not
            // stale.
            newId = "";
            string prefix = "";

            if (obj == null)
            {
                return 0;
            }



            if (obj.GetType() == typeof(EDMDItem))
            {
                if (createNewId) prefix = "MERGEDITEM_";
                Common.AddItem(ref Item5, (EDMDItem)obj, prefix, createNewId, !createNewId);
                // The secondary arrays such as mItems are appended to only when they already
                // exist; when they are null they are left as they are.
                if (mItems != null) Common.AddItem(ref mItems, (EDMDItem)obj, "");
            }
            else if (obj.GetType() == typeof(EDMDInterStratumFeature))
            {
                if (createNewId) prefix = "MERGEDISF_";
                Common.AddItem(ref InterStratumFeature5, (EDMDInterStratumFeature)obj, prefix, createNewId, !createNewId);
                if (mIntStratumFeats != null) Common.AddItem(ref mIntStratumFeats, (EDMDInterStratumFeature)obj, "");
            }
            else if (obj.GetType() == typeof(EDMDKeepIn))
            {
                if (createNewId) prefix = "MERGEDKEEPIN_";
                Common.AddItem(ref KeepIn5, (EDMDKeepIn)obj, prefix, createNewId, !createNewId);
                if (mKeepIns != null) Common.AddItem(ref mKeepIns, (EDMDKeepIn)obj, "");
            }
            else if (obj.GetType() == typeof(EDMDKeepOut))
            {
                if (createNewId) prefix = "MERGEDKEEPOUT_";
                Common.AddItem(ref KeepOut5, (EDMDKeepOut)obj, prefix, createNewId, !createNewId);
                if (mKeepOuts != null) Common.AddItem(ref mKeepOuts, (EDMDKeepOut)obj, "");
            }
            else if (obj.GetType() == typeof(EDMDAssemblyComponent))
            {
                if (createNewId) prefix = "MERGEDCOMP_";
                Common.AddItem(ref AssemblyComponent5, (EDMDAssemblyComponent)obj, prefix, createNewId, !createNewId);
                if (mAssyComponents != null) Common.AddItem(ref mAssyComponents, (EDMDAssemblyComponent)obj, "");
            }
            else if (obj.GetType() == typeof(EDMDShapeElement))
            {
                if (createNewId) prefix = "MERGEDSHAPE_";
                Common.AddItem(ref ShapeElement, (EDMDShapeElement)obj, prefix, createNewId, !createNewId);
                if (mShapes != null) Common.AddItem(ref mShapes, (EDMDShapeElement)obj, "");
            }
            else if (obj.GetType() == typeof(EDMDCurveSet2d))
            {
                if (createNewId) prefix = "MERGEDCURVESET2d_";
                Common.AddItem(ref CurveSet2d5, (EDMDCurveSet2d)obj, prefix, createNewId, !createNewId);
                if (mCurveSets != null) Common.AddItem(ref mCurveSets, (EDMDCurveSet2d)obj, "");
            }
            else if (obj.GetType() == typeof(EDMDCircleCenter))
            {
                if (createNewId) prefix = "MERGEDCIRCLE_";
                Common.AddItem(ref CircleCentre5, (EDMDCircleCenter)obj, prefix, createNewId, !createNewId);
                if (mCircleCentres != null) Common.AddItem(ref mCircleCentres, (EDMDCircleCenter)obj, "");
            }
            else if (obj.GetType() == typeof(EDMDAngleProperty))
            {
                if (createNewId) prefix = "MERGEDARC_";
                // Arcs have no secondary array to update, unlike the other types.
                Common.AddItem(ref Arc, (EDMDAngleProperty)obj, prefix, createNewId, !createNewId);
            }
            else if (obj.GetType() == typeof(EDMDCartesianPoint))
            {
                if (createNewId) prefix = "MERGEDPOINT_";
                Common.AddItem(ref CartesianPoint5, (EDMDCartesianPoint)obj, prefix, createNewId, !createNewId);
                if (mPoints != null) Common.AddItem(ref mPoints, (EDMDCartesianPoint)obj, "");

            }
            else if (obj.GetType() == typeof(EDMDPolyLine))
            {
                if (createNewId) prefix = "MERGEDPOLYLINE_";
                Common.AddItem(ref PolyLine5, (EDMDPolyLine)obj, prefix, createNewId, !createNewId);
                if (mPolyLines != null) Common.AddItem(ref mPolyLines, (EDMDPolyLine)obj, "");
            }
            else
            {
                return 0;
            }

            newId = obj.id;


            return 1;
        }


        /// <summary>
        /// Removes items matching the given id and/or identifier number. With both set, an item is
        /// removed only when both match; with both empty, every item matches and Item5 becomes
        /// null. deleteShape also removes each removed item's shape. deleteItemInstance also
        /// removes the definition items the removed instances used, but only definitions that no
        /// other item references.
        /// </summary>
        public void DeleteItem(string id, string number, bool deleteShape, bool deleteItemInstance)
        {
            EDMDItem[] temp = null;
            int count = 0;
            string[] items = null;
            int newItemsCount = 0;

            global::System.Collections.Hashtable tbl = new global::System.Collections.Hashtable();

            // References to each definition item are counted over all items, including those being
            // removed, before the array is replaced. For example, instances A and B both pointing
            // at definition D give D a count of 2, so removing A alone leaves D in place.
            foreach (EDMDItem item in Item5 ?? new EDMDItem[0])
            {
                if (item.ItemInstance != null)
                {
                    if (tbl.ContainsKey(item.ItemInstance.Item))
                    {
                        tbl[item.ItemInstance.Item] = (int)tbl[item.ItemInstance.Item] + 1;
                    }
                    else
                    {
                        tbl.Add(item.ItemInstance.Item, 1);
                    }
                }
                // An item is kept when it fails either filter that is in use; a filter given as an
                // empty string is ignored.
                if ((number != "" && item.Identifier.Number != number) || (id != "" && item.id != id))
                {
                    Array.Resize(ref temp, count + 1);
                    temp[count] = item;
                    count++;
                }
                else
                {
                    if (deleteShape)
                    {
                        DeleteShape(item.Shape);
                    }
                    if (deleteItemInstance && item.ItemInstance != null)
                    {
                        Array.Resize(ref items, newItemsCount + 1);
                        items[newItemsCount] = item.ItemInstance.Item;
                        newItemsCount++;
                    }

                }
            }
            // Item5 is replaced by the survivors; when no item survives, temp was never allocated
            // and Item5 becomes null.
            Item5 = temp;

            if (items != null)
            {
                foreach (string itm in items)
                {
                    // A definition referenced exactly once was referenced only by the removed
                    // instance, so it is removed recursively by id. The recursive call recounts
                    // references over the items that remain.
                    if ((int)tbl[itm] == 1)
                    {
                        DeleteItem(itm, "", deleteShape, deleteItemInstance);
                    }
                }
            }

        }

        /// <summary>
        /// Removes from CurveSet2d5 the curve set that defines the given shape, matched by
        /// reference, and removes its arcs, circles, polylines and points through DeleteGeometry.
        /// </summary>
        public void DeleteCurveSet(EDMDShapeElement shape)
        {
            EDMDCurveSet2d curveSet = GetDefiningShape(shape);
            EDMDCurveSet2d[] curveSets = null;
            int currCnt = 0;

            if (CurveSet2d5 == null)
            {
                return;
            }
            // The new array starts at the full length and shrinks by one for each removed entry,
            // so it ends exactly as long as the number of kept entries. For example, five sets
            // with one match end as an array of four. Array.Resize keeps the entries already
            // written.
            Array.Resize(ref curveSets, CurveSet2d5.Length);
            foreach (EDMDCurveSet2d curveSet1 in CurveSet2d5)
            {
                if (curveSet1 != curveSet)
                {
                    curveSets[currCnt] = curveSet1;
                    currCnt++;
                }
                else
                {
                    Array.Resize(ref curveSets, curveSets.Length - 1);
                    DeleteGeometry(curveSet1);
                }
            }

            CurveSet2d5 = curveSets;

        }

        /// <summary>
        /// Removes the arcs, circles and polylines belonging to every composite curve of cs, along
        /// with their points. The curve set itself stays in CurveSet2d5; DeleteCurveSet removes it.
        /// </summary>
        public void DeleteGeometry(EDMDCurveSet2d cs)
        {
            EDMDCompositeCurve[] compCurves = null;

            if (cs != null)
            {
                compCurves = GetCompositeCurves((EDMDCurveSet2d)cs);

                if (compCurves != null)
                {
                    foreach (EDMDCompositeCurve comp in compCurves)
                    {
                        if (comp.angleObj != null)
                        {
                            DeleteAngle(comp.angleObj);
                        }
                        if (comp.circleCentreObj != null)
                        {
                            DeleteCircle(comp.circleCentreObj);
                        }
                        if (comp.polyLineObj != null)
                        {
                            DeletePolyline(comp.polyLineObj);
                        }

                    }
                }
            }


        }

        /// <summary>
        /// Removes pl from PolyLine5 by reference and deletes each of its points by id. A null or
        /// empty PolyLine5 ends up null.
        /// </summary>
        public void DeletePolyline(EDMDPolyLine pl)
        {
            EDMDPolyLine[] polylines = null;
            int currCnt = 0;

            if (PolyLine5 != null)
            {
                if (PolyLine5.Length > 0)
                {
                    Array.Resize(ref polylines, PolyLine5.Length);
                    foreach (EDMDPolyLine pline1 in PolyLine5)
                    {
                        if (pline1 != pl)
                        {
                            polylines[currCnt] = pline1;
                            currCnt++;
                        }
                        else
                        {
                            // The removed polyline's point ids are passed to DeletePoint, which
                            // drops every point with that id from CartesianPoint5.
                            Array.Resize(ref polylines, polylines.Length - 1);
                            if (pline1.Point != null)
                            {
                                foreach (string pnt in pline1.Point)
                                {
                                    DeletePoint(pnt);
                                }
                            }
                        }
                    }
                }
            }

            PolyLine5 = polylines;

        }


        /// <summary>
        /// Removes every assembly component whose ShapeElement id equals the shape's id, so several
        /// components can go at once. A null shape changes nothing; a null or empty
        /// AssemblyComponent5 becomes null.
        /// </summary>
        public void DeleteAssyComponent(EDMDShapeElement shape)
        {
            EDMDAssemblyComponent[] assy = null;
            int currCnt = 0;

            if (shape != null)
            {
                if (AssemblyComponent5 != null)
                {
                    if (AssemblyComponent5.Length > 0)
                    {
                        Array.Resize(ref assy, AssemblyComponent5.Length);
                        foreach (EDMDAssemblyComponent cmp in AssemblyComponent5)
                        {
                            if (cmp.ShapeElement != shape.id)
                            {
                                assy[currCnt] = cmp;
                                currCnt++;
                            }
                            else
                            {
                                Array.Resize(ref assy, assy.Length - 1);
                            }
                        }
                    }
                }

                AssemblyComponent5 = assy;
            }
        }


        /// <summary>
        /// Removes every point whose id equals pointId, using the same shrink-as-you-go rebuild as
        /// the other removals. A null id leaves CartesianPoint5 unchanged, while a null or empty
        /// array becomes null.
        /// </summary>
        public void DeletePoint(string pointId)
        {
            EDMDCartesianPoint[] pnts = null;
            int currCnt = 0;

            if (pointId != null)
            {
                if (CartesianPoint5 != null)
                {
                    if (CartesianPoint5.Length > 0)
                    {
                        Array.Resize(ref pnts, CartesianPoint5.Length);
                        foreach (EDMDCartesianPoint pnt in CartesianPoint5)
                        {
                            if (pnt.id != pointId)
                            {
                                pnts[currCnt] = pnt;
                                currCnt++;
                            }
                            else
                            {
                                Array.Resize(ref pnts, pnts.Length - 1);
                            }
                        }
                    }
                }

                CartesianPoint5 = pnts;
            }
        }


        /// <summary>
        /// Removes angle from Arc by reference and deletes its start and end points by id. A null
        /// or empty Arc becomes null.
        /// </summary>
        public void DeleteAngle(EDMDAngleProperty angle)
        {
            EDMDAngleProperty[] angles = null;
            int currCnt = 0;

            if (Arc != null)
            {
                if (Arc.Length > 0)
                {
                    Array.Resize(ref angles, Arc.Length);
                    foreach (EDMDAngleProperty ang in Arc)
                    {
                        if (ang != angle)
                        {
                            angles[currCnt] = ang;
                            currCnt++;
                        }
                        else
                        {
                            Array.Resize(ref angles, angles.Length - 1);
                            DeletePoint(ang.StartPoint);
                            DeletePoint(ang.EndPoint);
                        }
                    }
                }
            }

            Arc = angles;

        }

        /// <summary>
        /// Removes circle from CircleCentre5 by reference and deletes its centre point by id. A
        /// null or empty CircleCentre5 becomes null.
        /// </summary>
        public void DeleteCircle(EDMDCircleCenter circle)
        {
            EDMDCircleCenter[] circles = null;
            int currCnt = 0;

            if (CircleCentre5 != null)
            {
                if (CircleCentre5.Length > 0)
                {
                    Array.Resize(ref circles, CircleCentre5.Length);
                    foreach (EDMDCircleCenter circle1 in CircleCentre5)
                    {
                        if (circle1 != circle)
                        {
                            circles[currCnt] = circle1;
                            currCnt++;
                        }
                        else
                        {
                            Array.Resize(ref circles, circles.Length - 1);
                            DeletePoint(circle.Center);
                        }
                    }
                }
            }

            CircleCentre5 = circles;

        }

        /// <summary>
        /// shapeId may name an assembly component, in which case its shape element is removed, or a
        /// shape element directly. Any other id, or one that matches nothing, leaves the body
        /// unchanged.
        /// </summary>
        public void DeleteShape(string shapeId)
        {
            EDMDAssemblyComponent assyShape = null;
            EDMDShapeElement shape = null;
            EDMDShapeElement[] shapes = null;
            int currCnt = 0;

            assyShape = GetAssemblyComponentById(shapeId);

            if (assyShape == null)
            {
                shape = GetShapeById(shapeId);
            }
            else
            {
                shape = GetShapeById(assyShape.ShapeElement);
            }

            if (shape != null)
            {
                Array.Resize(ref shapes, ShapeElement.Length);
                foreach (EDMDShapeElement shape1 in ShapeElement)
                {
                    if (shape1 != shape)
                    {
                        shapes[currCnt] = shape1;
                        currCnt++;
                    }
                    else
                    {
                        Array.Resize(ref shapes, shapes.Length - 1);
                        // After the shape is removed from the array, the assembly components that
                        // reference it and its defining curve set, with all geometry under it, are
                        // removed too.
                        DeleteAssyComponent(shape);
                        DeleteCurveSet(shape);
                    }
                }
                ShapeElement = shapes;
            }
        }

    }
}
