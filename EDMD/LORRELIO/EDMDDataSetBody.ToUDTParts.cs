/*
 * Turns the data set's assembly components into cwUDTDEF clsComponent objects. ToUDTParts resolves
 * each assembly component's item, height and outline, and for items with a package name adds one
 * clsInstance per latest item instance. The shape helpers turn the polylines, arcs or circles of
 * composite curves into line segments on a clsExtrusion. GetLatestInstances narrows instances to
 * the highest-sequence one per object name before any placement data is read. Components are
 * merged in a Hashtable keyed by part number and package, and mechanical components get reference
 * designators looked up or numbered against the latest previous revision.
 */
namespace LORRELIO
{
    using System;
    using System.Xml.Serialization;
    using System.Collections;
    using cwUDTDEF;

    public partial class EDMDDataSetBody : EDMDBase
    {
        /// <summary>
        /// Compares the end point (x2, y2) of ext's last line segment against two test points, both
        /// rounded to 4 decimals. A match on the first leaves everything as is, and a match on the
        /// second reverses points in place. With no match, the segment's endpoints are swapped and
        /// the test is repeated once; the swap stays even if the retry matches nothing. Example:
        /// segment (0,0)-(10,0), first test (0,0), second (5,5): the end (10,0) matches neither,
        /// the swap gives (10,0)-(0,0), and the new end (0,0) matches the first test, so points
        /// keep their order.
        /// </summary>
        private void MatchPointsAndReverseLineSegments(EDMDCartesianPoint[] points, clsExtrusion ext, double xTest, double yTest, double xTest2, double yTest2)
        {
            // A null points array returns before ext is touched, so no segment is swapped.
            if (points == null)
            {
                return;
            }
            double x1 = 0;
            double y1 = 0;
            double x2 = 0;
            double y2 = 0;
            bool swapped = false;
            // Only the last segment is read, and its index comes from LineSegments.Length rather
            // than nLineSegments.
            if (ext != null && ext.nLineSegments > 0)
            {
                while (true)
                {
                    x1 = ext.LineSegments[ext.LineSegments.Length - 1].x1;
                    y1 = ext.LineSegments[ext.LineSegments.Length - 1].y1;
                    x2 = ext.LineSegments[ext.LineSegments.Length - 1].x2;
                    y2 = ext.LineSegments[ext.LineSegments.Length - 1].y2;
                    // Rounding both sides to 4 decimals makes 1.00004 and 1.0 count as the same
                    // coordinate, while 1.0001 and 1.0 differ.
                    if (Math.Round(xTest, 4) == Math.Round(x2, 4) && Math.Round(yTest, 4) == Math.Round(y2, 4))
                    {
                        break;
                    }
                    if (Math.Round(xTest2, 4) == Math.Round(x2, 4) && Math.Round(yTest2, 4) == Math.Round(y2, 4))
                    {
                        Array.Reverse(points);
                        break;
                    }
                    // The swapped flag limits the loop to two passes: the original orientation and
                    // the reversed one.
                    if (swapped)
                    {
                        break;
                    }
                    else
                    {
                        swapped = true;
                        // Exchanges the segment's start and end in place, so the next pass tests
                        // the former start point as the end.
                        ext.LineSegments[ext.LineSegments.Length - 1].x2 = x1;
                        ext.LineSegments[ext.LineSegments.Length - 1].x1 = x2;
                        ext.LineSegments[ext.LineSegments.Length - 1].y2 = y1;
                        ext.LineSegments[ext.LineSegments.Length - 1].y1 = y2;
                    }
                }
            }
        }

        /// <summary>
        /// Appends one composite curve's outline to ext. The points come from the curve's polyline,
        /// else from its arc, else the curve is drawn as a circle, each offset by the transform's X
        /// and Y. A non-zero transform rotation in degrees turns ext about the centre GetCentre
        /// reports after the new segments are added, so segments already in ext rotate with them.
        /// </summary>
        private void ShapeFromCompositeCurve(EDMDCompositeCurve cCurve, clsExtrusion ext, EDMDTransformation transform)
        {
            EDMDAngleProperty arc = null;
            EDMDCartesianPoint[] points = null;
            EDMDCircleCenter circle = null;
            EDMDPolyLine polyline = GetPolyLine(cCurve);
            double x = 0;
            double y = 0;
            
            double rot = 0;
            double centreX = 0;
            double centreY = 0;

            // Without a transform, the offset is (0,0) and the rotation 0, leaving the outline
            // where the curve defines it.
            if (transform != null)
            {
                x = transform.GetX();
                y = transform.GetY();
                rot = transform.GetRotation(EDMDBase.AngularUnitsEnum.Degs);
            }
            arc = null;
            points = GetPoints(polyline);

            // With no polyline points, the curve is tried as an arc. arc stays null on the
            // polyline path and is passed along with the points either way.
            if (points == null)
            {
                arc = GetArc(cCurve);
                points = GetPoints(arc);
            }
            if (points != null)
            {
                // change the parent component's Name
                if (polyline != null && !string.IsNullOrEmpty(polyline.Name))
                {
                    // A named polyline renames the owning component, so after several calls the
                    // Name is that of the last named polyline processed.
                    if (ext.parentGeometry != null && ext.parentGeometry.parentComponent != null)
                    {
                        ext.parentGeometry.parentComponent.Name = polyline.Name;
                    }
                }

                // CheckPoints gets the points without the offset, while CheckPoints2 in the copper
                // variant receives it.
                CheckPoints(points, ext);
                PointArrayToUDTLineSegments(points, ext, arc, x, y);
            }
            else
            {
                // With neither polyline nor arc points, a circle is the last option; a curve with
                // none of the three adds nothing to ext.
                circle = GetCircle(cCurve);
                if (circle != null)
                {
                    circle.ToLineSegment(ext, CartesianPoints(), x, y, mUnits);
                }
            }

            // Rotation is skipped only at exactly 0 degrees, and it applies whichever of the three
            // curve kinds was converted.
            if (0 != rot)
            {
                ext.GetCentre(ref centreX, ref centreY);
                ext.Rotate(rot, centreX, centreY);
            }

        }

        /// <summary>
        /// Same conversion as ShapeFromCompositeCurve, without rotation, but able to take a slice
        /// of the point list so that successive calls can each take a consecutive part.
        /// cPointsLastIndex carries the start index between calls and moves to cPointsIndexLimit
        /// when a limit is given. With the default of -1, the whole array is used and the index is
        /// left alone.
        /// </summary>
        private void ShapeFromCompositeCurveforCopper(EDMDCompositeCurve cCurve, clsExtrusion ext, EDMDTransformation transform, ref int cPointsLastIndex, int cPointsIndexLimit = -1)
        {
            EDMDAngleProperty arc = null;
            EDMDCartesianPoint[] points = null;
            EDMDCircleCenter circle = null;

            EDMDPolyLine polyline = GetPolyLine(cCurve);
            double x = 0;
            double y = 0;

            if (transform != null)
            {
                x = transform.GetX();
                y = transform.GetY();
            }
            arc = null;
            points = GetPoints(polyline);

            if (points == null)
            {
                arc = GetArc(cCurve);
                points = GetPoints(arc);
            }
            if (points != null)
            {
                // change the parent component's Name
                if (polyline != null && !string.IsNullOrEmpty(polyline.Name))
                {
                    if (ext.parentGeometry != null && ext.parentGeometry.parentComponent != null)
                    {
                        ext.parentGeometry.parentComponent.Name = polyline.Name;
                    }
                }
                EDMDCartesianPoint[] fillPointsCCurve = null;
                // A limit below points.Length takes the indices from cPointsLastIndex through the
                // limit, inclusive; a limit equal to points.Length takes the rest. Example with 10
                // points: last 0 and limit 4 copies indices 0-4 (5 points) and sets last to 4; a
                // next call with limit 10 copies indices 4-9 (6 points), so adjacent slices share
                // their boundary point.
                if (cPointsIndexLimit != -1)
                {
                    int nPointsThisCCurve = (cPointsIndexLimit == points.Length) ? (cPointsIndexLimit - cPointsLastIndex) : (cPointsIndexLimit - cPointsLastIndex + 1);
                    fillPointsCCurve = new EDMDCartesianPoint[nPointsThisCCurve];
                    Array.Copy(points, cPointsLastIndex, fillPointsCCurve, 0, nPointsThisCCurve);
                }
                else
                {
                    fillPointsCCurve = points;
                }

                // The transform offset goes both to CheckPoints2 and to the segment conversion.
                CheckPoints2(fillPointsCCurve, ext, x, y);
                PointArrayToUDTLineSegments(fillPointsCCurve, ext, arc, x, y);
            }
            else
            {
                circle = GetCircle(cCurve);
                if (circle != null)
                {
                    circle.ToLineSegment(ext, CartesianPoints(), x, y, mUnits);
                }
            }
            // Runs on every path, including the circle branch, so the index advances to the limit
            // even when no slice was copied.
            cPointsLastIndex = (cPointsIndexLimit == -1) ? cPointsLastIndex : cPointsIndexLimit;

        }

        private EDMDCompositeCurve[] ShapeToCompositeCurves(clsExtrusion ext)
        {
            EDMDCompositeCurve[] ccurves = null;
            EDMDAngleProperty arc = null;
            EDMDCartesianPoint[] points = null;
            EDMDCircleCenter circle = null;

            foreach (EDMDCompositeCurve ccurve in ccurves)
            {
                arc = null;
                points = GetPoints(GetPolyLine(ccurve));
                if (points == null)
                {
                    arc = GetArc(ccurve);
                    points = GetPoints(arc);
                }
                if (points != null)
                {
                    PointArrayToUDTLineSegments(points, ext, arc, 0, 0);
                }
                else
                {
                    circle = GetCircle(ccurve);
                    if (circle != null)
                    {
                        circle.ToLineSegment(ext, CartesianPoints(), 0, 0, mUnits);
                    }
                }
            }

            return ccurves;
        }

        /// <summary>
        /// Linear search of comp's instances for the first whose ID equals instId under ordinal,
        /// case-sensitive string equality. A null comp, null Instances or no match all return null.
        /// </summary>
        private clsInstance FindInstance(string instId, clsComponent comp)
        {
            if (comp == null)
            {
                return null;
            }
            if (comp.Instances == null)
            {
                return null;
            }
            else
            {
                    foreach (clsInstance i in comp.Instances)
                    {
                        if (i.ID == instId)
                        {
                            return i;
                        }
                    }
                return null;
            }
        }

        /// <summary>
        /// Overload of the same search for a clsBaseComponent, with the same null handling.
        /// </summary>
        private clsInstance FindInstance(string instId, clsBaseComponent geo)
        {
            if (geo == null)
            {
                return null;
            }
            if (geo.Instances == null)
            {
                return null;
            }
            else
            {
                    foreach (clsInstance i in geo.Instances)
                    {
                        if (i.ID == instId)
                        {
                            return i;
                        }
                    }
                return null;
            }
        }

        /// <summary>
        /// With baseLine set, items come back unchanged. Otherwise the condition reduces to
        /// Sequence &gt;= 0, so only items with an Identifier and a non-negative sequence are
        /// collected through AddItem. If none qualify, the result stays null rather than becoming
        /// an empty array.
        /// </summary>
        private EDMDItem[] GetLatestItems(bool baseLine, EDMDItem[] items)
        {
            if (items == null)
            {
                return null;
            }
            if (baseLine)
            {
                return items;
            }
            EDMDItem[] edmdItems = null;
            new Hashtable(items.Length);

            foreach (EDMDItem item in items)
            {
                if (item.Identifier != null)
                {
                    if ((!baseLine || item.Identifier.Sequence != 0) && (!baseLine && (item.Identifier.Sequence >= 0)))
                    {
                        EDMD.Common.AddItem<EDMDItem>(ref edmdItems, item, "", false);
                    }
                }
            }
            return edmdItems;
        }

        /// <summary>
        /// Keeps one instance per InstanceName.ObjectName. The hashtable holds the current winner,
        /// and a later instance replaces it only when its parent item's Identifier.Sequence is
        /// strictly greater, so equal sequences keep the instance seen first. Example: two
        /// instances named U1 whose parents have sequences 1 and 3 leave the sequence-3 one.
        /// Instances with a null ObjectName are dropped. The result follows Hashtable key order,
        /// not input order, and is null when the input is null or no instance has an ObjectName.
        /// </summary>
        private EDMDItemInstance[] GetLatestInstances(EDMDItemInstance[] instances)
        {
            if (instances == null)
            {
                return null;
            }
            EDMDItemInstance itemInstance1 = null;
            EDMDItem itemParent1 = null;
            EDMDItem itemParent2 = null;
            EDMDItemInstance[] edmdInstances = null;
            Hashtable hashtable = new Hashtable(instances.Length);
            foreach (EDMDItemInstance i in instances)
            {
                if (i.InstanceName.ObjectName != null && hashtable.ContainsKey(i.InstanceName.ObjectName))
                {
                    itemInstance1 = (EDMDItemInstance)(hashtable[i.InstanceName.ObjectName]);
                    itemParent2 = itemInstance1.GetParent() as EDMDItem;
                    itemParent1 = i.GetParent() as EDMDItem;
                    if (itemParent1 != null && itemParent1.Identifier != null && itemParent2.Identifier != null && itemParent1.Identifier.Sequence > itemParent2.Identifier.Sequence)
                    {
                        // Before the newer instance replaces the stored one, the older parent's
                        // Accept is copied onto the newer parent if the newer has none.
                        if (itemInstance1.GetParent() != null && i.GetParent() != null && itemInstance1.GetParent().Accept != null && i.GetParent().Accept == null)
                        {
                            i.GetParent().Accept = itemInstance1.GetParent().Accept;
                        }
                        hashtable[i.InstanceName.ObjectName] = i;
                    }
                }
                else if (i.InstanceName.ObjectName != null)
                {
                    hashtable.Add(i.InstanceName.ObjectName, i);
                }
            }
            foreach (string key in hashtable.Keys)
            {
                EDMD.Common.AddItem<EDMDItemInstance>(ref edmdInstances, (EDMDItemInstance)hashtable[key], "", false);
            }
            return edmdInstances;
        }

        /// <summary>
        /// Points every item's ItemInstance back to that item through SetParent. GetLatestInstances
        /// and ToUDTParts read instance parents through GetParent to compare sequences and to fetch
        /// AssembleToName and revision status.
        /// </summary>
        private void SetItemInstanceParents()
        {
            EDMDItem[] items = this.Items();
            if (items == null)
            {
                return;
            }
            foreach (EDMDItem i in items)
            {
                if (i.ItemInstance != null)
                {
                    i.ItemInstance.SetParent(i);
                }
            }
        }
        
        /// <summary>
        /// Wraps every shape in FunctionalItemShape5 and FunctionalItemShape9 in a new
        /// EDMDAssemblyComponent and appends them all to AssemblyComponent5. ToUDTParts calls this
        /// before it reads AssemblyComponents().
        /// </summary>
        private void AddMechanicalComponentsToAssembly()
        {
            if (FunctionalItemShape5 != null)
            {
                foreach (EDMDFunctionalItemShape shape in FunctionalItemShape5)
                {
                    EDMD.Common.AddItem<EDMDAssemblyComponent>(ref this.AssemblyComponent5, new EDMDAssemblyComponent(shape), "", false);
                }
            }
            if (FunctionalItemShape9 != null)
            {
                foreach (EDMDFunctionalItemShape shape in FunctionalItemShape9)
                {
                    EDMD.Common.AddItem<EDMDAssemblyComponent>(ref this.AssemblyComponent5, new EDMDAssemblyComponent(shape), "", false);
                }
            }
        }

        /// <summary>
        /// For each assembly component whose item is found, builds a template clsComponent carrying
        /// height and outline. For items with a package name, it copies the template per latest
        /// instance, fills in placement, reference designator and change state, and files the
        /// component in ht under a part-number/package key. Heights and z bounds are converted from
        /// mUnits, while instance positions and rotation are converted from the units and angUnits
        /// arguments.
        /// </summary>
        private clsComponent[] ToUDTParts(EDMDMain.EDMDBoardInfo boardInfo, EDMDBase.UnitsEnum units, EDMDBase.AngularUnitsEnum angUnits, clsECADRevisions prevRevs, ref clsImportError[] importErrs, bool isAltiumFile, bool isMentorFile, bool isChangeFile, string msgType = "")
        {
            // This function reads the components of AssemblyComponent in the EDMDataSetBody and outputs a cwUDTDEF.clsComponent[]
            // AssemblyComponent = Component type in IDX.
            // variable info
            string str = "";
            double num1 = 0.0;
            double num2 = 0.0;
            double num3 = 0.0;
            string str2 = "";
            string assembleToName = "";
            string pn = "";
            string pkg = "";
            string itemPkg = "";
            string side = "";
            double height = 0.0;
            double num4 = 0.0;
            string partNum_UpperName = "";
            // new bool for working out if the component is a mechanical component
            bool isMechanical = false;
            // UDT objects
            clsBaseGeometry udtShape = null;
            clsInstance udtInstance = null;
            EDMDCompositeCurve[] ccurves = null;
            EDMDItem compItem;
            // IDX objects
            EDMDItemInstance[] compItemInstances;
            EDMDCurveSet2d shapes;

            double upper = 0.0, lower = 0.0;

            clsComponent comp = null;
            clsExtrusion path = null;
            // Maps the assemble-to key to the first clsComponent stored under it; its values
            // become the returned array.
            Hashtable ht = new Hashtable();
            clsComponent[] comps = null;

            AddMechanicalComponentsToAssembly();
            if (this.AssemblyComponents() != null)
            {
                foreach (EDMDAssemblyComponent assyCompItem in this.AssemblyComponents())
                {
                    // Per-component state is reset here. lower and upper must start at 0 because
                    // the z-range code below treats 0 and 0 as not yet read.
                    isMechanical = false;
                    lower = 0.0;
                    upper = 0.0;
                    compItem = base.GetItemByShapeId(assyCompItem.id, Items());
                    if (compItem != null)
                    {
                        comp = new clsComponent();
                        // A HEIGHT property on the item takes precedence; a value that converts to
                        // 0 falls back to the curve set bounds below. The two fallbacks are
                        // exclusive: with UseNewIDX3Project on, the Altium/Mentor branch is not
                        // reached even for those files.
                        str = base.GetPropertyValueByName("HEIGHT", compItem.UserProperty);
                        height = base.StringToDouble(str);

                        //Added to get height from documents data set 
                        if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project && 0.0 == height)
                        {
                            // Only the new-project branch checks mShapes for null and also sets
                            // comp.Height at once. Example: bounds 0.2 and 1.8 give a height of
                            // 1.6 in mUnits before the conversion to metric.
                            if (mShapes != null)
                            {
                                foreach (EDMDShapeElement shape in mShapes)
                                {
                                    if (shape.id == assyCompItem.ShapeElement)  // Shape element needed to get the items shape
                                    {
                                        foreach (EDMDCurveSet2d curveSetItem in CurveSet2d5)
                                        {
                                            if (curveSetItem.id == shape.DefiningShape) // the shape element contains a reference to defining shape which corresponds to the CurveSet2d element id
                                            {
                                                lower = base.StringToDouble(curveSetItem.LowerBound.Value);
                                                upper = base.StringToDouble(curveSetItem.UpperBound.Value);
                                                height = upper - lower;
                                                comp.Height = EDMDBase.ConvertUnits(height, this.mUnits, EDMDBase.UnitsEnum.Metric);
                                                break;
                                            }
                                        }
                                        break;
                                    }
                                }
                            }
                        }
                        else if ((isAltiumFile | isMentorFile) && 0.0 == height)
                        {
                            foreach (EDMDShapeElement shape in mShapes)
                            {
                                if (shape.id == assyCompItem.ShapeElement)  // Shape element needed to get the items shape
                                {
                                    foreach (EDMDCurveSet2d5 curveSetItem in CurveSet2d5)
                                    {
                                        if (curveSetItem.id == shape.DefiningShape) // the shape element contains a reference to defining shape which corresponds to the CurveSet2d element id
                                        {

                                            lower = base.StringToDouble(curveSetItem.LowerBound.Value);
                                            upper = base.StringToDouble(curveSetItem.UpperBound.Value);
                                            height = upper - lower;
                                            break;
                                        }
                                    }
                                    break;
                                }
                            }
                        }

                        // Without the new-project option, comp.Height is set here on every pass,
                        // possibly to 0. With the option, only the bounds branch above can have
                        // set it so far.
                        if (!cwOPTDEF.clsOptions.Instance.UseNewIDX3Project)
                        {
                            comp.Height = EDMDBase.ConvertUnits(height, this.mUnits, EDMDBase.UnitsEnum.Metric);
                        }
                        comp.ID = assyCompItem.id;
                        shapes = this.GetDefiningShape(this.GetShapeById(assyCompItem.ShapeElement));
                        ccurves = this.GetCompositeCurves(shapes);
                        partNum_UpperName = base.GetPropertyValueByName("PARTNUM", compItem.UserProperty);

                        // True when the new-project option is on and HEIGHT gave a non-zero value,
                        // since comp.Height is still 0 then. The bounds are read here so the z
                        // range below can use them.
                        if (0.0 == comp.Height && 0.0 != height)
                        {
                            comp.Height = EDMDBase.ConvertUnits(height, this.mUnits, EDMDBase.UnitsEnum.Metric);

                            if (shapes.LowerBound != null && shapes.UpperBound != null)
                            {
                                lower = base.StringToDouble(shapes.LowerBound.Value);
                                upper = base.StringToDouble(shapes.UpperBound.Value);
                            }
                        }
                        // Items without a PackageName get no extrusion and no instances, so they
                        // never reach ht.
                        if (compItem.PackageName != null)
                        {
                            itemPkg = compItem.PackageName.ObjectName;
                            if (ccurves != null)
                            {
                                // An existing first extrusion is reused, so the outline is written
                                // into Extrusions[0].
                                if (comp.Shape.nExtrusions == 0)
                                {
                                    path = comp.Shape.AddExtrusion();
                                }
                                else
                                {
                                    path = comp.Shape.Extrusions[0];
                                }
                                ShapeFromCompositeCurves(ccurves, path);

                                //Added for accessing from the new document data set 
                                if (cwOPTDEF.clsOptions.Instance.UseNewIDX3Project && clsExtrusion.enmExtrudeType.extrExtrudeStandard == path.ExtrudeType)
                                {
                                    if (0.0 == lower && 0.0 == upper)
                                    {
                                        lower = base.StringToDouble(shapes.LowerBound.Value);
                                        upper = base.StringToDouble(shapes.UpperBound.Value);
                                    }
                                    
                                    path.zMin = EDMDBase.ConvertUnits(lower, this.mUnits, EDMDBase.UnitsEnum.Metric);
                                    path.zMax = EDMDBase.ConvertUnits(upper, this.mUnits, EDMDBase.UnitsEnum.Metric);
                                }
                            }
                            else
                            {
                                // With no composite curves, the shape's extrusions are cleared
                                // entirely.
                                comp.Shape.nExtrusions = 0;
                                comp.Shape.Extrusions = null;
                            }
                            // get instance of this type of component that are in this board/assembly and are part of this intent state.
                            compItemInstances = this.GetItemInstancesByItemName(compItem.id, this.Items());
                            // whittle this list of instances down to just the ones that might possibly be in the assigned intent state, regardless of whether they are placed.
                            compItemInstances = this.GetLatestInstances(compItemInstances);
                            if (compItemInstances != null)
                            {
                                // The mechanical test runs once per item, and the MECHANICAL type
                                // is set on the template before any instance copy is made.
                                isMechanical = this.IsMechanicalComponent(ref compItem);
                                if (isMechanical) { comp.Type = clsBaseComponent.ComponentType.MECHANICAL; }
                                // Each instance starts from a copy of the item's component, so a
                                // part number or package of its own never renames a stored one.
                                clsComponent itemComp = comp;
                                foreach (EDMDItemInstance instListItem in compItemInstances)
                                {
                                    comp = (clsComponent)itemComp.CopyOf();
                                    num1 = instListItem.GetX(this.mUnits, EDMDBase.UnitsEnum.Metric);
                                    num2 = instListItem.GetY(this.mUnits, EDMDBase.UnitsEnum.Metric);
                                    num3 = instListItem.GetRotation(EDMDBase.AngularUnitsEnum.Degs);

                                    base.StringToInteger(base.GetPropertyValueByName("MIRROR", instListItem.UserProperty));
                                    // The reference designator falls back from the REFDES property
                                    // to the instance Name, then to its Item reference. The first
                                    // test catches an empty property value; the second catches a
                                    // null or empty Name.
                                    str2 = base.GetPropertyValueByName("REFDES", instListItem.UserProperty);
                                    if (str2 == "")
                                    {
                                        str2 = instListItem.Name;
                                    }
                                    if (string.IsNullOrEmpty(str2))
                                    {
                                        str2 = instListItem.Item;
                                    }
                                    // Instance-level PARTNUM and PKGNAME override the item's
                                    // values only when they are non-empty.
                                    pn = base.GetPropertyValueByName("PARTNUM", instListItem.UserProperty);
                                    if (pn == "")
                                    {
                                        pn = partNum_UpperName;
                                    }
                                    pkg = base.GetPropertyValueByName("PKGNAME", instListItem.UserProperty);
                                    if (pkg == "")
                                    {
                                        pkg = itemPkg;
                                    }
                                    // An empty side defaults to TOP, which sets OnTop further
                                    // down.
                                    side = instListItem.GetSide();
                                    if (side == "")
                                    {
                                        side = "TOP";
                                    }

                                    // height is reused for the mounting offset, which becomes the
                                    // instance's Zpos without unit conversion.
                                    height = base.StringToDouble(base.GetPropertyValueByName("MNTOFFSET", instListItem.UserProperty));

                                    // Key examples: pn abc12 with pkg SOIC8 gives ABC12_SOIC8 and
                                    // Name SOIC8. pn R0603-10K with pkg R0603 gives R0603-10K,
                                    // because the part number already contains the package. An
                                    // empty pn with pkg SOIC8 gives _SOIC8 and PartNumber SOIC8.
                                    // Both empty gives the empty key, which all such instances
                                    // share.
                                    assembleToName = "";
                                    if (pn != "")
                                    {
                                        comp.PartNumber = pn;
                                        assembleToName = pn.ToUpper();
                                        if (pkg == "")
                                        {
                                            comp.Name = pn;
                                        }
                                    }
                                    if (pkg != "")
                                    {
                                        comp.Name = pkg;
                                        if (!assembleToName.ToLower().Contains(pkg.ToLower()))
                                        {
                                            assembleToName = assembleToName + "_" + pkg.ToUpper();
                                        }
                                        if (pn == "")
                                        {
                                            pn = pkg;
                                            comp.PartNumber = pn;
                                        }
                                    }
                                    // Instances with the same key join the component stored first.
                                    // The copy made for this instance is then dropped, along with
                                    // its shape and height.
                                    if (ht.ContainsKey(assembleToName))
                                    {
                                        comp = (clsComponent)(ht[assembleToName]);
                                    }
                                    else
                                    {
                                        ht.Add(assembleToName, comp);
                                    }
                                    clsInstance item = comp.AddInstance();
                                    item.ID = instListItem.InstanceName.ObjectName;
                                    // EDMDAssemblyID is the Identifier Number of the item that
                                    // owns this instance.
                                    item.EDMDAssemblyID = this.GetItemByInstance(instListItem, this.Items()).Identifier.Number;
                                    item.RefDes = str2;
                                    // Mechanical instances replace the designator. A designator
                                    // from the previous revision for the same package and instance
                                    // ID is reused; otherwise a new PACKAGE_Mn one is numbered
                                    // starting from comp.nInstances.
                                    if (isMechanical)
                                    {
                                        if (null != prevRevs)
                                        {
                                            item.RefDes = this.GetMechanicalCompRefDes(prevRevs, itemPkg, instListItem.InstanceName.ObjectName);
                                            if (item.RefDes == "")
                                            {
                                                item.RefDes = this.GenerateMechanicalCompRefDes(ref compItem, prevRevs, comp.nInstances);
                                            }
                                        }
                                        else
                                        {
                                            item.RefDes = GenerateMechanicalCompRefDes(ref compItem, prevRevs, comp.nInstances);
                                        }
                                        item.isMechComp = isMechanical;
                                    }
                                    // GetStatus can set the hasRejections field through its ref
                                    // argument.
                                    item.Status = instListItem.GetStatus(Items(), ref hasRejections, mChanges, isChangeFile);
                                    if (this.mChanges != null)
                                    {
                                        if (!IsResponse())
                                        {
                                            item.EDMDChangeNote = instListItem.GetChangeNote(Items(), mChanges, false);
                                        }
                                        else
                                        {
                                            item.EDMDResponseNote = instListItem.GetChangeNote(Items(), mChanges, true);
                                        }
                                    }
                                    // The lookup can also return a shape from the previous
                                    // revision. When it does, that shape replaces comp.Shape, and
                                    // comp may by now be the component already stored in ht.
                                    udtInstance = this.FindInstanceInPreviousRevision(boardInfo, comp.Type, item, prevRevs, ref udtShape, msgType);
                                    if (udtShape != null)
                                    {
                                        comp.Shape = udtShape;
                                    }

                                    // No previous revisions gives NEW, and no match in them gives
                                    // ADDED. IsInstanceDeleted gives Deleted. Otherwise a
                                    // non-response gets Changed, and a response keeps the previous
                                    // instance's state. Changed is therefore reached only with a
                                    // non-null udtInstance, which the delta below depends on.
                                    if (null == prevRevs)
                                    {
                                        item.Changed = clsInstance.InstanceChanged.NEW;
                                    }
                                    else if (udtInstance == null)
                                    {
                                        item.Changed = clsInstance.InstanceChanged.ADDED;
                                    }
                                    else if (this.IsInstanceDeleted(item))
                                    {
                                        item.Changed = clsInstance.InstanceChanged.Deleted;
                                    }
                                    else if (IsResponse() == false)
                                    {
                                        item.Changed = clsInstance.InstanceChanged.Changed;
                                    }
                                    else
                                    {
                                        item.Changed = udtInstance.Changed;
                                    }

                                    if (udtInstance != null)
                                    {
                                        item.parentComponent.CADPath = udtInstance.parentComponent.CADPath;
                                    }
                                    if (item.Changed == clsInstance.InstanceChanged.Changed)
                                    {
                                        // The delta is previous minus new, in metric and degrees:
                                        // a previous Xpos of 10 and a new one of 12.5 give a
                                        // dLocation.Xpos of -2.5.
                                        item.dLocation.Xpos = udtInstance.Xpos - EDMDBase.ConvertUnits(num1, units, EDMDBase.UnitsEnum.Metric);
                                        item.dLocation.Ypos = udtInstance.Ypos - EDMDBase.ConvertUnits(num2, units, EDMDBase.UnitsEnum.Metric);
                                        item.dLocation.Rotation = udtInstance.Rotation - EDMDBase.ConvertAngularUnits(num3, angUnits, EDMDBase.AngularUnitsEnum.Degs);
                                    }

                                    item.Xpos = EDMDBase.ConvertUnits(num1, units, EDMDBase.UnitsEnum.Metric);
                                    item.Ypos = EDMDBase.ConvertUnits(num2, units, EDMDBase.UnitsEnum.Metric);
                                    item.Rotation = EDMDBase.ConvertAngularUnits(num3, angUnits, EDMDBase.AngularUnitsEnum.Degs);

                                    item.AssembleToName = instListItem.GetParent().AssembleToName;
                                    item.OnTop = (side == "TOP");
                                    // PLACED must be exactly the lowercase string true; any other
                                    // value, including True or a missing property, marks the
                                    // instance unplaced.
                                    if ("true" == base.GetPropertyValueByName("PLACED", instListItem.UserProperty))
                                    {
                                        item.filterStatus = clsInstance.enmFilterStatus.Placed;
                                        item.Placement = clsInstance.InstancePlacement.Placed;
                                    }
                                    else
                                    {
                                        item.filterStatus = clsInstance.enmFilterStatus.Unplaced;
                                        item.Placement = clsInstance.InstancePlacement.Unplaced;
                                    }

                                    item.Owner = this.GetUDTOwner(instListItem.InstanceName.SystemScope);
                                    item.Zpos = height;
                                    item.PartNumber = pn;
                                    // The layer is set only when the stratum name resolves;
                                    // otherwise Location.layer keeps its default.
                                    EDMDStratum stratumFromName = this.GetStratumFromName(instListItem.GetStratumName());
                                    if (stratumFromName != null)
                                    {
                                        item.Location.layer = stratumFromName.GetLayerNo();
                                    }
                                    if (this.mChanges != null)
                                    {
                                        if (!this.IsResponse())
                                        {
                                            item.EDMDChangeNote = instListItem.GetChangeNote(Items(), mChanges, false);
                                        }
                                        else
                                        {
                                            item.EDMDResponseNote = instListItem.GetChangeNote(Items(), mChanges, true);
                                        }
                                    }

                                    // revStatus is overwritten for every instance, so after the
                                    // loops it holds the status of the last instance processed.
                                    if (this.mChanges != null)
                                    {
                                        this.revStatus = instListItem.GetParent().GetRevisionStatus(Items());
                                    }
                                }
                            }
                        }
                    }
                }
            }
            // The array order follows Hashtable value enumeration. With no components, comps stays
            // null and a count of 0 is passed on.
            if (ht.Count > 0)
            {
                Array.Resize(ref comps, ht.Count);
                ht.Values.CopyTo(comps, 0);
            }

            // add deleted components found in previous revision but missing in current components
            AddDeletedComponentFromECADChangeFile(ref prevRevs, ref comps, ht.Count, msgType);

            return comps;
        }

        #region Mechanical components

        /// <summary>
        /// A '?' anywhere in the item's PARTNUM marks it mechanical at once. Otherwise the latest
        /// instances are scanned, and the decision rests on the first instance with an empty Name:
        /// it counts as mechanical unless one of its user properties has a key containing REFDES,
        /// in any case, with a non-empty value. If every instance has a Name, or there are none,
        /// the item is not mechanical. compItem is passed by ref but never reassigned.
        /// </summary>
        public bool IsMechanicalComponent(ref EDMDItem compItem)
        {
            if (GetPropertyValueByName("PARTNUM", compItem.UserProperty).Contains("?"))
            {
                return true;
            }
            EDMDItemInstance[] compItemInstances;

            compItemInstances = this.GetItemInstancesByItemName(compItem.id, Items());   // get instance of this type of component that are in this board/assembly and are part of this intent state.
            compItemInstances = this.GetLatestInstances(compItemInstances); // whittle this list of instances down to just the ones that might possibly be in the assigned intent state, regardless of whether they are placed.
            if (compItemInstances == null)
            {
                return false;
            }
            // Named instances are skipped, and the loop returns at the first unnamed one, so later
            // unnamed instances are never examined.
            foreach (EDMDItemInstance instListItem in compItemInstances)
            {
                if (string.IsNullOrEmpty(instListItem.Name))
                {
                    if (instListItem.UserProperty != null)
                    {
                        foreach (EDMDUserProperty prop in instListItem.UserProperty)
                        {
                            if ((prop.Key.ObjectName.ToUpper().Contains("REFDES")) && (!string.IsNullOrEmpty(prop.GetValue())))
                            {
                                return false;
                            }
                        }

                    }
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Builds a PACKAGE_Mn designator. With revisions, every component in the latest revision
        /// whose Name matches the package name, ignoring case, adds its instance count to
        /// instanceNum. n is then raised past any designator whose digits after the last underscore
        /// equal it. Example: instanceNum 1 and a matching component with P100_M2 and P100_M3 give
        /// 3; P100_M3 bumps it to 4, the rescan finds no 4, and the result is P100_M4.
        /// </summary>
        public string GenerateMechanicalCompRefDes(ref EDMDItem cItem, clsECADRevisions revisions = null, int instanceNum = -1)
        {
            // cItem is the EDMDItem of this function's caller
            if (null != revisions)
            {
                clsRevision rev = revisions.latest;
                if (null != rev)
                {
                    foreach (clsBoard edmdBoard in rev.objECAD.Boards)
                    {
                        object[] EnCompsRes;
                        object[] EnCompsResTemp = edmdBoard.Components;
                        EnCompsRes = EnCompsResTemp;
                        if (EnCompsRes != null && EnCompsRes.Length != 0)
                        {
                            foreach (clsComponent EnCompRes in EnCompsRes)
                            {
                                if (null != EnCompRes)
                                {
                                    if (EnCompRes.Name.Equals(cItem.PackageName.ObjectName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        clsInstance[] instances = EnCompRes.Instances;
                                        if (instances != null && instances.Length != 0)
                                        {
                                            // Counts accumulate across every matching component on
                                            // every board of the latest revision.
                                            instanceNum += instances.Length;

                                            for (int instanceIndex = 0; instanceIndex < instances.Length; instanceIndex++)
                                            {
                                                string RefDes = instances[instanceIndex].RefDes; // gets the refDes from the revision

                                                if (!string.IsNullOrEmpty(RefDes))
                                                {
                                                    int underscorePos = RefDes.LastIndexOf("_");	// and looks fors the refdesig (via underscoring – P100_M1, for example) with the greatest value for instanceNum

                                                    if (-1 != underscorePos)
                                                    {
                                                        string stringSubRefDes = RefDes.Substring(underscorePos);	// gets the text after the last _ (M1, for example);

                                                        if (!string.IsNullOrEmpty(stringSubRefDes))
                                                        {
                                                            // The pattern takes everything from the first digit
                                                            // to the end, so _M12 yields 12.
                                                            string stringNumbers = global::System.Text.RegularExpressions.Regex.Match(stringSubRefDes, "[0-9].*").Value;
                                                            if (!string.IsNullOrEmpty(stringNumbers))
                                                            {
                                                                int intNumSubRefDes = int.Parse(stringNumbers);	// takes the number from this after the couple of checks it isn't blank

                                                                if (instanceNum == intNumSubRefDes)	// then continues this pattern until the result is the first instanceNumber it finds that is bigger than what it last found or no instance refdesigs, or no instances were found in the first place. 
                                                                {
                                                                    instanceNum++;
                                                                    // Setting the index to -1 restarts the scan at 0
                                                                    // after the loop increment, so a raised number is
                                                                    // checked again against every designator, including
                                                                    // earlier ones.
                                                                    instanceIndex = -1;
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }

                                    }
                                }
                            }
                        }
                    }
                }
            }
            if (instanceNum <= 0) //assumes instanceNum=-1 for new part. if instanceNum==0, then this is the first time checking refdes for this item - no previous version in this board/assembly
            {
                instanceNum = 1;
            }
            /// Hardcoding M here because the might be more than one item on a board. Use instanceNumber to differentiate
            return cItem.PackageName.ObjectName + "_M" + Convert.ToString(instanceNum);
        }

        /// <summary>
        /// Looks up the designator an instance already had in the latest revision. Across all
        /// boards, it finds components named like the package and returns the RefDes of the first
        /// instance whose ID matches instObjName, both compared ignoring case. revisions is read
        /// without a null check, so ToUDTParts calls this only when prevRevs is set and treats an
        /// empty result as the cue to generate a designator.
        /// </summary>
        public string GetMechanicalCompRefDes(clsECADRevisions revisions, string cItemPkgName, string instObjName)
        {
            clsRevision rev = revisions.latest;
            // A revision set with no latest revision yields the empty string, as does a search
            // with no match.
            if (null == rev)
            {
                return "";
            }
            foreach (clsBoard edmdBoard in rev.objECAD.Boards)
            {
                object[] EnCompsRes;
                object[] EnCompsResTemp = edmdBoard.Components;
                EnCompsRes = EnCompsResTemp;
                if (EnCompsRes != null && EnCompsRes.Length != 0)
                {
                    foreach (clsComponent EnCompRes in EnCompsRes)
                    {
                        if (null != EnCompRes)
                        {
                            if (EnCompRes.Name.Equals(cItemPkgName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                clsInstance[] instances = EnCompRes.Instances;
                                if (instances != null && instances.Length != 0)
                                {
                                    foreach (clsInstance instance in instances)
                                    {
                                        if (instance.ID.Equals(instObjName, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            return instance.RefDes; // gets the refDes from the revision
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            return "";
        }

        #endregion

    }
}
