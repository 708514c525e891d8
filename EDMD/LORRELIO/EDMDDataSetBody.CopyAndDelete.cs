/*
 * Copies one item, with the item it instantiates, that item's shape reference, shape element and
 * geometry, from this body into another body, and deletes items, shapes and geometry from this
 * body. CopyCompleteItemTo finds the item, follows ItemInstance.Item to the instance item, follows
 * its Shape to an assembly component, keep-in, keep-out or inter-stratum feature, then follows
 * that to a shape element and on to its geometry. Each copy goes through the target body's
 * AddObject, which appends it to the array for its exact type and hands back its id, so the copy's
 * references can be rewritten to the ids used in the target. Deletion starts at DeleteItem, which
 * can call DeleteShape, which goes on to the assembly components and curve set; DeleteCurveSet
 * then reaches arcs, circles, polylines and finally points through DeleteGeometry.
 */
using System;
using System.Linq;
using System.Xml.Serialization;
using System.Collections;

namespace LORRELIO
{
    /// <summary>
    /// EDMD data set body Class
    /// </summary>
    public partial class EDMDDataSetBody : EDMDBase
    {

        #region "Internal Members"

        /// <summary>
        /// Copies the item and all related shape and geometry to a target EDMD body
        /// </summary>
        /// <param name="itemId">Refs --> item UUID/ID</param>
        /// <param name="refDes">Refs --> item reference designator</param>
        /// <param name="copyReference">Keeps the original ids instead of creating new ones in the target body.</param>
        /// <param name="destBody">Target EDMD Body.  The copied item, shape and geometry.</param>
        public int CopyCompleteItemTo(string itemId, string refDes, ref EDMDDataSetBody destBody, bool copyReference)
        {
            // Sum of AddObject results, each 1 for an object added and 0 for a null or unhandled
            // type, so the method returns the number of objects written into destBody.
            int rtn = 0;
            // Shared out slot for every AddObject call; AddObject resets it to "" first, so after
            // a skipped object it holds "" and not the previous id.
            string newId = "";
            // Because destBody is passed by ref, a caller passing null gets back the newly created
            // body holding the copies.
            if (destBody == null)
            {
                destBody = new EDMDDataSetBody();
            }
            EDMDItem objItem = null;
            EDMDItem objItemInstance = null;
            EDMDShapeElement objShape = null;
            EDMDPolyLine objPolyLine = null;
            EDMDCartesianPoint[] objPoints = null;
            EDMDCurveSet2d objCurveSet = null;
            EDMDCompositeCurve[] objCompCurves = null;
            EDMDCircleCenter objCircle = null;
            EDMDItemShape objItemShape = null;

            // A non-empty refDes takes precedence and itemId is then ignored; with both empty
            // nothing is found, nothing is copied and 0 is returned.
            if (!string.IsNullOrEmpty(refDes))
            {
                objItem = GetItemByRefDes(refDes, Items());
            }
            else if (!string.IsNullOrEmpty(itemId))
            {
                //Search by different unique Ids
                objItem = GetItemById(itemId, Items());
                // Falls back through three lookups on the same string: item id, then instance
                // name, then identifier number; the first hit wins.
                if (objItem == null)
                {
                    objItem = GetItemByInstanceName(itemId, Items());
                }
                if (objItem == null)
                {
                    objItem = GetItemByIdentifierNumber(itemId, Items());
                }
            }

            if (objItem != null)
            {
                // The item's ItemInstance.Item names another item in this body, and that instance
                // item carries the Shape reference; an item without ItemInstance is copied alone,
                // with no shape or geometry.
                objItemInstance = objItem.ItemInstance is object ? GetItemById(objItem.ItemInstance.Item, Items()) : null;
                if (objItemInstance != null)
                {
                    // The instance's Shape id is tried as an assembly component, then a keep-in,
                    // then a keep-out, then an inter-stratum feature; whichever matches first
                    // supplies the ShapeElement id used to find the shape element.
                    objItemShape = GetAssemblyComponentById(objItemInstance.Shape);
                    if (objItemShape == null)
                    {
                        objItemShape = GetKeepInById(objItemInstance.Shape);
                        if (objItemShape == null)
                        {
                            objItemShape = GetKeepOutById(objItemInstance.Shape);
                            if (objItemShape == null)
                            {
                                objItemShape = GetInterStratumFeatureById(objItemInstance.Shape);
                                // If none of the four lookups matches, objItemShape and objShape
                                // stay null and only the two items are copied below.
                                if (objItemShape is object)
                                {
                                    objShape = GetShapeById(objItemShape.ShapeElement);
                                }
                            }
                            else
                            {
                                objShape = GetShapeById(objItemShape.ShapeElement);
                            }
                        }
                        else
                        {
                            objShape = GetShapeById(objItemShape.ShapeElement);
                        }
                    }
                    else
                    {
                        objShape = GetShapeById(objItemShape.ShapeElement);
                    }
                }
            }

            // Copies are added from the bottom of the reference chain up (shape element, item
            // shape, instance item, item) so each parent's reference can be set to the id its
            // child received in destBody. With copyReference false, AddObject is asked to create a
            // new id; with true, it is not.
            if (objShape != null)
            {
                objShape = (EDMDShapeElement)objShape.CopyTo("", copyReference);
                rtn += destBody.AddObject(objShape, ref newId, !copyReference);
                objShape.id = newId;
            }

            if (objItemShape is object)
            {
                objItemShape = (EDMDItemShape)objItemShape.CopyTo("", copyReference);
                rtn += destBody.AddObject(objItemShape, ref newId, !copyReference);
                objItemShape.id = newId;
                // The item shape's ShapeElement is only rewritten when a shape element was found
                // and copied; otherwise the copy keeps whatever CopyTo left in it.
                if (objShape != null)
                {
                    objItemShape.ShapeElement = objShape.id;
                }
            }

            if (objItemInstance != null)
            {
                objItemInstance = (EDMDItem)objItemInstance.CopyTo("", copyReference);
                rtn += destBody.AddObject(objItemInstance, ref newId, !copyReference);
                objItemInstance.id = newId;
                if (objItemShape != null)
                {
                    objItemInstance.Shape = objItemShape.id;
                }
            }
            if (objItem != null)
            {
                objItem = (EDMDItem)objItem.CopyTo("", copyReference);
                rtn += destBody.AddObject(objItem, ref newId, !copyReference);
                objItem.id = newId;
                if (objItemInstance != null)
                {
                    // objItemInstance can only be non-null when objItem.ItemInstance existed at
                    // the lookup above, so ItemInstance is not null here.
                    objItem.ItemInstance.Item = objItemInstance.id;
                }
            }

            // Geometry is copied after the shape element has been added; objShape.DefiningShape,
            // still holding the id from this body, is resolved first as a curve set and otherwise
            // as a circle centre, a single point or a polyline.
            if (objShape != null)
            {
                objCurveSet = GetCurveSet(objShape.DefiningShape);
                if (objCurveSet != null)
                {
                    //Get Curveset2d
                    objCurveSet = (EDMDCurveSet2d)objCurveSet.CopyTo("", copyReference);
                    // The copied curve set's own id is not reassigned here; only the shape's
                    // DefiningShape is pointed at the id returned in newId.
                    rtn += destBody.AddObject(objCurveSet, ref newId, !copyReference);

                    //Reset shape ref to newId
                    objShape.DefiningShape = newId;

                    //Get Composite Curves
                    objCompCurves = GetCompositeCurves(objCurveSet);
                    if (objCompCurves != null)
                    {
                        // The copy's element list is emptied and rebuilt from the new ids of each
                        // composite curve's arc, circle or polyline, in the order
                        // GetCompositeCurves returns them.
                        objCurveSet.DetailedGeometricModelElement = null;
                        foreach (EDMDCompositeCurve objCurve in objCompCurves)
                        {
                            // Each composite curve is handled by the first of angleObj and
                            // circleCentreObj that is set; if neither is set, the curve is handled
                            // as a polyline through polyLineObj.
                            if (objCurve.angleObj != null)
                            {
                                //Get Angles
                                objCurve.angleObj = (EDMDAngleProperty)objCurve.angleObj.CopyTo("", copyReference);
                                rtn += destBody.AddObject(objCurve.angleObj, ref newId, !copyReference);
                                objCurve.angleObj.id = newId;
                                EDMD.Common.AddItem<string>(ref objCurveSet.DetailedGeometricModelElement, newId, "", false);

                                //Get Points
                                objPoints = GetPoints(objCurve.angleObj);
                                // GetPoints has already been called on the copied arc before its
                                // point references are cleared; the loop below then refills them,
                                // so the first copied point becomes StartPoint and each later one
                                // overwrites EndPoint. With points P1 and P2, StartPoint gets P1's
                                // new id and EndPoint gets P2's.
                                objCurve.angleObj.StartPoint = "";
                                objCurve.angleObj.EndPoint = "";
                                if (objPoints != null)
                                {
                                    foreach (EDMDCartesianPoint objPoint in objPoints)
                                    {
                                        rtn += destBody.AddObject(objPoint.CopyTo("", copyReference), ref newId, !copyReference);
                                        if ((objCurve.angleObj.StartPoint == ""))
                                        {
                                            objCurve.angleObj.StartPoint = newId;
                                        }
                                        else
                                        {
                                            objCurve.angleObj.EndPoint = newId;
                                        }
                                    }
                                }
                            }
                            else if (objCurve.circleCentreObj != null)
                            {
                                //Get Circle
                                objCurve.circleCentreObj = (EDMDCircleCenter)objCurve.circleCentreObj.CopyTo("", copyReference);
                                rtn += destBody.AddObject(objCurve.circleCentreObj, ref newId, !copyReference);
                                EDMD.Common.AddItem<string>(ref objCurveSet.DetailedGeometricModelElement, newId, "", false);

                                //Get Point
                                rtn += destBody.AddObject(GetPointById(objCurve.circleCentreObj.Center, CartesianPoint5).CopyTo("", copyReference), ref newId, !copyReference);
                                objCurve.circleCentreObj.Center = newId;
                                objPoints = null;

                            }
                            else
                            {
                                //Get PolyLine
                                objCurve.polyLineObj = (EDMDPolyLine)objCurve.polyLineObj.CopyTo("", copyReference);
                                rtn += destBody.AddObject(objCurve.polyLineObj, ref newId, !copyReference);
                                objCurve.polyLineObj.id = newId;
                                EDMD.Common.AddItem<string>(ref objCurveSet.DetailedGeometricModelElement, newId, "", false);

                                //Get Points
                                objPoints = GetPoints(objCurve.polyLineObj);
                                // The point list on the copied polyline is cleared only after
                                // GetPoints has read it, then rebuilt through AddPoint with the
                                // new point ids in the original order.
                                objCurve.polyLineObj.Point = null;
                                if (objPoints != null)
                                {
                                    foreach (EDMDCartesianPoint objPoint in objPoints)
                                    {
                                        rtn += destBody.AddObject(objPoint.CopyTo("", copyReference), ref newId, !copyReference);
                                        objCurve.polyLineObj.AddPoint(newId);
                                    }
                                }
                            }

                        }
                    }
                }
                else
                {
                    //No Curveset defined
                    objCircle = GetCircleCentreById(objShape.DefiningShape);
                    if (objCircle != null)
                    {
                        //Get Circle
                        objCircle = (EDMDCircleCenter)objCircle.CopyTo("", copyReference);
                        rtn += destBody.AddObject(objCircle, ref newId, !copyReference);
                        objShape.DefiningShape = newId;

                        //Get Point
                        rtn += destBody.AddObject(GetPointById(objCircle.Center, CartesianPoint5).CopyTo("", copyReference), ref newId, !copyReference);
                        objCircle.Center = newId;
                        objPoints = null;
                    }
                    else
                    {
                        // Here the shape is defined by a single point, so that point is copied and
                        // DefiningShape is pointed at its new id.
                        if (GetPointById(objShape.DefiningShape, CartesianPoint5) != null)
                        {
                            rtn += destBody.AddObject(GetPointById(objShape.DefiningShape, CartesianPoint5).CopyTo("", copyReference), ref newId, !copyReference);
                            objShape.DefiningShape = newId;
                        }
                        else
                        {
                            objPolyLine = GetPolyLine(objShape.DefiningShape);
                            if (objPolyLine != null)
                            {
                                //Get Points
                                objPoints = GetPoints(objPolyLine);
                                // The points are collected from the original polyline before it is
                                // copied, and the copy's Point list is emptied so that it holds
                                // only ids added to destBody.
                                objPolyLine = (EDMDPolyLine)objPolyLine.CopyTo("", copyReference);
                                objPolyLine.Point = null;

                                // Get polyline
                                rtn += destBody.AddObject(objPolyLine, ref newId, !copyReference);
                                objShape.DefiningShape = newId;
                                if (objPoints != null)
                                {
                                    foreach (EDMDCartesianPoint objPoint in objPoints)
                                    {
                                        rtn += destBody.AddObject(objPoint.CopyTo("", copyReference), ref newId, !copyReference);
                                        objPolyLine.AddPoint(newId);
                                    }
                                }
                            }

                        }

                    }
                }
            }
            return rtn;
        }
        /// <summary>
        /// Appends obj to this body's array for its type and returns 1 with newId set to obj.id
        /// after the add, or returns 0 with newId "" for null or an unhandled type. When
        /// createNewId is true, a type-specific prefix is passed to AddItem; newId is read back
        /// from obj.id, so the caller always gets the id the object holds once it has been added.
        /// </summary>
        private int AddObject(EDMDObject obj, ref string newId, bool createNewId)
        {
            newId = "";
            string prefix = "";
            if (obj == null)
                return 0;
            // Types are matched with GetType() == typeof, so an instance of a type derived from
            // one of these classes reaches no branch and falls through to return 0.
            if (obj.GetType() == typeof(EDMDItem))
            {
                if (createNewId)
                    prefix = "MERGEDITEM_";
                EDMD.Common.AddItem<EDMDItem>(ref Item5, (EDMDItem)obj, prefix, createNewId, !createNewId);
                // The matching cached array is extended only if it has already been built; a null
                // cache stays null.
                if (mItems != null)
                    EDMD.Common.AddItem<EDMDItem>(ref mItems, (EDMDItem)obj, "", false);
            }
            else if (obj.GetType() == typeof(EDMDInterStratumFeature))
            {
                if (createNewId)
                    prefix = "MERGEDISF_";
                EDMD.Common.AddItem<EDMDInterStratumFeature>(ref InterStratumFeature5, (EDMDInterStratumFeature)obj, prefix, createNewId, !createNewId);
                if (mIntStratumFeats != null)
                    EDMD.Common.AddItem<EDMDInterStratumFeature>(ref mIntStratumFeats, (EDMDInterStratumFeature)obj, "", false);
            }
            else if (obj.GetType() == typeof(EDMDKeepIn))
            {
                if (createNewId)
                    prefix = "MERGEDKEEPIN_";
                EDMD.Common.AddItem<EDMDKeepIn>(ref KeepIn5, (EDMDKeepIn)obj, prefix, createNewId, !createNewId);
                if (mKeepIns != null)
                    EDMD.Common.AddItem<EDMDKeepIn>(ref mKeepIns, (EDMDKeepIn)obj, "", false);
            }
            else if (obj.GetType() == typeof(EDMDKeepOut))
            {
                if (createNewId)
                    prefix = "MERGEDKEEPOUT_";
                EDMD.Common.AddItem<EDMDKeepOut>(ref KeepOut5, (EDMDKeepOut)obj, prefix, createNewId, !createNewId);
                if (mKeepOuts != null)
                    EDMD.Common.AddItem<EDMDKeepOut>(ref mKeepOuts, (EDMDKeepOut)obj, "", false);
            }
            else if (obj.GetType() == typeof(EDMDAssemblyComponent))
            {
                if (createNewId)
                    prefix = "MERGEDCOMP_";
                EDMD.Common.AddItem<EDMDAssemblyComponent>(ref AssemblyComponent5, (EDMDAssemblyComponent)obj, prefix, createNewId, !createNewId);
                if (mAssyComponents != null)
                    EDMD.Common.AddItem<EDMDAssemblyComponent>(ref mAssyComponents, (EDMDAssemblyComponent)obj, "", false);
            }
            else if (obj.GetType() == typeof(EDMDShapeElement))
            {
                if (createNewId)
                    prefix = "MERGEDSHAPE_";
                EDMD.Common.AddItem<EDMDShapeElement>(ref ShapeElement, (EDMDShapeElement)obj, prefix, createNewId, !createNewId);
                if (mShapes != null)
                    EDMD.Common.AddItem<EDMDShapeElement>(ref mShapes, (EDMDShapeElement)obj, "", false);
            }
            else if (obj.GetType() == typeof(EDMDCurveSet2d))
            {
                if (createNewId)
                    prefix = "MERGEDCURVESET2d_";
                EDMD.Common.AddItem<EDMDCurveSet2d>(ref CurveSet2d5, (EDMDCurveSet2d)obj, prefix, createNewId, !createNewId);
                if (mCurveSets != null)
                    EDMD.Common.AddItem<EDMDCurveSet2d>(ref mCurveSets, (EDMDCurveSet2d)obj, "", false);
            }
            else if (obj.GetType() == typeof(EDMDCircleCenter))
            {
                if (createNewId)
                    prefix = "MERGEDCIRCLE_";
                EDMD.Common.AddItem<EDMDCircleCenter>(ref CircleCentre5, (EDMDCircleCenter)obj, prefix, createNewId, !createNewId);
                if (mCircleCentres != null)
                    EDMD.Common.AddItem<EDMDCircleCenter>(ref mCircleCentres, (EDMDCircleCenter)obj, "", false);
            }
            else if (obj.GetType() == typeof(EDMDAngleProperty))
            {
                if (createNewId)
                    prefix = "MERGEDARC_";
                // Arcs are written only to Arc, since there is no cached array for them.
                EDMD.Common.AddItem<EDMDAngleProperty>(ref Arc, (EDMDAngleProperty)obj, prefix, createNewId, !createNewId);
            }
            else if (obj.GetType() == typeof(EDMDCartesianPoint))
            {
                if (createNewId)
                    prefix = "MERGEDPOINT_";
                EDMD.Common.AddItem<EDMDCartesianPoint>(ref CartesianPoint5, (EDMDCartesianPoint)obj, prefix, createNewId, !createNewId);
                if (mPoints != null)
                    EDMD.Common.AddItem<EDMDCartesianPoint>(ref mPoints, (EDMDCartesianPoint)obj, "", false);
            }
            else if (obj.GetType() == typeof(EDMDPolyLine))
            {
                if (createNewId)
                    prefix = "MERGEDPOLYLINE_";
                EDMD.Common.AddItem<EDMDPolyLine>(ref PolyLine5, (EDMDPolyLine)obj, prefix, createNewId, !createNewId);
                if (mPolyLines != null)
                    EDMD.Common.AddItem<EDMDPolyLine>(ref mPolyLines, (EDMDPolyLine)obj, "", false);
            }
            else
            {
                // Unhandled types leave newId as "" and add nothing, which the copy loops above
                // turn into a 0 in the count.
                return 0;
            }
            newId = obj.id;
            return 1;
        }

        /// <summary>
        /// Deletes an EDMD Item and its related shape from this dataset body
        /// </summary>
        public void DeleteItem(string id, string number, bool deleteShape, bool deleteItemInstance)
        {
            // Rebuilds Item5 without the matching items. The Hashtable counts, over every item
            // before any are removed, how many items point at each instance item id through
            // ItemInstance.Item.
            EDMDItem[] items = null;
            int itemCount = 0;
            string[] instances = null;
            int intCount = 0;
            Hashtable ht = new Hashtable();

            // A null Item5 is treated as empty; if every item is removed, items stays null and
            // Item5 becomes null.
            foreach (EDMDItem i in Item5 ?? new EDMDItem[0])
            {
                if (i.ItemInstance is object)
                {
                    if (ht.ContainsKey(i.ItemInstance.Item))
                    {
                        ht[i.ItemInstance.Item] = (int)ht[i.ItemInstance.Item] + 1;
                    }
                    else
                    {
                        ht.Add(i.ItemInstance.Item, 1);
                    }
                }
                // An item is kept when a non-empty filter does not match it, so it is removed only
                // when each non-empty filter matches. With both id and number empty, every item
                // matches and is removed; Identifier.Number is read only when number is non-empty.
                if ((!(number == "") && i.Identifier.Number != number) || (!(id == "") && i.id != id))
                {
                    Array.Resize(ref items, itemCount + 1);
                    items[itemCount] = i;
                    itemCount += 1;
                }
                else
                {
                    // Each removed item's shape, with its assembly components and curve-set
                    // geometry, goes through DeleteShape.
                    if (deleteShape == true)
                    {
                        DeleteShape(i.Shape);
                    }
                    if (deleteItemInstance == true && i.ItemInstance is object)
                    {
                        Array.Resize(ref instances, intCount + 1);
                        instances[intCount] = i.ItemInstance.Item;
                        intCount += 1;
                    }
                }
            }
            Item5 = items;
            // An instance item is deleted, recursively and with the same flags, only when exactly
            // one item pointed at it. For example, if items A and B both point at instance X,
            // deleting A sees a count of 2 for X and X is kept. Each id in instances is in ht,
            // since both come from the same pass.
            if (instances is object)
            {
                foreach (string i in instances)
                {
                    if ((int)ht[i] == 1)
                    {
                        DeleteItem(i, "", deleteShape, deleteItemInstance);
                    }
                }
            }
        }
        /// <summary>
        /// Removes from CurveSet2d5 the curve set that GetDefiningShape returns for the shape,
        /// comparing by reference, and deletes that set's geometry. The new array starts at full
        /// length and shrinks by one for each match, so with 3 sets and one match the two kept sets
        /// fill indices 0 and 1 of a 2-long array. If nothing matches, the array is rebuilt with
        /// the same contents.
        /// </summary>
        public void DeleteCurveSet(EDMDShapeElement shape)
        {
            if (CurveSet2d5 == null) return;

            EDMDCurveSet2d objCS = GetDefiningShape(shape);
            EDMDCurveSet2d[] cs = null;
            int i = 0;

            Array.Resize(ref cs, CurveSet2d5.Length);

            foreach (EDMDCurveSet2d c in CurveSet2d5)
            {
                if (c != objCS)
                {
                    cs[i] = c;
                    i += 1;
                }
                else
                {
                    Array.Resize(ref cs, cs.Length - 1);
                    DeleteGeometry(c);
                }
            }
            CurveSet2d5 = cs;
        }
        /// <summary>
        /// Deletes the arc, circle centre and polyline of each composite curve in the set, and
        /// their points; unlike the copy loop, all three fields are checked on each curve.
        /// </summary>
        public void DeleteGeometry(EDMDCurveSet2d cs)
        {
            EDMDCompositeCurve[] cc = null;
            if (cs != null)
            {
                cc = GetCompositeCurves(cs);
                if (cc != null)
                {
                    foreach (EDMDCompositeCurve c in cc)
                    {
                        if (c.angleObj != null)
                        {
                            DeleteAngle(c.angleObj);
                        }
                        if (c.circleCentreObj != null)
                        {
                            DeleteCircle(c.circleCentreObj);
                        }
                        if (c.polyLineObj != null)
                        {
                            DeletePolyline(c.polyLineObj);
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Removes the polyline by reference and each point listed in its Point ids, using the same
        /// shrink-on-match rebuild as DeleteCurveSet.
        /// </summary>
        public void DeletePolyline(EDMDPolyLine pl)
        {
            EDMDPolyLine[] lines = null;
            int i = 0;
            // Only non-empty arrays are filtered. Otherwise the array is set to null.
            if (PolyLine5 != null && PolyLine5.Length > 0)
            {
                Array.Resize(ref lines, PolyLine5.Length);

                foreach (EDMDPolyLine l in PolyLine5)
                {
                    if (l != pl)
                    {
                        lines[i] = l;
                        i += 1;
                    }
                    else
                    {

                        Array.Resize(ref lines, lines.Length - 1);
                        if (l.Point != null)
                        {
                            foreach (string pid in l.Point)
                            {
                                DeletePoint(pid);
                            }

                        }
                    }
                }
            }
            PolyLine5 = lines;
        }
        /// <summary>
        /// Removes every assembly component whose ShapeElement equals the shape's id, matching by
        /// id and not by reference. A null shape changes nothing, while a null or empty
        /// AssemblyComponent5 ends up null.
        /// </summary>
        public void DeleteAssyComponent(EDMDShapeElement shape)
        {
            EDMDAssemblyComponent[] cmps = null;
            int i = 0;
            if (shape != null)
            {
                if (AssemblyComponent5 != null && AssemblyComponent5.Length > 0)
                {
                    Array.Resize(ref cmps, AssemblyComponent5.Length);

                    foreach (EDMDAssemblyComponent c in AssemblyComponent5)
                    {
                        if (c.ShapeElement != shape.id)
                        {
                            cmps[i] = c;
                            i += 1;
                        }
                        else
                        {
                            Array.Resize(ref cmps, cmps.Length - 1);
                        }
                    }
                }
                AssemblyComponent5 = cmps;
            }
        }
        /// <summary>
        /// Removes every point whose id equals pointId. A null id changes nothing, while a null or
        /// empty CartesianPoint5 ends up null.
        /// </summary>
        public void DeletePoint(string pointId)
        {
            EDMDCartesianPoint[] cps = null;
            int i = 0;

            if (pointId != null)
            {
                if (CartesianPoint5 != null && CartesianPoint5.Length > 0)
                {
                    Array.Resize(ref cps, CartesianPoint5.Length);

                    foreach (EDMDCartesianPoint c in CartesianPoint5)
                    {
                        if (c.id != pointId)
                        {
                            cps[i] = c;
                            i += 1;
                        }
                        else
                        {
                            Array.Resize(ref cps, cps.Length - 1);
                        }
                    }
                }
                CartesianPoint5 = cps;
            }
        }
        /// <summary>
        /// Removes the arc by reference and then deletes the points named by its StartPoint and
        /// EndPoint ids.
        /// </summary>
        public void DeleteAngle(EDMDAngleProperty angle)
        {
            EDMDAngleProperty[] angles = null;
            int i = 0;
            if (Arc != null && Arc.Length > 0)
            {
                Array.Resize(ref angles, Arc.Length);

                foreach (EDMDAngleProperty a in Arc)
                {
                    if (a != angle)
                    {
                        angles[i] = a;
                        i += 1;
                    }
                    else
                    {

                        Array.Resize(ref angles, angles.Length - 1);
                        DeletePoint(a.StartPoint);
                        DeletePoint(a.EndPoint);
                    }
                }
            }
            Arc = angles;
        }
        /// <summary>
        /// Removes the circle centre by reference and then deletes the point named by its Center
        /// id.
        /// </summary>
        public void DeleteCircle(EDMDCircleCenter circle)
        {
            EDMDCircleCenter[] circles = null;
            int i = 0;

            if (CircleCentre5 != null && CircleCentre5.Length > 0)
            {
                Array.Resize(ref circles, CircleCentre5.Length);

                foreach (EDMDCircleCenter c in CircleCentre5)
                {
                    if (c != circle)
                    {
                        circles[i] = c;
                        i += 1;
                    }
                    else
                    {

                        Array.Resize(ref circles, circles.Length - 1);
                        DeletePoint(circle.Center);
                    }
                }
            }
            CircleCentre5 = circles;
        }
        /// <summary>
        /// The id may name an assembly component, whose ShapeElement leads to the shape, or a shape
        /// element directly; keep-ins, keep-outs and inter-stratum features are not checked here.
        /// If no shape is found, nothing is removed.
        /// </summary>
        public void DeleteShape(string shapeId)
        {
            EDMDAssemblyComponent objCmp = GetAssemblyComponentById(shapeId);
            EDMDShapeElement objShape = null;
            EDMDShapeElement[] shapes = null;
            int i = 0;

            if (objCmp == null)
            {
                objShape = GetShapeById(shapeId);
            }
            else
            {
                objShape = GetShapeById(objCmp.ShapeElement);
            }

            if (objShape != null)
            {
                // ShapeElement is read here without a null check; a shape found by GetShapeById is
                // taken to come from this array.
                Array.Resize(ref shapes, ShapeElement.Length);

                foreach (EDMDShapeElement s in ShapeElement)
                {
                    if (s != objShape)
                    {
                        shapes[i] = s;
                        i += 1;
                    }
                    else
                    {
                        Array.Resize(ref shapes, shapes.Length - 1);

                        // Once the shape is removed, every assembly component that points at its
                        // id is removed too, along with the curve set named by its defining shape
                        // and that set's geometry.
                        DeleteAssyComponent(objShape);
                        DeleteCurveSet(objShape);
                    }
                }
                ShapeElement = shapes;
            }
        }

        #endregion
    }
}
