/*
 * Copies an item with its definition, shape and geometry from this data set body into another, and
 * deletes items together with the objects they reference. Lookup goes by reference designator
 * first; if there is none, it tries the id as item id, then as instance name, then as identifier
 * number. CopyCompleteItemTo walks the reference chain from instance item to definition item, then
 * to the shape holder (assembly component, keep-in, keep-out or inter-stratum feature), shape
 * element, curve set, arcs, circles, polylines and points. It copies each object, adds it to the
 * destination through AddObject and rewrites each reference to the id the object received there.
 * The Delete methods walk the chain the other way: DeleteItem can drop shapes and unshared
 * definition items, DeleteShape removes assembly components and the curve set, and DeleteGeometry
 * removes arcs, circles, polylines and their points.
 */
using cwUDTDEF;
using EDMD;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace EDMD3X
{
    /// <summary>
    /// EDMD: Main Body
    /// </summary>
    public partial class EDMDDataSetBody: EDMDBase
    {
        //--------------------------------------------------------
        // GetInstanceType
        //--------------------------------------------------------
        private string GetInstanceType(clsBaseComponent geometry)
        {
            string returnType = "";

            // Maps the component type to an instance category. BOARD and TRACE keep their names,
            // the three milled types give HOLE, the eight keepout types give KEEPOUT, Component
            // and Package give COMPONENT, and the board geometrical outline gives
            // PlacementGroupArea. Any other type matches no case, and the method returns the empty
            // string it started with.
            switch (geometry.Type)
            {
                case cwUDTDEF.clsBaseComponent.ComponentType.BOARD:
                    returnType = "BOARD";
                    break;
                case cwUDTDEF.clsBaseComponent.ComponentType.MILLEDARC:
                    returnType = "HOLE";
                    break;
                case cwUDTDEF.clsBaseComponent.ComponentType.MILLEDCIRCLEHOLE:
                    returnType = "HOLE";
                    break;
                case cwUDTDEF.clsBaseComponent.ComponentType.MILLEDPLATEBORDERHOLE:
                    returnType = "HOLE";
                    break;
                case cwUDTDEF.clsBaseComponent.ComponentType.TRACE:
                    returnType = "TRACE";
                    break;
                case cwUDTDEF.clsBaseComponent.ComponentType.GENERICKEEPOUT:
                    returnType = "KEEPOUT";
                    break;
                case cwUDTDEF.clsBaseComponent.ComponentType.COPPERKEEPOUT:
                    returnType = "KEEPOUT";
                    break;
                case cwUDTDEF.clsBaseComponent.ComponentType.DIELECTRICKEEPOUT:
                    returnType = "KEEPOUT";
                    break;
                case cwUDTDEF.clsBaseComponent.ComponentType.SHIELDINGKEEPOUT:
                    returnType = "KEEPOUT";
                    break;
                case cwUDTDEF.clsBaseComponent.ComponentType.LAYERGEOMETRICALKEEPOUT:
                    returnType = "KEEPOUT";
                    break;
                case cwUDTDEF.clsBaseComponent.ComponentType.PASTEMASKKEEPOUT:
                    returnType = "KEEPOUT";
                    break;
                case cwUDTDEF.clsBaseComponent.ComponentType.SOLDERMASKKEEPOUT:
                    returnType = "KEEPOUT";
                    break;
                case cwUDTDEF.clsBaseComponent.ComponentType.COMPONENTKEEPOUT:
                    returnType = "KEEPOUT";
                    break;
                case cwUDTDEF.clsBaseComponent.ComponentType.Component:
                    returnType = "COMPONENT";
                    break;
                case cwUDTDEF.clsBaseComponent.ComponentType.Package:
                    returnType = "COMPONENT";
                    break;
                case cwUDTDEF.clsBaseComponent.ComponentType.BOARDGEOMETRICALOUTLINE:
                    returnType = "PlacementGroupArea";
                    break;
            }
            return returnType;
        }      

        //--------------------------------------------------------
        // ChangeExistsInDataSet
        //--------------------------------------------------------
        public bool ChangeExistsInDataSet(EDMDChange change)
        {
            string refdes = "";
            string id = "";
            EDMDItem item = null;

            id = change.GetItemId();
            refdes = change.GetRefDes();

            // A non-empty reference designator takes priority. If it is set, the id is not tried
            // at all, even when no item carries that designator.
            if (!string.IsNullOrEmpty(refdes))
            {
                item = GetItemByRefDes(refdes, Items());
            }else
            if (!string.IsNullOrEmpty(id))
            {
                // Without a designator, the id is tried as item id, then as instance name, then as
                // identifier number. The first lookup that finds an item ends the search.
                item = GetItemById(id, Items());
                if (item == null)
                {
                    item = GetItemByInstanceName(id, Items());
                }
                if (item == null)
                {
                    item = GetItemByIdentifierNumber(id, Items());
                }
            }

            // The result is true only when one of the lookups found an item. If both the
            // designator and the id are empty, nothing is searched and the result is false.
            if (item != null)
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        //--------------------------------------------------------
        // CopyCompleteItemTo
        //--------------------------------------------------------
        public int CopyCompleteItemTo(EDMDChange change, ref EDMDDataSetBody destBody, bool copyReference)
        {
            string itemId;
            string refDes;

            // Takes both keys from the change and hands them to the string overload. Both
            // overloads therefore find the same item for the same values.
            itemId = change.GetItemId();
            refDes = change.GetRefDes();

            return CopyCompleteItemTo(itemId, refDes, ref destBody, copyReference);
        }

        //--------------------------------------------------------
        // CopyCompleteItemTo
        //--------------------------------------------------------
        public int CopyCompleteItemTo(string itemId, string refDes, ref EDMDDataSetBody destBody, bool copyReference)
        {
            // result counts the objects added to destBody, since AddObject returns 1 per stored
            // object and 0 for null or an unhandled type. Example: an instance whose shape is a
            // curve set with one polyline of four points counts shape, holder, definition,
            // instance, curve set and polyline (6) plus 4 points, giving 10.
            int result = 0;
            string id;
            // destBody is passed by ref, so a body created here for a null argument reaches the
            // caller.
            if (destBody == null)
            {
                destBody = new EDMDDataSetBody();
            }

            EDMDItem item = null;
            EDMDItem itemNew = null;
            EDMDShapeElement shape = null;
            EDMDPolyLine polyLine = null;
            EDMDCartesianPoint[] points = null;
            EDMDCurveSet2d curveSet = null;
            EDMDCompositeCurve[] compCurve = null;
            EDMDCircleCenter arcCircle = null;
            EDMDItemShape itemShape = null;

            

            // Same lookup order as ChangeExistsInDataSet: designator first, otherwise id, instance
            // name and identifier number in turn.
            if (!string.IsNullOrEmpty(refDes))
            {
                item = GetItemByRefDes(refDes, Items());
            }
            else
            if (!string.IsNullOrEmpty(itemId))
            {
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

            // Only an instance item is followed. Its ItemInstance.Item names the definition item,
            // whose Shape id is tried as assembly component, keep-in, keep-out and inter-stratum
            // feature, in that order. The first holder that matches supplies the ShapeElement id.
            // An item without ItemInstance leaves itemNew, itemShape and shape null, so only the
            // item itself is copied below.
            if (item != null && item.ItemInstance != null)
            {
                itemNew = GetItemById(item.ItemInstance.Item, Items());
                if (itemNew != null)
                {
                    itemShape = GetAssemblyComponentById(itemNew.Shape);
                    if (itemShape == null)
                    {
                        itemShape = GetKeepInById(itemNew.Shape);
                        if (itemShape == null)
                        {
                            itemShape = GetKeepOutById(itemNew.Shape);
                            if (itemShape == null)
                            {
                                itemShape = GetInterStratumFeatureById(itemNew.Shape);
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

            

            // The four chain objects are copied from the shape upward, so each parent can be
            // pointed at the id its child received in destBody. CopyTo receives copyReference and
            // AddObject receives its negation, so a plain copy requests new prefixed ids while a
            // reference copy does not.
            if (shape != null)
            {
                shape = (EDMDShapeElement)shape.CopyTo("", copyReference);
                result += destBody.AddObject(shape, out id, !copyReference);
                shape.id = id;

            }

           

            if (itemShape != null)
            {
                itemShape = (EDMDItemShape)itemShape.CopyTo("", copyReference);
                result += destBody.AddObject(itemShape, out id, !copyReference);
                itemShape.id = id;

                // Re-points the copied holder at the shape's id in destBody; otherwise it would
                // keep the shape id from this body.
                if (shape != null)
                {
                    itemShape.ShapeElement = shape.id;

                }
            }

            

            if (itemNew != null)
            {
                itemNew = (EDMDItem)itemNew.CopyTo("", copyReference);
                result += destBody.AddObject(itemNew, out id, !copyReference);
                itemNew.id = id;

                // The copied definition's Shape is set to the holder's id in destBody, keeping the
                // chain intact in the destination.
                if (itemShape != null)
                {
                    itemNew.Shape = itemShape.id;

                }
            }

            if (item != null)
            {
                item = (EDMDItem)item.CopyTo("", copyReference);
                result += destBody.AddObject(item, out id, !copyReference);
                item.id = id;

                // The copied instance is pointed at the definition's id in destBody. This only
                // happens when a definition was found and copied.
                if (itemNew != null)
                {
                    item.ItemInstance.Item = itemNew.id;
                }
            }

            // The shape's geometry is copied after the chain objects, and only the copied shape's
            // DefiningShape is rewritten. The DefiningShape id is resolved in this body as a curve
            // set, else a circle centre, else a single point, else a polyline. The first kind that
            // matches is copied together with the objects it references.
            if (shape != null)
            {
                
                curveSet = GetCurveSet(shape.DefiningShape);

                if (curveSet != null)
                {
                    curveSet = (EDMDCurveSet2d)curveSet.CopyTo("", copyReference);
                    result += destBody.AddObject(curveSet, out id, !copyReference);

                    shape.DefiningShape = id;

                    // Composite curves are resolved from the copied curve set, whose element ids
                    // still name objects in this body at this point.
                    compCurve = GetCompositeCurves(curveSet);//taking compositecurve's

                    if (compCurve != null)
                    {
                        // The copied curve set's element list is cleared and then rebuilt from the
                        // ids that the copied arcs, circles and polylines receive in destBody, in
                        // composite curve order.
                        curveSet.DetailedGeometricModelElement = null;
                        foreach (EDMDCompositeCurve comp in compCurve)
                        {

                            // Each composite curve is handled as an arc if angleObj is set, else
                            // as a circle if circleCentreObj is set, else through polyLineObj.
                            // Only one kind is copied per composite curve.
                            if (comp.angleObj != null)
                            {
                                
                                // comp.angleObj is replaced by its copy, which is added to
                                // destBody and recorded in the curve set under its new id.
                                comp.angleObj = (EDMDAngleProperty)comp.angleObj.CopyTo("", copyReference);
                                result += destBody.AddObject(comp.angleObj, out id, !copyReference);
                                
                                comp.angleObj.id = id;
                                // Add id to curveset
                                Common.AddItem(ref curveSet.DetailedGeometricModelElement, id, "", false);

                                // Points are looked up from the arc's current start and end ids
                                // before those ids are cleared. The first added point becomes
                                // StartPoint and every later one overwrites EndPoint, so with two
                                // points the first is the start and the second the end.
                                points = GetPoints(comp.angleObj);
                                comp.angleObj.StartPoint = "";
                                comp.angleObj.EndPoint = "";
                                if (points != null)
                                {
                                    foreach (EDMDCartesianPoint pnt in points)
                                    {
                                        result += destBody.AddObject(pnt.CopyTo("", copyReference), out id, !copyReference);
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
                            else
                            if (comp.circleCentreObj != null)
                            {
                                // The circle copy is recorded in the curve set. Its centre point
                                // is looked up in CartesianPoint5 by the Center id, copied and
                                // added, and the point's new id becomes Center.
                                comp.circleCentreObj = (EDMDCircleCenter)comp.circleCentreObj.CopyTo("", copyReference);
                                result += destBody.AddObject(comp.circleCentreObj, out id, !copyReference);
                                
                                Common.AddItem(ref curveSet.DetailedGeometricModelElement, id, "", false);

                                result += destBody.AddObject(GetPointById(comp.circleCentreObj.Center, this.CartesianPoint5).CopyTo("", copyReference), out id, !copyReference);
                                comp.circleCentreObj.Center = id;
                                points = null;
                            }
                            else
                            {
                                // The polyline copy is added and recorded in the curve set. Its
                                // point list is then cleared and refilled with the new id of each
                                // copied point, in the order GetPoints returns them.
                                comp.polyLineObj = (EDMDPolyLine)comp.polyLineObj.CopyTo("", copyReference);
                                result += destBody.AddObject(comp.polyLineObj, out id, !copyReference);
                                comp.polyLineObj.id = id;
                                // Add id to curveset
                                Common.AddItem(ref curveSet.DetailedGeometricModelElement, id, "", false);


                                points = GetPoints(comp.polyLineObj);
                                comp.polyLineObj.Point = null;
                                if (points != null)
                                {
                                    foreach (EDMDCartesianPoint pnt in points)
                                    {
                                        result += destBody.AddObject(pnt.CopyTo("", copyReference), out id, !copyReference);
                                        comp.polyLineObj.AddPoint(id);
                                    }
                                }
                            }
                        }
                    }
                }
                else
                {
                    // With no curve set, DefiningShape may name a circle centre, whose centre
                    // point is copied along with it and re-linked by its new id.
                    arcCircle = GetCircleCentreById(shape.DefiningShape);
                    if (arcCircle != null)
                    {
                        arcCircle = (EDMDCircleCenter)arcCircle.CopyTo("", copyReference);
                        result += destBody.AddObject(arcCircle, out id, !copyReference);
                        shape.DefiningShape = id;
                        result += destBody.AddObject(GetPointById(arcCircle.Center, this.CartesianPoint5).CopyTo("", copyReference), out id, !copyReference);
                        arcCircle.Center = id;
                        points = null;
                    }
                    else
                    {
                        // Next, DefiningShape may name a single Cartesian point, which is copied
                        // directly and becomes the new DefiningShape.
                        if (GetPointById(shape.DefiningShape, this.CartesianPoint5) != null)
                        {
                            result += destBody.AddObject(GetPointById(shape.DefiningShape, this.CartesianPoint5).CopyTo("", copyReference), out id, !copyReference);
                            shape.DefiningShape = id;
                        }
                        else
                        {
                            // Finally, DefiningShape may name a polyline. Its points are read from
                            // the source polyline before the copy's point list is cleared, and
                            // AddPoint then appends each copied point's new id in turn.
                            polyLine = GetPolyLine(shape.DefiningShape);
                            if (polyLine != null)
                            {
                                points = GetPoints(polyLine);
                                polyLine = (EDMDPolyLine)polyLine.CopyTo("", copyReference);
                                polyLine.Point = null;
                                result += destBody.AddObject(polyLine, out id, !copyReference);
                                shape.DefiningShape = id;
                                if (points != null)
                                {
                                    foreach (EDMDCartesianPoint pnt in points)
                                    {
                                        result += destBody.AddObject(pnt.CopyTo("", copyReference), out id, !copyReference);
                                        polyLine.AddPoint(id);
                                    }
                                }
                            }
                        }
                    }
                }
                
            }

            // Returns the number of objects added. It is 0 when no item was found and nothing was
            // copied.
            return result;

        }

        //--------------------------------------------------------
        // AddObject
        //--------------------------------------------------------
        private int AddObject(EDMDObject obj, out string newId, bool createNewId)
        {
            // r is the id prefix. It is set only when a new id is requested; with createNewId
            // false it stays empty.
            string r = "";
            newId = "";

            if (obj == null)
            {
                return 0;
            }

            // Dispatch compares the exact runtime type, so a subclass of a listed type matches no
            // branch and is not added. Each branch appends to its field array and, when the
            // matching lookup list has already been built, to that list as well.
            if (obj.GetType() == typeof(EDMDItem))
            {
                if (createNewId)
                {
                    r = "MERGEDITEM_";
                }
                Common.AddItem(ref this.Item5, (EDMDItem)obj, r, createNewId, !createNewId);
                if (mItems != null)
                {
                    Common.AddItem(ref mItems, (EDMDItem)obj, "", false);
                }
            }
            else
            if (obj.GetType() == typeof(EDMDInterStratumFeature))
            {
                if (createNewId)
                {
                    r = "MERGEDISF_";
                }
                Common.AddItem(ref this.InterStratumFeature5, (EDMDInterStratumFeature)obj, r, createNewId, !createNewId);
                if (mIntStratumFeats != null)
                {
                    Common.AddItem(ref mIntStratumFeats, (EDMDInterStratumFeature)obj, "", false);
                }
            }
            else if (obj.GetType() == typeof(EDMDKeepIn))
            {
                if (createNewId)
                {
                    r = "MERGEDKEEPIN_";
                }
                Common.AddItem(ref this.KeepIn5, (EDMDKeepIn)obj, r, createNewId, !createNewId);
                if (mKeepIns != null)
                {
                    Common.AddItem(ref mKeepIns, (EDMDKeepIn)obj, "", false);
                }
            }
            else if (obj.GetType() == typeof(EDMDKeepOut))
            {
                if (createNewId)
                {
                    r = "MERGEDKEEPOUT_";
                }
                Common.AddItem(ref this.KeepOut5, (EDMDKeepOut)obj, r, createNewId, !createNewId);
                if (mKeepOuts != null)
                {
                    Common.AddItem(ref mKeepOuts, (EDMDKeepOut)obj, "", false);
                }
            }
            else if (obj.GetType() == typeof(EDMDAssemblyComponent))
            {
                if (createNewId)
                {
                    r = "MERGEDCOMP_";
                }
                Common.AddItem(ref this.AssemblyComponent5, (EDMDAssemblyComponent)obj, r, createNewId, !createNewId);
                if (mAssyComponents != null)
                {
                    Common.AddItem(ref mAssyComponents, (EDMDAssemblyComponent)obj, "", false);
                }
            }
            else if (obj.GetType() == typeof(EDMDShapeElement))
            {
                if (createNewId)
                {
                    r = "MERGEDSHAPE_";
                }
                Common.AddItem(ref this.ShapeElement, (EDMDShapeElement)obj, r, createNewId, !createNewId);
                if (mShapes != null)
                {
                    Common.AddItem(ref mShapes, (EDMDShapeElement)obj, "", false);
                }
            }
            else if (obj.GetType() == typeof(EDMDCurveSet2d))
            {
                if (createNewId)
                {
                    r = "MERGEDCURVESET2d_";
                }
                Common.AddItem(ref this.CurveSet2d5, (EDMDCurveSet2d)obj, r, createNewId, !createNewId);
                if (mCurveSets != null)
                {
                    Common.AddItem(ref mCurveSets, (EDMDCurveSet2d)obj, "", false);
                }
            }
            else if (obj.GetType() == typeof(EDMDCircleCenter))
            {
                if (createNewId)
                {
                    r = "MERGEDCIRCLE_";
                }
                Common.AddItem(ref this.CircleCentre5, (EDMDCircleCenter)obj, r, createNewId, !createNewId);
                if (mCircleCentres != null)
                {
                    Common.AddItem(ref mCircleCentres, (EDMDCircleCenter)obj, "", false);
                }
            }
            else if (obj.GetType() == typeof(EDMDAngleProperty))
            {
                if (createNewId)
                {
                    r = "MERGEDARC_";
                }
                // Arcs go only into Arc; there is no separate lookup list to keep in step for
                // them.
                Common.AddItem(ref this.Arc, (EDMDAngleProperty)obj, r, createNewId, !createNewId);
            }
            else if (obj.GetType() == typeof(EDMDCartesianPoint))
            {
                if (createNewId)
                {
                    r = "MERGEDPOINT_";
                }
                Common.AddItem(ref this.CartesianPoint5, (EDMDCartesianPoint)obj, r, createNewId, !createNewId);
                if (mPoints != null)
                {
                    Common.AddItem(ref mPoints, (EDMDCartesianPoint)obj, "", false);
                }
            }
            else if (obj.GetType() == typeof(EDMDPolyLine))
            {
                if (createNewId)
                {
                    r = "MERGEDPOLYLINE_";
                }
                Common.AddItem(ref this.PolyLine5, (EDMDPolyLine)obj, r, createNewId, !createNewId);
                if (mPolyLines != null)
                {
                    Common.AddItem(ref mPolyLines, (EDMDPolyLine)obj, "", false);
                }
            }
            else
            {
                // An unlisted type adds nothing. newId stays empty and 0 is returned, so the
                // caller's count is not raised.
                return 0;
            }

            // newId is read from obj.id after Common.AddItem has run, and callers use it to
            // rewrite references in destBody.
            newId = obj.id;

            return 1;
        }
        
        //-------------------------------------------------------
        // DeleteItem
        //-------------------------------------------------------
        public void DeleteItem(string id, string number, bool deleteShape, bool deleteItemInstance)
        {
            EDMDItem[] tmpItems = null;
            int i;
            int j;
            string[] instances = null;

            // itemCount maps each definition id to the number of items in Item5 that name it
            // through ItemInstance.Item. It counts all items, whether they are kept or deleted.
            Hashtable itemCount = new Hashtable();

            i = 0;
            j = 0;
            
            // How often are instances used?
            foreach (EDMDItem itm in this.Item5 ?? new EDMDItem[0])
            {
                if (itm.ItemInstance != null)
                {
                    if (itemCount.ContainsKey(itm.ItemInstance.Item))
                    {
                        itemCount[itm.ItemInstance.Item] = (int)itemCount[itm.ItemInstance.Item] + 1;
                    }
                    else
                    {
                        itemCount.Add(itm.ItemInstance.Item, 1);
                    }
                }
                // Not the one to delete?
                if ((number != "" && itm.Identifier.Number != number) || (id != "" && itm.id != id)) 
                {
                    // tmpItems grows by one slot per kept item. If no item is kept it stays null,
                    // and Item5 becomes null.
                    Array.Resize<EDMDItem>(ref tmpItems, i + 1);
                    tmpItems[i] = itm;
                    i++;
                }
                else
                {
                    // The item's Shape id goes to DeleteShape, which accepts either an assembly
                    // component id or a shape element id.
                    if (deleteShape)
                    {
                        this.DeleteShape(itm.Shape);
                    }
                    // Definition ids are only collected here. They are deleted after Item5 has
                    // been replaced, once itemCount covers every item.
                    if (deleteItemInstance && itm.ItemInstance!=null)
                    {
                        Array.Resize<String>(ref instances, j + 1);
                        instances[j] = itm.ItemInstance.Item;
                        j++;
                    }
                }
            }

            this.Item5 = tmpItems;
            // Delete instances
             if (instances != null)
            {
                foreach (String inst in instances)
                {
                    // A count of 1 means the deleted item was the only one naming this definition,
                    // so the definition is deleted by id in a recursive call with the same flags.
                    // If two instances name one definition, its count is 2 and it stays, even when
                    // both instances were deleted in this call.
                    if ((int)itemCount[inst]==1)
                    {
                        DeleteItem(inst, "", deleteShape, deleteItemInstance);
                    }
                }
            }
        }

        //-------------------------------------------------------
        // DeleteCurveSet
        //-------------------------------------------------------
        public void DeleteCurveSet(EDMDShapeElement shape)
        {
            if (this.CurveSet2d5 == null)
            {
                return;
            }

            // GetDefiningShape resolves the shape's curve set. Entries are compared by reference,
            // so only that object is removed.
            EDMDCurveSet2d cs = GetDefiningShape(shape);
            EDMDCurveSet2d[] css = null;
            int i = 0;

            // css starts at the full length and loses one slot per match, so the write index i
            // never reaches the end. Example: three curve sets with the middle one matching; the
            // first is written at 0, the array shrinks to 2, and the third is written at 1.
            Array.Resize<EDMDCurveSet2d>(ref css, this.CurveSet2d5.Length);
            // Store the CSs now
            foreach (EDMDCurveSet2d c in this.CurveSet2d5)
            {
                if (c != cs)
                {
                    css[i] = c;
                    i++;
                }
                else
                {
                    Array.Resize<EDMDCurveSet2d>(ref css, css.Length - 1);
                    // The matched curve set's arcs, circles, polylines and their points are
                    // removed before CurveSet2d5 is replaced.
                    this.DeleteGeometry(c);
                }
            }
            this.CurveSet2d5 = css;
        }

        //-------------------------------------------------------
        // DeleteGeometry
        //-------------------------------------------------------
        public void DeleteGeometry(EDMDCurveSet2d cs)
        {

            EDMDCompositeCurve[] ccs = null;
            if (cs != null)
            {
                // All three references of each composite curve are checked independently, whereas
                // the copy handles only the first one set. The curve set itself stays in
                // CurveSet2d5; DeleteCurveSet removes it.
                ccs = GetCompositeCurves(cs);
                if (ccs != null)
                {
                    foreach (EDMDCompositeCurve cc in ccs)
                    {
                        if (cc.angleObj != null)
                        {
                            DeleteAngle(cc.angleObj);
                        }
                        if (cc.circleCentreObj != null)
                        {
                            DeleteCircle(cc.circleCentreObj);
                        }
                        if (cc.polyLineObj != null)
                        {
                            DeletePolyline(cc.polyLineObj);
                        }
                    }
                }
            }

        }

        //-------------------------------------------------------
        // DeletePolyLine
        //-------------------------------------------------------
        public void DeletePolyline(EDMDPolyLine pl)
        {
            EDMDPolyLine[] pls = null;
            int i = 0;

            if (this.PolyLine5 != null)
            {
                // The filtering runs whenever there is at least one entry. Only the matching
                // polyline is dropped from the list.
                if (this.PolyLine5.Length > 0)
                {
                    // pls is sized to the full array and shrunk by one for each match, using the
                    // same slot scheme as DeleteCurveSet.
                    Array.Resize<EDMDPolyLine>(ref pls, this.PolyLine5.Length);
                    foreach (EDMDPolyLine p in this.PolyLine5) 
                    {
                        if (p != pl)
                        {
                            pls[i] = p;
                            i++;
                        }
                        else
                        {
                            Array.Resize<EDMDPolyLine>(ref pls, pls.Length - 1);
                            // The removed polyline's point ids are passed to DeletePoint, which
                            // drops them from CartesianPoint5.
                            if (p.Point != null)
                            {
                                foreach (string pnt in p.Point)
                                {
                                    this.DeletePoint(pnt);
                                }
                            }
                        }
                    }
                }
            }
            // PolyLine5 is assigned even when it was null or empty, in which case it becomes null.
            PolyLine5 = pls;
        }

        //-------------------------------------------------------
        // DeleteAssyComponent
        //-------------------------------------------------------
        public void DeleteAssyComponent(EDMDShapeElement shape)
        {


            EDMDAssemblyComponent[] acs = null;
            int i = 0;

            // A null shape leaves AssemblyComponent5 untouched.
            if (shape != null)
            {
                if (this.AssemblyComponent5 != null)
                {
                    // Entries are matched by their ShapeElement id, so every assembly component
                    // using the shape is removed. Entries using another shape are kept.
                    if (this.AssemblyComponent5.Length > 0)
                    {
                        Array.Resize<EDMDAssemblyComponent>(ref acs, this.AssemblyComponent5.Length);
                        foreach (EDMDAssemblyComponent ac in this.AssemblyComponent5)
                        {
                            if (ac.ShapeElement != shape.id)
                            {
                                acs[i] = ac;
                                i++;
                            }
                            else
                            {
                                Array.Resize<EDMDAssemblyComponent>(ref acs, acs.Length - 1);
                            }
                        }
                    }
                    // An empty AssemblyComponent5 is replaced by null here, because acs was never
                    // sized.
                    this.AssemblyComponent5 = acs;
                }
            }
        }

        //-------------------------------------------------------
        // DeletePoint
        //-------------------------------------------------------
        public void DeletePoint(string pointId)
        {
            EDMDCartesianPoint[] pnts = null;
            int i = 0;

            // A null pointId changes nothing. Matching is by id string, so every point carrying
            // pointId is removed, and an empty CartesianPoint5 becomes null.
            if (pointId != null)
            {
                if (this.CartesianPoint5 != null)
                {
                    if (this.CartesianPoint5.Length > 0)
                    {
                        Array.Resize<EDMDCartesianPoint>(ref pnts, this.CartesianPoint5.Length);
                        foreach (EDMDCartesianPoint pnt in this.CartesianPoint5)
                        {
                            if (pnt.id != pointId)
                            {
                                pnts[i] = pnt;
                                i++;
                            }
                            else
                            {
                                Array.Resize<EDMDCartesianPoint>(ref pnts, pnts.Length - 1);
                            }
                        }
                    }
                    this.CartesianPoint5 = pnts;
                }
            }
        }

        //-------------------------------------------------------
        // DeleteAngle
        //-------------------------------------------------------
        public void DeleteAngle(EDMDAngleProperty angle)
        {
            EDMDAngleProperty[] angles = null;
            int i = 0;

            if (this.Arc != null)
            {
                if (this.Arc.Length > 0)
                {
                    Array.Resize<EDMDAngleProperty>(ref angles, this.Arc.Length);
                    foreach (EDMDAngleProperty a in this.Arc)
                    {
                        // Arcs are matched by reference. The removed arc's start and end point ids
                        // go to DeletePoint, which ignores a null id.
                        if (a != angle)
                        {
                            angles[i] = a;
                            i++;
                        }
                        else
                        {
                            Array.Resize<EDMDAngleProperty>(ref angles, angles.Length - 1);
                            this.DeletePoint(a.StartPoint);
                            this.DeletePoint(a.EndPoint);

                        }
                    }
                }
            }
            // Arc is assigned even when it was empty, in which case it becomes null.
            this.Arc = angles;

        }
        //-------------------------------------------------------
        // DeleteCircle
        //-------------------------------------------------------
        public void DeleteCircle(EDMDCircleCenter circle)
        {
            EDMDCircleCenter[] circs = null;
            int i = 0;

            if (this.CircleCentre5 != null)
            {
                if (this.CircleCentre5.Length > 0)
                {
                    Array.Resize<EDMDCircleCenter>(ref circs, this.CircleCentre5.Length);
                    foreach (EDMDCircleCenter c in this.CircleCentre5)
                    {
                        // Circles are matched by reference. For the match, the centre point is
                        // removed through Center, which belongs to the same object as the matched
                        // entry.
                        if (c != circle)
                        {
                            circs[i] = c;
                            i++;
                        }
                        else
                        {
                            Array.Resize<EDMDCircleCenter>(ref circs, circs.Length - 1);
                            this.DeletePoint(circle.Center);
                        }
                    }
                }
            }
            this.CircleCentre5 = circs;

        }
        //-------------------------------------------------------
        // DeleteShape
        //-------------------------------------------------------
        public void DeleteShape(string shapeId)
        {
            EDMDShapeElement shape = null;
            // shapeId may be an assembly component id or a shape element id. For an assembly
            // component, its ShapeElement names the shape to remove.
            EDMDAssemblyComponent assyComp = GetAssemblyComponentById(shapeId);
            EDMDShapeElement[] shapes = null;
            int i = 0;
            if (assyComp == null)
            {
                shape = GetShapeById(shapeId);
            }
            else
            {
                shape = GetShapeById(assyComp.ShapeElement);
            }
            // An id that resolves to no shape changes nothing.
            if (shape != null)
            {
                // The shape is removed from ShapeElement by reference. For the removed entry,
                // every assembly component naming its id is removed, along with its curve set and
                // that curve set's geometry.
                Array.Resize<EDMDShapeElement>(ref shapes, this.ShapeElement.Length);
                foreach (EDMDShapeElement s in this.ShapeElement)
                {
                    if (s != shape)
                    {
                        shapes[i] = s;
                        i++;
                    }
                    else
                    {
                        Array.Resize<EDMDShapeElement>(ref shapes, shapes.Length - 1);
                        this.DeleteAssyComponent(shape);
                        this.DeleteCurveSet(shape);
                    }
                }
                this.ShapeElement = shapes;
            }
        }
    }
}
