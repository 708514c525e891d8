/*
 * Turns the decoded EDMD data set into UDT components for the UDT file. ToUDTParts drives the
 * work. It first adds the functional item shapes as assembly components. Then, for each assembly
 * component that has an item, it builds a component with a height and an outline extrusion, copies
 * it for each newest-sequence instance of the item, and merges copies that share a key made from
 * the upper-cased part number and package. Each placed instance is matched against the previous
 * revisions and marked added, deleted, moved or unchanged. The curve helpers turn composite curves
 * into the line segments of an extrusion.
 */
using System;
using System.Xml.Serialization;
using System.Collections;
using cwUDTDEF;

namespace EDMD {
public partial class EDMDDataSetBody : EDMDBase {

	public class InstanceChanged {
        public bool IsAdded;
        public bool IsDeleted;
        public bool IsMoved;
    }

    /// <summary>
    /// Returns the points of the curve's polyline, or failing that of its arc, or failing that a
    /// one-element array holding the circle's centre point, and null when none of the three yields
    /// anything. curveName gets the polyline's name whenever a polyline exists, is replaced by the
    /// circle's name in the circle case, and is otherwise empty.
    /// </summary>
    private EDMDCartesianPoint[] GetPointsFromCurve(EDMDCompositeCurve cCurve, out string curveName){
        EDMDPolyLine polyLine = null;
        EDMDAngleProperty arc = null;
        EDMDCartesianPoint[] points = null;
        EDMDCircleCenter circle = null;
        curveName = "";
        polyLine = GetPolyLine(cCurve);
        arc = null;
        if (polyLine != null){
            curveName = polyLine.Name;
	   }
       points = GetPoints(polyLine);
        if (points == null){
            arc = GetArc(cCurve);
            points = GetPoints(arc);
        }
        if(points == null){
            circle = GetCircle(cCurve);
            if(circle != null){
                // Resizing the null array creates a new one-element array to hold the centre
                // point.
                Array.Resize(ref points, 1);
                points[0] = GetPointById(circle.Center, CartesianPoints());
                curveName = circle.Name;
            }
        }
        return points;
    }

    /// <summary>
    /// Makes the point run continue from the last line segment already in ext. Points are converted
    /// from mUnits to metric and compared with the segment's end to four decimals. If the first
    /// point meets the end, nothing changes, and if the last point meets it, the points array is
    /// reversed in place. Otherwise the last segment is flipped once and the test is repeated.
    /// Example: segment (0,0)-(5,0) with points from (9,9) to (0,0) fails both tests, the segment
    /// becomes (5,0)-(0,0), and the second pass reverses the points.
    /// </summary>
    private void CheckPoints(EDMDCartesianPoint[] points, clsExtrusion ext)
    {
        double x1 = 0;
        double x2 = 0;
        double y1 = 0;
        double y2 = 0;
        double xs = 0;
        double ys = 0;
        double xe = 0;
        double ye = 0;
        bool reversed = false;

        // A null ext, an extrusion without segments or a null points array leaves everything
        // untouched.
        if(ext != null && ext.nLineSegments > 0)
        {
            while(true)
            {
                xs = ext.LineSegments[ext.LineSegments.Length-1].x1;
                ys = ext.LineSegments[ext.LineSegments.Length-1].y1;
                x2 = ext.LineSegments[ext.LineSegments.Length-1].x2;
                y2 = ext.LineSegments[ext.LineSegments.Length-1].y2;
                if (points == null)
                    break;
                x1 = ConvertUnits(StringToDouble(points[0].X.Value), mUnits, UnitsEnum.Metric);
                y1 = ConvertUnits(StringToDouble(points[0].Y.Value), mUnits, UnitsEnum.Metric);
                xe = ConvertUnits(StringToDouble(points[points.Length - 1].X.Value), mUnits, UnitsEnum.Metric);
                ye = ConvertUnits(StringToDouble(points[points.Length - 1].Y.Value), mUnits, UnitsEnum.Metric);

                if (Math.Round(x1,4) == Math.Round(x2,4) && Math.Round(y1,4) == Math.Round(y2,4))
                    break;

                if (Math.Round(xe,4) == Math.Round(x2,4) && Math.Round(ye,4) == Math.Round(y2,4))
                {
                    Array.Reverse(points);
                    break;
                }
                // At most one flip is made: the second pass ends here whatever its outcome, so a
                // segment that matched neither way stays flipped.
                if (reversed == true)
                    break;

                reversed = true;
                ext.LineSegments[ext.LineSegments.Length-1].x2 = xs;
                ext.LineSegments[ext.LineSegments.Length-1].x1 = x2;
                ext.LineSegments[ext.LineSegments.Length-1].y2 = ys;
                ext.LineSegments[ext.LineSegments.Length-1].y1 = y2;
            }
        }
    }

    /// <summary>
    /// Fills ext with the segments of one composite curve. Polyline points, or else arc points, go
    /// through CheckPoints and then PointArrayToUDTLineSegments with the transform's offset. If
    /// there are neither, a circle converts itself with ToLineSegment. A non-zero transform
    /// rotation in degrees is applied last, about the extrusion's own centre, so a 90-degree
    /// rotation turns the finished outline in place.
    /// </summary>
    private void ShapeFromCompositeCurve(EDMDCompositeCurve cCurve, clsExtrusion ext, EDMDTransformation transform)
    {
        EDMDPolyLine polyLine = null;
        EDMDAngleProperty arc = null;
        EDMDCartesianPoint[] points = null;
        EDMDCircleCenter circle = null;
        double tx=0;
        double ty=0;
        double tAng=0;
        double cx = 0;
        double cy = 0;

        polyLine = GetPolyLine(cCurve);

        if(transform != null)
        {
            tx = transform.GetX();
            ty = transform.GetY();
            tAng = transform.GetRotation(AngularUnitsEnum.Degs);
        }

        arc = null;
        points = GetPoints(polyLine);

        if(points == null)
        {
            arc = GetArc(cCurve);
            points = GetPoints(arc);
        }

        if(points != null)
        {
            // A named polyline also renames the component that owns the extrusion, when ext links
            // up to one.
            if (polyLine != null && !string.IsNullOrEmpty(polyLine.Name) && ext.parentGeometry != null && ext.parentGeometry.parentComponent != null)
            {
                ext.parentGeometry.parentComponent.Name = polyLine.Name;
            }
            // CheckPoints runs before conversion so the new run starts where the previous segment
            // ends.
            CheckPoints(points, ext);
            // convert the points to linesegments
            PointArrayToUDTLineSegments(points, ext, arc, tx, ty);
        }
        else
        {
            circle = GetCircle(cCurve);
            if (circle != null)
                circle.ToLineSegment(ext, CartesianPoints(), tx, ty, mUnits);
        }

        if(tAng != 0)
        {
            ext.GetCentre(ref cx, ref cy);
            ext.Rotate(tAng, cx, cy);
        }
    }

    private EDMDCompositeCurve[] ShapeToCompositeCurves(clsExtrusion ext)
    {
        EDMDCompositeCurve[] composites = null;
        EDMDPolyLine polyLine = null;
        EDMDAngleProperty arc = null;
        EDMDCartesianPoint[] points = null;
        EDMDCircleCenter circle = null;

        foreach(EDMDCompositeCurve composite in composites)
        {
            arc = null;
            polyLine = GetPolyLine(composite);
            points = GetPoints(polyLine);
            if(points == null)
            {
                arc = GetArc(composite);
                points = GetPoints(arc);
            }

            if(points != null)
            {
                // convert the points to linesegments
                PointArrayToUDTLineSegments(points, ext, arc, 0, 0);
            }
            else
            {
                circle = GetCircle(composite);
                if (circle != null)
                    circle.ToLineSegment(ext, CartesianPoints(), 0, 0, mUnits);
            }
        }

        return composites;
    }

    /// <summary>
    /// Linear search of the component's instances by ID. The first match wins, and a null
    /// component, a null instance list or no match gives null.
    /// </summary>
    private clsInstance FindInstance(string instId, clsComponent comp)
    {
        if (comp == null)
            return null;
        if(comp.Instances == null)
            return null;
        foreach(clsInstance inst in comp.Instances)
        {
            if(inst.ID == instId)
                return inst;
        }
        return null;
    }

    /// <summary>
    /// Same search over a base component's instances.
    /// </summary>
    private clsInstance FindInstance(string instId, clsBaseComponent geo)
    {
        if (geo == null)
            return null;
        if (geo.Instances == null)
            return null;
        foreach (clsInstance inst in geo.Instances)
        {
            if (inst.ID == instId)
                return inst;
        }
        return null;
    }

    /// <summary>
    /// GetLatestItems
    /// </summary>
    private EDMDItem[] GetLatestItems(bool baseLine, EDMDItem[] items)
    {
        // For a baseline the input array is returned as it is. Otherwise only items that have an
        // identifier with a non-zero Sequence are gathered, and the result stays null when none
        // qualify.
        EDMDItem[] latest = null;
        Hashtable itemTab = null;
        if (items == null)
            return null;
        if (baseLine == true)
            return items;
        itemTab = new Hashtable(items.Length);
        foreach (EDMDItem item in items)
        {
            if (item.Identifier == null || item.Identifier.Sequence == 0)
                continue;
            Common.AddItem(ref latest, item);
        }
        return latest;
    }

    /// <summary>
    /// Keeps one instance per InstanceName.ObjectName: the one whose parent item has the highest
    /// Identifier.Sequence, with the first one seen kept on equal sequences. Instances with a null
    /// object name are dropped. Example: two "C1" instances with parent sequences 1 and 3 leave
    /// only the sequence-3 one. The result follows Hashtable key order rather than input order, and
    /// null input gives null.
    /// </summary>
    private EDMDItemInstance[] GetLatestInstances(EDMDItemInstance[] instances)
    {
        EDMDItemInstance inst = null;
        EDMDItem item = null;
        EDMDItem latestItem = null;
        EDMDItemInstance[] latestInsts = null;
        Hashtable instTab = null;

        if (instances == null)
            return null;

        instTab = new Hashtable(instances.Length);
        foreach (EDMDItemInstance instance in instances)
        {
            if (instance.InstanceName.ObjectName != null && instTab.ContainsKey(instance.InstanceName.ObjectName) == true)
            {
                inst = (EDMDItemInstance)instTab[instance.InstanceName.ObjectName];
                latestItem = inst.GetParent();
                item = instance.GetParent();
                if (item != null && item.Identifier != null && latestItem.Identifier != null
                    && item.Identifier.Sequence > latestItem.Identifier.Sequence) {
                    // When the newer instance's item has no Accept, it takes the one from the item
                    // it replaces, so an earlier accept or reject decision survives.
                    if (inst.GetParent() != null && instance.GetParent() != null && inst.GetParent().Accept != null && instance.GetParent().Accept == null) {
                        instance.GetParent().Accept = inst.GetParent().Accept;
                    }
                    instTab[instance.InstanceName.ObjectName] = instance;
                }
            }
            else if (instance.InstanceName.ObjectName != null)
                instTab.Add(instance.InstanceName.ObjectName, instance);
        }

        foreach (string key in instTab.Keys)
        {
            Common.AddItem<EDMDItemInstance>(ref latestInsts, (EDMDItemInstance)instTab[key]);
        }

        return latestInsts;
    }

    /// <summary>
    /// Makes each item the parent of its own ItemInstance. The instance code in GetLatestInstances
    /// and ToUDTParts reaches the item through GetParent.
    /// </summary>
    private void SetItemInstanceParents() {
        EDMDItem[] items = Items();

        if (items == null)
            return;

        foreach (EDMDItem item in items) {
            if (item.ItemInstance != null) {
                item.ItemInstance.SetParent(item);
            }
        }
    }

    /// <summary>
    /// Appends one assembly component to AssemblyComponent5 for each functional item shape in the
    /// two FunctionalItemShape arrays. Every call appends again, which is why ToUDTParts calls it
    /// once, at its start.
    /// </summary>
    private void AddMechanicalComponentsToAssembly() {
        if (FunctionalItemShape5 != null) {
            foreach (EDMDFunctionalItemShape fis in FunctionalItemShape5) {
                Common.AddItem(ref AssemblyComponent5, new EDMDAssemblyComponent(fis));
            }
        }

        if (FunctionalItemShape9 != null) {
            foreach (EDMDFunctionalItemShape fis in FunctionalItemShape9) {
                Common.AddItem(ref AssemblyComponent5, new EDMDAssemblyComponent(fis));
            }
        }
    }

    /// <summary>
	/// Create UDT components from the decoded EDMD file.
	/// </summary>
	/// <param name="boardInfo">The parsed design name and version</param>
	/// <param name="units">The units being used in the EDMD file</param>
	/// <param name="angUnits">The angular units being used in the EMDM file</param>
	/// <param name="prevRevs">The previous revision (if any) that we want to look in for changed instances</param>
	/// <returns>The set of UDT components to write out to the UDT file.</returns>
	private cwUDTDEF.clsComponent[] ToUDTParts(EDMDMain.EDMDBoardInfo boardInfo, UnitsEnum units, AngularUnitsEnum angUnits, 
        clsECADRevisions prevRevs, ref clsImportError[] importErrs, bool isAltiumFile, bool isMentorFile)
    {
        // The per-instance values below are reassigned for each instance. compTab maps the merge
        // key to the component that collects that key's instances.
        string xAscii = "";
        double xpos = 0;
        double ypos = 0;
        double angle = 0;
        string refDes = "";
        string partNumber = "";
        string packageName = "";
        string defaultPN = "";
        string defaultPkgName = "";
        string side = "";
        double zpos = 0;
        double height = 0;
        string instkey = "";
        clsBaseGeometry geo = null;
        clsInstance foundinst = null;
        EDMDCompositeCurve[] composites = null;
        EDMDItem item = null;
        EDMDItemInstance[] iteminsts = null;
        EDMDCurveSet2d curve = null;
        clsComponent comp = null;
        clsExtrusion ext = null;
        Hashtable compTab = new Hashtable();
        clsComponent[] comps = null;

        AddMechanicalComponentsToAssembly();
        if (AssemblyComponents() != null)
        {
            foreach (EDMDAssemblyComponent assemblyComp in AssemblyComponents())
            {
                item = GetItemByShapeId(assemblyComp.id, Items());
                // Assembly components without a matching item are skipped. An item without
                // instances is skipped too, further down, because its component is never stored.
                if (item != null)
                {
                    comp = new clsComponent();
                    // A type string that contains MechanicalComponent in any letter case marks the
                    // component as mechanical, which later forces ECAD ownership on its instances.
                    if (assemblyComp.AssemblyComponentType != null && -1 != assemblyComp.AssemblyComponentType.IndexOf("MechanicalComponent", StringComparison.InvariantCultureIgnoreCase)) {
                        comp.Type = clsBaseComponent.ComponentType.MechanicalComponent;
                    }
                    // The height comes from the item's HEIGHT property. When either file-format
                    // flag is set and that height is zero, the curve set that defines the
                    // assembly's shape element supplies upper bound minus lower bound instead:
                    // bounds 0.2 and 1.8 give 1.6. The result is then converted from mUnits to
                    // metric.
                    xAscii = GetPropertyValueByName("HEIGHT", item.UserProperty);
                    height = StringToDouble(xAscii);
                    if((isAltiumFile | isMentorFile) && height == 0)
                    {
                        foreach(EDMDShapeElement s in mShapes)
                        {
                            if(s.id == assemblyComp.ShapeElement)
                            {
                                foreach(EDMDCurveSet2d c in this.CurveSet2d5)
                                {
                                    if(c.id == s.DefiningShape)
                                    {
                                        double z1 = StringToDouble(c.LowerBound.Value);
                                        height = StringToDouble(c.UpperBound.Value) - z1;
                                        break;
                                    }
                                }
                                break;
                            }
                        }
                    }
                    comp.Height = ConvertUnits(height, mUnits, UnitsEnum.Metric);
                    comp.ID = assemblyComp.id;
                    // The outline comes from the composite curves of the shape element's defining
                    // curve set, and the item's PARTNUM and package name become the fallbacks for
                    // its instances.
                    curve = GetDefiningShape(GetShapeById(assemblyComp.ShapeElement));
                    composites = GetCompositeCurves(curve);
                    defaultPN = GetPropertyValueByName("PARTNUM", item.UserProperty);
                    if(item.PackageName != null)
                        defaultPkgName = item.PackageName.ObjectName;
                    if(composites != null)
                    {
                        // An existing first extrusion is reused rather than adding a second one,
                        // and its top is set to the component height.
                        if (comp.Shape.nExtrusions == 0)
                            ext = comp.Shape.AddExtrusion();
                        else
                            ext = comp.Shape.Extrusions[0];
                        ShapeFromCompositeCurves(composites, ext);
                        ext.zMax = comp.Height;
                    }
                    else
                    {
                        // Without curves the component carries no extrusion at all.
                        comp.Shape.nExtrusions = 0;
                        comp.Shape.Extrusions = null;
                    }
                    // These are the instances that name this item, reduced to the newest sequence
                    // per instance name.
                    iteminsts = GetItemInstancesByItemName(item.id, Items());
                    iteminsts = GetLatestInstances(iteminsts);
                    if (iteminsts != null)
                    {
                        // Each instance starts from a copy of the item's component, so a part
                        // number or package of its own never renames a component already stored.
                        clsComponent itemComp = comp;
                        foreach (EDMDItemInstance inst in iteminsts)
                        {
                            comp = (clsComponent)itemComp.CopyOf();
                            xpos = inst.GetX(mUnits, UnitsEnum.Metric);
                            ypos = inst.GetY(mUnits, UnitsEnum.Metric);
                            angle = inst.GetRotation(AngularUnitsEnum.Degs);
                            StringToInteger(GetPropertyValueByName("MIRROR", inst.UserProperty));
                            refDes = GetPropertyValueByName("REFDES", inst.UserProperty);
                            partNumber = GetPropertyValueByName("PARTNUM", inst.UserProperty);
                            packageName = GetPropertyValueByName("PKGNAME", inst.UserProperty);
                            side = inst.GetSide();
                            // MNTOFFSET supplies the mount offset that becomes the instance's
                            // Zpos.
                            zpos = StringToDouble(GetPropertyValueByName("MNTOFFSET", inst.UserProperty));
                            instkey = "";
                            // The reference designator falls back to the instance name and then to
                            // its Item. The first test catches only an empty string, and the
                            // second also catches null.
                            if (refDes == "")
                                refDes = inst.Name;
                            if (string.IsNullOrEmpty(refDes))
                                refDes = inst.Item;
                            // A missing part number or package takes the item's defaults, and a
                            // missing side means TOP.
                            if (partNumber == "")
                                partNumber = defaultPN;
                            if (packageName == "")
                                packageName = defaultPkgName;
                            if (side == "")
                                side = "TOP";
                            // The merge key is the upper-cased part number, then an underscore and
                            // the upper-cased package. Part "r-10k" with package "0603" gives
                            // "R-10K_0603" and names the component "0603". The package alone gives
                            // "_0603" and is copied into the part number. The part alone gives
                            // "R-10K" and names the component "r-10k". With neither, the key is
                            // empty and all such instances share one component.
                            if (partNumber != "")
                            {
                                comp.PartNumber = partNumber;
                                instkey = partNumber.ToUpper();
                                if (packageName == "")
                                    comp.Name = partNumber;
                            }
                            if (packageName != "")
                            {
                                comp.Name = packageName;
                                instkey = instkey + "_" + packageName.ToUpper();
                                if (partNumber == "")
                                {
                                    partNumber = packageName;
                                    comp.PartNumber = partNumber;
                                }
                            }
                            // An existing component with the same key absorbs this instance, so
                            // the copy made for it is dropped.
                            if (compTab.ContainsKey(instkey) == true)
                            {
                                // The stored component keeps its own shape, height and type unless
                                // a previous revision replaces the shape below, so different items
                                // that share a key end up under the first one's geometry.
                                comp = (clsComponent)compTab[instkey];
                            }
                            else
                            {
                                compTab.Add(instkey, comp);
                            }
                            clsInstance udtInst = comp.AddInstance();
                            udtInst.ID = inst.InstanceName.ObjectName;
                            // EDMDAssemblyID is the Identifier.Number of the item the instance
                            // belongs to.
                            udtInst.EDMDAssemblyID = GetItemByInstance(inst, Items()).Identifier.Number;
                            udtInst.Status = inst.GetStatus(Items(), ref hasRejections, mChanges);
                            // When change data is present, a response file records a response note
                            // and any other file records a change note.
                            if(mChanges != null) {
                                if (!IsResponse()) {
                                    udtInst.EDMDChangeNote = inst.GetChangeNote(Items(), mChanges, false);
                                }
                                else {
                                    udtInst.EDMDResponseNote = inst.GetChangeNote(Items(), mChanges, true);
                                }
                            }
                            // A match in the previous revisions supplies foundinst and, through
                            // geo, a shape that replaces the component's own.
                            foundinst = FindInstanceInPreviousRevision(boardInfo, comp.Type, udtInst, prevRevs, ref geo);
                            if(geo != null)
                            {
                                comp.Shape = geo;
                            }

                            // The checks run in this order. Without previous revisions nothing is
                            // marked changed. No previous match means added. Next comes the
                            // deleted check. A response keeps the previous instance's state, and
                            // any other match counts as moved.
                            if (prevRevs == null) {
                                udtInst.Changed = clsInstance.InstanceChanged.NoChange;
                            }
                            else if (foundinst == null) { 
                                udtInst.Changed = clsInstance.InstanceChanged.ADDED;
                            }
                            else if (IsInstanceDeleted(udtInst)) {
                                udtInst.Changed = clsInstance.InstanceChanged.Deleted;
                            }
                            else if (IsResponse()) {
                                udtInst.Changed = foundinst.Changed;
                            }
                            else {
                                udtInst.Changed = clsInstance.InstanceChanged.MOVED;
                            }

                            // dLocation stores the previous value minus the current one: a
                            // previous X of 10 and a current X of 12 give -2, and rotations of 90
                            // and 0 give 90.
                            if (udtInst.Changed == clsInstance.InstanceChanged.MOVED) {
                                udtInst.dLocation.Xpos = foundinst.Xpos - ConvertUnits(xpos, units, UnitsEnum.Metric);
                                udtInst.dLocation.Ypos = foundinst.Ypos - ConvertUnits(ypos, units, UnitsEnum.Metric);
                                udtInst.dLocation.Rotation = foundinst.Rotation - ConvertAngularUnits(angle, angUnits, AngularUnitsEnum.Degs);
                            }

                            udtInst.Xpos = ConvertUnits(xpos, units, UnitsEnum.Metric);
                            udtInst.Ypos = ConvertUnits(ypos, units, UnitsEnum.Metric);
                            udtInst.Rotation = ConvertAngularUnits(angle, angUnits, AngularUnitsEnum.Degs);
                            udtInst.RefDes = refDes;
                            // OnTop is true only for the exact string TOP, which is also what an
                            // empty side defaults to.
                            udtInst.OnTop = (side == "TOP");
                            udtInst.Placement = clsInstance.InstancePlacement.Unknown;
                            // The owner follows the item's system scope, except that mechanical
                            // components are switched to ECAD at the end.
                            udtInst.Owner = GetUDTOwner(item.Identifier.SystemScope);
                            udtInst.Zpos = zpos;
                            udtInst.PartNumber = partNumber;
                            // The stratum named by the instance supplies the layer number, and an
                            // unknown name leaves the layer as it was.
                            EDMDStratum stratum = GetStratumFromName(inst.GetStratumName());
                            if (stratum != null)
                                udtInst.Location.layer = stratum.GetLayerNo();
                            if (mChanges != null) {
                                revStatus = inst.GetParent().GetRevisionStatus(Items());
                            }
                            if(clsBaseComponent.ComponentType.MechanicalComponent == comp.Type)
                            {
                                udtInst.Owner = clsInstance.InstanceOwner.ECAD;
                            }
                        }
                    }
                }
            }
        }
        // One component per distinct key is returned, in Hashtable order. With no placed instances
        // the result is null.
        if (compTab.Count > 0)
        {
            Array.Resize(ref comps, compTab.Count);
            compTab.Values.CopyTo(comps, 0);
        }
        return comps;
    }
}
}
