// Stand-in for the CAD host's main interop assembly: selection, feature and sketch building, configurations, views.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using SolidWorks.Interop.swconst;
using SolidWorks.Interop.SWRoutingLib;

namespace SolidWorks.Interop.sldworks
{
    internal class SelectedItem
    {
        public object Object;
        public int Type;
        public int Mark;
    }

    /// <summary>What is selected in a document, in selection order (indexes start at 1).</summary>
    public class SelectionMgr
    {
        private readonly ModelDoc2 doc;
        internal readonly List<SelectedItem> Items = new List<SelectedItem>();
        internal SelectionMgr(ModelDoc2 doc) { this.doc = doc; }

        internal bool Add(object item, bool append, swSelectType_e type, int mark = 0)
        {
            if (item == null) return false;
            if (!append) Items.Clear();
            if (Items.All(i => i.Object != item)) Items.Add(new SelectedItem { Object = item, Type = (int)type, Mark = mark });
            doc.RaiseNewSelection();
            return true;
        }

        internal void Clear() { Items.Clear(); }

        private SelectedItem At(int index, int mark = -1)
        {
            var list = mark < 0 ? Items : Items.Where(i => i.Mark == mark).ToList();
            return index >= 1 && index <= list.Count ? list[index - 1] : null;
        }

        public int GetSelectedObjectCount() { return Items.Count; }
        public int GetSelectedObjectCount2(int mark) { return mark < 0 ? Items.Count : Items.Count(i => i.Mark == mark); }
        public int GetSelectedObjectType2(int index) { return At(index)?.Type ?? 0; }
        public int GetSelectedObjectType3(int index, int mark) { return At(index, mark)?.Type ?? 0; }
        public object GetSelectedObject(int index) { return At(index)?.Object; }
        public object GetSelectedObject5(int index) { return At(index)?.Object; }
        public object GetSelectedObject6(int index, int mark) { return At(index, mark)?.Object; }
        public object GetSelectedObjectsComponent2(int index) { return ComponentOf(At(index)?.Object); }
        public object GetSelectedObjectsComponent3(int index, int mark) { return ComponentOf(At(index, mark)?.Object); }

        private object ComponentOf(object o)
        {
            if (o is Component2 c) return c;
            var asm = doc as AssemblyDoc;
            if (asm == null || o == null) return null;
            // An entity of an assembly belongs to the component whose model owns it.
            if (o is Entity e && e.Owner != null && e.Owner != doc)
                return asm.Components.FirstOrDefault(x => x.Model == e.Owner);
            return null;
        }
    }

    public class ModelDocExtension
    {
        private readonly ModelDoc2 doc;
        internal ModelDocExtension(ModelDoc2 doc) { this.doc = doc; }

        /// <summary>Selects by name (feature, component "name@assembly", sketch segment) or, with no name, the nearest edge at the point.</summary>
        public bool SelectByID2(string name, string type, double x, double y, double z, bool append, int mark, object callout, int selectOption)
        {
            // Only component, sketch-segment and edge types are searched by their own rule here;
            // every other type string, faces and vertices included, falls back to a feature found
            // by name, and the callout and selectOption arguments are ignored. SolidWorks instead
            // picks entities of many types by name or at the given coordinates.
            object found = null;
            var t = (type ?? "").ToUpperInvariant();
            var shortName = (name ?? "").Split('@')[0];
            swSelectType_e selType = swSelectType_e.swSelBODYFEATURES;
            if (t == "COMPONENT")
            {
                var asm = doc as AssemblyDoc;
                found = asm?.Components.FirstOrDefault(c => !c.Removed && string.Equals(c.Name2, shortName, StringComparison.OrdinalIgnoreCase));
                selType = swSelectType_e.swSelCOMPONENTS;
            }
            else if (t == "SKETCHSEGMENT" || t == "EXTSKETCHSEGMENT")
            {
                var segs = (doc.ActiveSketch?.Segments ?? new List<SketchSegment>())
                    .Concat(doc.AllFeatures().Select(f => f.Specific).OfType<Sketch>().SelectMany(s => s.Segments));
                found = segs.FirstOrDefault(s => string.Equals(s.SegmentName, shortName, StringComparison.OrdinalIgnoreCase))
                        ?? (string.IsNullOrEmpty(shortName) ? Nearest(segs.Select(s => (Entity)s).ToList(), x, y, z) : null);
                selType = swSelectType_e.swSelSKETCHSEGS;
            }
            else if (t == "EDGE")
            {
                var edges = doc.Bodies.SelectMany(b => b.Faces).SelectMany(f => f.Edges).Cast<Entity>().ToList();
                if (doc is AssemblyDoc a)
                    foreach (var c in a.Components)
                        if (c.GetBodies2(0) is object[] bs) edges.AddRange(bs.Cast<Body>().SelectMany(b => b.Faces).SelectMany(f => f.Edges));
                found = Nearest(edges, x, y, z);
                selType = swSelectType_e.swSelEDGES;
            }
            else
            {
                Feature feat = null;
                if (name != null && name.Contains("@") && doc is AssemblyDoc asm)
                {
                    // "feature@component@assembly": a feature of an inserted component.
                    var parts = name.Split('@');
                    var comp = parts.Length > 1 ? asm.Components.FirstOrDefault(c => string.Equals(c.Name2, parts[1], StringComparison.OrdinalIgnoreCase)) : null;
                    feat = comp?.Model.FindFeature(parts[0]);
                }
                feat = feat ?? doc.FindFeature(shortName);
                found = feat;
                if (feat != null) selType = feat.SelectionType();
                if (t == "PLANE") selType = swSelectType_e.swSelDATUMPLANES;
            }
            if (found == null) return false;
            return doc.Selection.Add(found, append, selType, mark);
        }

        private static Entity Nearest(List<Entity> items, double x, double y, double z)
        {
            Entity best = null;
            double bestD = double.MaxValue;
            var p = new[] { x, y, z };
            foreach (var e in items)
            {
                var curve = e is Edge ed ? ed.Curve : (e as SketchSegment)?.Curve;
                if (curve == null) continue;
                double tt = Math.Max(curve.T0, Math.Min(curve.T1, curve.ParamOf(p)));
                double d = MathHelp.Length(MathHelp.Sub(curve.At(tt), p));
                if (d < bestD) { bestD = d; best = e; }
            }
            return best;
        }

        /// <summary>Deletes the selected features (with the features made from them), sketch segments, notes and components;
        /// a component's feature or sketch segment selected in an assembly goes from its part.</summary>
        public bool DeleteSelection2(int options)
        {
            bool any = false;
            var changed = new HashSet<ModelDoc2> { doc };
            foreach (var item in doc.Selection.Items.Select(i => i.Object).ToList())
            {
                if (item is Feature f)
                {
                    var owner = f.Owner;
                    var gone = new List<Feature> { f };
                    if ((options & (int)swDeleteSelectionOptions_e.swDelete_Children) != 0 || (options & (int)swDeleteSelectionOptions_e.swDelete_Absorbed) != 0)
                        gone.AddRange(owner.AllFeatures().Where(x => x.Parents.Contains(f)));
                    foreach (var g in gone)
                    {
                        var list = g.OwnerFeature?.Subs ?? owner.Features;
                        int i = list.IndexOf(g);
                        if (i >= 0) g.Follower = i + 1 < list.Count ? list[i + 1] : null;
                        owner.Features.Remove(g); foreach (var p in owner.Features) p.Subs.Remove(g);
                    }
                    if (f.Specific is Sketch s && doc.ActiveSketch == s) doc.ActiveSketch = null;
                    changed.Add(owner);
                    any = true;
                }
                else if (item is SketchSegment seg && seg.Sketch != null && seg.Sketch.Segments.Remove(seg)) { changed.Add(seg.Sketch.Owner); any = true; }
                else if (item is Note n) any |= doc.Notes.Remove(n);
                else if (item is Component2 c) { c.Removed = true; any = true; }
            }
            doc.Selection.Clear();
            if (any) foreach (var d in changed) { d.Dirty = true; d.RebuildBodies(); }
            return any;
        }

        public CustomPropertyManager CustomPropertyManager(string configuration) { return new CustomPropertyManager(doc, configuration); }

        public object GetRoutingComponentManager() { return new RoutingComponentManager(SaveOpenDocument, doc.App.GetFilePLMID, doc.App.KeepPLMID); }

        /// <summary>Saves the open document of that path there; False when none is open.</summary>
        private bool SaveOpenDocument(string path)
        {
            var open = doc.App.Find(path);
            int errors = 0, warnings = 0;
            return open != null && open.SaveAs4(path, 0, 0, ref errors, ref warnings);
        }

        public string GetPLMID() { return doc.PLMID; }

        /// <summary>Saves the document's file as a new platform document, its id kept (GetPLMID); refused when the host is not
        /// signed in to the platform or the document has no file.</summary>
        public bool SaveTo3DExperience(object options, ref int errors, ref int warnings)
        {
            warnings = 0;
            bool saved = doc.PathName != "" && doc.App.SaveFilesOn3dExpPlatformWithoutOpen(doc.App.GetToken("", null), new[] { doc.PathName }, true);
            errors = saved ? 0 : 1;
            return saved;
        }

        public object CreateDecal() { return new Decal(); }

        public bool AddDecal(object decal, ref int status)
        {
            var d = decal as Decal;
            status = d == null ? 1 : 0;
            if (d == null) return false;
            doc.Decals.Add(d);
            doc.Dirty = true;
            return true;
        }

        public string GetActivePropertyManagerPage() { return (doc.App.ActivePage as PropertyManagerPage2)?.Title ?? ""; }
    }

    /// <summary>An image placed on faces (a decal is its own render material).</summary>
    public class Decal : RenderMaterial
    {
        public string DecalName { get; set; } = "";
    }

    /// <summary>An image placed on faces.</summary>
    public class RenderMaterial
    {
        internal readonly List<object> Entities = new List<object>();
        public bool AddEntity(object entity) { if (entity == null) return false; Entities.Add(entity); return true; }
        public string FileName { get; set; } = "";
        public string TextureFilename { get; set; } = "";
        public bool FitHeight { get; set; }
        public bool FitWidth { get; set; }
        public bool FixedAspectRatio { get; set; }
        public double Height { get; set; }
        public double Width { get; set; }
        public int MappingType { get; set; }
        public int ProjectionReference { get; set; }
        public bool WidthMirror { get; set; }
        public double XPosition { get; set; }
        public double YPosition { get; set; }
    }

    public class SaveTo3DExperienceOptions
    {
        public string FileName { get; set; } = "";
    }

    /// <summary>Builds features: sketches with their segments, extrusions and cuts from a sketch, coordinate systems.</summary>
    public class FeatureManager
    {
        private readonly ModelDoc2 doc;
        internal FeatureManager(ModelDoc2 doc) { this.doc = doc; }

        public bool EnableFeatureTree { get; set; } = true;

        /// <summary>The sketch an extrusion is made from: the open one (closed by this), else the selected one, else the last unused one.</summary>
        private Feature TakeSketch()
        {
            Feature f = null;
            if (doc.ActiveSketch != null) { f = doc.ActiveSketch.Feature; doc.ActiveSketch = null; }
            if (f == null) f = doc.Selection.Items.Select(i => i.Object).OfType<Feature>().FirstOrDefault(x => x.Specific is Sketch);
            if (f == null) f = doc.Features.LastOrDefault(x => x.Specific is Sketch && x.OwnerFeature == null);
            return f;
        }

        private object Extrude(string stem, string typeName, bool forward, double depth, int startCondition, double startOffset, bool thin, double wall, bool cut, bool throughAll)
        {
            var sketchFeat = TakeSketch();
            if (sketchFeat == null) return null;
            var def = new IExtrudeFeatureData2 { Forward = forward, Depth = depth, Offset = startCondition == 3 ? startOffset : 0, Thin = thin, ThinWall = wall, Cut = cut, ThroughAll = throughAll };
            var f = doc.AddFeature(doc.NextName(stem), typeName);
            f.Definition = def;
            // The sketch becomes the feature's sub-feature and its parent.
            doc.Features.Remove(sketchFeat);
            sketchFeat.OwnerFeature = f;
            f.Subs.Add(sketchFeat);
            f.Parents.Add(sketchFeat);
            doc.RebuildBodies();
            if (f.Body == null) { doc.Selection.Clear(); return null; }
            // The new feature is left selected.
            doc.Selection.Add(f, false, f.SelectionType());
            return f;
        }

        /// <summary>The depth of a cut through all: as far as the document's bodies (those before it, in a rebuild) reach beyond the sketch plane.</summary>
        private static double ThroughAll(ModelDoc2 doc, Sketch sketch, bool forward)
        {
            var normal = MathHelp.Mul(new[] { sketch.Plane[6], sketch.Plane[7], sketch.Plane[8] }, forward ? 1 : -1);
            var origin = new[] { sketch.Plane[9], sketch.Plane[10], sketch.Plane[11] };
            return doc.Bodies.SelectMany(b => b.Faces).SelectMany(x => x.Edges).SelectMany(e => e.Curve.Points())
                .Select(p => MathHelp.Dot(MathHelp.Sub(p, origin), normal)).DefaultIfEmpty(0).Max();
        }

        internal static void Build(ModelDoc2 doc, Feature f)
        {
            var def = f.Definition as IExtrudeFeatureData2;
            var sketch = f.Subs.Select(s => s.Specific).OfType<Sketch>().FirstOrDefault();
            if (def == null || sketch == null) return;
            if (def.ThroughAll) def.Depth = ThroughAll(doc, sketch, def.Forward);
            var normal = new[] { sketch.Plane[6], sketch.Plane[7], sketch.Plane[8] };
            var profile = sketch.Profile();
            if (profile.Count == 0) { f.Body = null; return; }
            double sign = def.Forward ? 1 : -1;
            var start = MathHelp.Mul(normal, sign * def.Offset);
            var moved = profile.Select(c => c.Moved(start)).ToList();
            if (def.Thin)
            {
                // A thin extrusion is a wall of the given thickness around the open profile: its volume is length * wall * depth.
                f.Body = Body.Extrude(moved, normal, MathHelp.Mul(normal, sign * def.Depth));
                f.Body.Volume = moved.Sum(c => c.Length) * def.ThinWall * def.Depth;
            }
            else f.Body = Body.Extrude(moved, normal, MathHelp.Mul(normal, sign * def.Depth));
            f.Body.Feature = f;
        }

        /// <summary>
        /// This stub builds a one-direction extrusion from the depth d1, the direction flag and the
        /// offset start condition only. End conditions other than blind, the second direction,
        /// draft, merge, feature scope and flipStartOffset are ignored, though SolidWorks honours
        /// them.
        /// </summary>
        public object FeatureExtrusion2(bool sd, bool flip, bool dir, int t1, int t2, double d1, double d2,
            bool dchk1, bool dchk2, bool ddir1, bool ddir2, double dang1, double dang2, bool offsetReverse1, bool offsetReverse2,
            bool translateSurface1, bool translateSurface2, bool merge, bool useFeatScope, bool useAutoSelect, int t0, double startOffset, bool flipStartOffset)
        {
            return Extrude("Boss-Extrude", "Extrusion", !dir, d1, t0, startOffset, false, 0, false, false);
        }

        /// <summary>
        /// Only thk1 sets the wall. The second thickness, end thickness, direction of the wall,
        /// capped ends and bends are ignored here, unlike SolidWorks.
        /// </summary>
        public object FeatureExtrusionThin2(bool sd, bool flip, bool dir, int t1, int t2, double d1, double d2,
            bool dchk1, bool dchk2, bool ddir1, bool ddir2, double dang1, double dang2, bool offsetReverse1, bool offsetReverse2,
            bool translateSurface1, bool translateSurface2, bool merge, double thk1, double thk2, double endThk, int revThinDir,
            int capEnds, bool addBends, double bendRad, bool useFeatScope, bool useAutoSelect, int t0, double startOffset, bool flipStartOffset)
        {
            return Extrude("Boss-Extrude-Thin", "Extrusion", !dir, d1, t0, startOffset, true, thk1, false, false);
        }

        /// <summary>
        /// The end condition t1 is ignored in this stub, so a through-all FeatureCut3 is cut to
        /// depth d1. FeatureCut below does treat t1 == 1 as through all, and SolidWorks honours the
        /// end condition in both calls.
        /// </summary>
        public object FeatureCut3(bool sd, bool flip, bool dir, int t1, int t2, double d1, double d2,
            bool dchk1, bool dchk2, bool ddir1, bool ddir2, double dang1, double dang2, bool offsetReverse1, bool offsetReverse2,
            bool translateSurface1, bool translateSurface2, bool normalCut, bool useFeatScope, bool useAutoSelect,
            bool assemblyFeatureScope, bool autoSelectComponents, bool propagateFeatureToParts, int t0, double startOffset, bool flipStartOffset)
        {
            return Extrude("Cut-Extrude", "Cut", dir, d1, t0, startOffset, false, 0, true, false);
        }

        public object FeatureCut(bool sd, bool flip, bool dir, int t1, int t2, double d1, double d2,
            bool dchk1, bool dchk2, bool ddir1, bool ddir2, double dang1, double dang2, bool normalCut,
            bool useFeatScope, bool useAutoSelect, bool assemblyFeatureScope, bool autoSelectComponents, bool propagateFeatureToParts, bool keepBodies)
        {
            return Extrude("Cut-Extrude", "Cut", dir, d1, 0, 0, false, 0, true, t1 == 1);
        }

        /// <summary>A coordinate system at a point with axes towards three points or edges.</summary>
        public Feature CreateCoordinateSystem(object origin, object xAxis, object yAxis, object zAxis)
        {
            var o = PointOf(origin) ?? new double[3];
            var x = Direction(xAxis, o) ?? new double[] { 1, 0, 0 };
            var y = Direction(yAxis, o) ?? MathHelp.Cross(Direction(zAxis, o) ?? new double[] { 0, 0, 1 }, x);
            var z = MathHelp.Cross(x, y);
            var data = new[] { x[0], x[1], x[2], y[0], y[1], y[2], z[0], z[1], z[2], o[0], o[1], o[2], 1, 0, 0, 0 };
            var f = doc.AddFeature(doc.NextName("Coordinate System"), "CoordSys");
            f.Definition = new CoordinateSystemFeatureData { Data = data };
            return f;
        }

        private static double[] PointOf(object o)
        {
            if (o is SketchPoint p) return new[] { p.X, p.Y, p.Z };
            if (o is Vertex v) return (double[])v.GetPoint();
            return null;
        }

        private static double[] Direction(object o, double[] origin)
        {
            double[] d = null;
            if (o is SketchSegment s) d = MathHelp.Sub(s.Curve.EndPoint, s.Curve.StartPoint);
            else if (o is Edge e) d = MathHelp.Sub(e.Curve.EndPoint, e.Curve.StartPoint);
            else if (PointOf(o) is double[] p) d = MathHelp.Sub(p, origin);
            if (d == null) return null;
            double l = MathHelp.Length(d);
            return l == 0 ? null : MathHelp.Mul(d, 1 / l);
        }

        /// <summary>Moves the rollback bar: features after the named one are suppressed until it is moved to the end.</summary>
        public bool EditRollback(int position, string featureName)
        {
            if (position == (int)swMoveRollbackBarTo_e.swMoveRollbackBarToEnd)
            {
                foreach (var f in doc.Features.Where(f => f.RolledBack)) { f.RolledBack = false; f.Suppressed = false; }
            }
            else
            {
                var target = doc.FindFeature(featureName);
                if (target == null) return false;
                bool after = false;
                foreach (var f in doc.Features)
                {
                    if (f == target && position == (int)swMoveRollbackBarTo_e.swMoveRollbackBarToBeforeFeature) after = true;
                    if (after && !f.Suppressed) { f.RolledBack = true; f.Suppressed = true; }
                    if (f == target) after = true;
                }
            }
            doc.RebuildBodies();
            return true;
        }

        /// <summary>A plane at a distance along the normal of the selected plane; its definition is its sketch axes and origin.</summary>
        public object InsertRefPlane(int firstConstraint, double firstValue, int secondConstraint, double secondValue, int thirdConstraint, double thirdValue)
        {
            // Only a distance offset from the first selected feature is made. Any other first
            // constraint gives null, and the second and third references are ignored, whereas
            // SolidWorks builds planes from many constraint combinations.
            var basePlane = doc.Selection.Items.Select(i => i.Object).OfType<Feature>().FirstOrDefault();
            if (basePlane == null || firstConstraint != (int)swRefPlaneReferenceConstraints_e.swRefPlaneReferenceConstraint_Distance) return null;
            var axes = SketchManager.PlaneOf(basePlane);
            for (int i = 0; i < 3; i++) axes[9 + i] += axes[6 + i] * firstValue;
            var f = doc.AddFeature(doc.NextName("Plane"), "RefPlane");
            f.Definition = axes;
            f.Parents.Add(basePlane);
            doc.Selection.Clear();
            return f;
        }

        public object GetFeatures(bool topOnly)
        {
            return (topOnly ? doc.Features : doc.AllFeatures()).Cast<object>().ToArray();
        }

        /// <summary>The tree: the document, then its features and (for an assembly) its components.</summary>
        public TreeControlItem GetFeatureTreeRootItem()
        {
            // The tree this stub builds has only one level under the root, so GetFirstChild on a
            // feature or component item gives null. The SolidWorks tree also lists sub-features
            // and folders under their items.
            var root = new TreeControlItem(doc.Title, doc, 0);
            foreach (var f in doc.Features) root.Children.Add(new TreeControlItem(f.Name, f, (int)swTreeControlItemType_e.swFeatureManagerItem_Feature));
            if (doc is AssemblyDoc a)
                foreach (var c in a.Components.Where(c => !c.Removed))
                    root.Children.Add(new TreeControlItem(c.Name2, c, (int)swTreeControlItemType_e.swFeatureManagerItem_Component));
            for (int i = 0; i < root.Children.Count; i++)
            {
                root.Children[i].Parent = root;
                root.Children[i].Index = i;
            }
            return root;
        }
    }

    public class TreeControlItem
    {
        internal readonly List<TreeControlItem> Children = new List<TreeControlItem>();
        internal TreeControlItem Parent;
        internal int Index;
        private readonly object item;
        private readonly int type;
        private readonly string text;

        internal TreeControlItem(string text, object item, int type) { this.text = text; this.item = item; this.type = type; }

        public string Text { get { return text; } }
        public object Object { get { return item; } }
        public int ObjectType { get { return type; } }
        public TreeControlItem GetFirstChild() { return Children.Count > 0 ? Children[0] : null; }
        public TreeControlItem GetNext() { return Parent != null && Index + 1 < Parent.Children.Count ? Parent.Children[Index + 1] : null; }
    }

    /// <summary>Opens and closes sketches and draws lines, arcs, circles and points in the open one.</summary>
    public class SketchManager
    {
        private readonly ModelDoc2 doc;
        private int sketchCount;
        internal SketchManager(ModelDoc2 doc) { this.doc = doc; }

        public bool AddToDB { get { return doc.AddToDB; } set { doc.AddToDB = value; } }
        public bool DisplayWhenAdded { get { return doc.DisplayWhenAdded; } set { doc.DisplayWhenAdded = value; } }

        public object ActiveSketch { get { return doc.ActiveSketch; } }

        /// <summary>The same as InsertSketch.</summary>
        public void InsertSketch2(bool updateEditRebuild) { InsertSketch(updateEditRebuild); }

        /// <summary>Opens a sketch on the selected plane (or the front plane), or closes the open one.</summary>
        public void InsertSketch(bool updateEditRebuild)
        {
            var open = doc.ActiveSketch;
            if (open != null)
            {
                // Closing a sketch rebuilds the document it belongs to (a component's part, when edited in its assembly).
                doc.ActiveSketch = null;
                if (updateEditRebuild) open.Owner.RebuildBodies();
                return;
            }
            var plane = doc.Selection.Items.Select(i => i.Object).OfType<Feature>().FirstOrDefault();
            if (plane != null && plane.Specific is Sketch existing && !existing.Is3D)
            {
                doc.ActiveSketch = existing;
                return;
            }
            Open(false, plane);
        }

        /// <summary>
        /// The updateEditRebuild flag is ignored. Closing a 3D sketch here never rebuilds the
        /// document, unlike InsertSketch above and unlike SolidWorks, which rebuilds when the flag
        /// is true.
        /// </summary>
        public void Insert3DSketch(bool updateEditRebuild)
        {
            if (doc.ActiveSketch != null) { doc.ActiveSketch = null; return; }
            Open(true, null);
        }

        private void Open(bool is3D, Feature plane)
        {
            var sketch = new Sketch(doc, doc.NextName(is3D ? "3DSketch" : "Sketch"), is3D ? "3DProfileFeature" : "ProfileFeature") { Is3D = is3D, Id = ++sketchCount, Plane = PlaneOf(plane) };
            doc.AddFeature(sketch);
            if (plane != null) sketch.Parents.Add(plane);
            doc.ActiveSketch = sketch;
        }

        /// <summary>Sketch x, y and normal for the three default planes (model axes): front XY, top XZ, right YZ; a coordinate system's own axes.</summary>
        internal static double[] PlaneOf(Feature plane)
        {
            if (plane == null) return MathHelp.Identity();
            if (plane.Definition is CoordinateSystemFeatureData cs) return (double[])cs.Data.Clone();
            if (plane.Definition is double[] d) return (double[])d.Clone();
            switch (plane.Name)
            {
                case "Top Plane": return new double[] { 1, 0, 0, 0, 0, -1, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0 };
                case "Right Plane": return new double[] { 0, 0, -1, 0, 1, 0, 1, 0, 0, 0, 0, 0, 1, 0, 0, 0 };
                default: return MathHelp.Identity();
            }
        }

        private double[] ToModel(double x, double y, double z)
        {
            var s = doc.ActiveSketch;
            return s.Is3D ? new[] { x, y, z } : MathHelp.Apply(s.Plane, new[] { x, y, z }, true);
        }

        private T Add<T>(T seg, string stem) where T : SketchSegment
        {
            var s = doc.ActiveSketch;
            seg.Sketch = s;
            seg.Owner = s.Owner;
            seg.Id = s.Segments.Count == 0 ? 1 : s.Segments.Max(x => x.Id) + 1;
            seg.SegmentName = stem + seg.Id;
            s.Segments.Add(seg);
            s.Owner.Dirty = true;
            return seg;
        }

        public SketchSegment CreateLine(double x1, double y1, double z1, double x2, double y2, double z2)
        {
            if (doc.ActiveSketch == null) return null;
            var a = ToModel(x1, y1, z1);
            var b = ToModel(x2, y2, z2);
            if (MathHelp.Length(MathHelp.Sub(a, b)) == 0) return null;
            return Add(new SketchLine { Curve = Curve.Line(a, b) }, "Line");
        }

        /// <summary>An arc about a centre from the start to the end point; direction 1 anticlockwise, -1 clockwise.</summary>
        public SketchSegment CreateArc(double xc, double yc, double zc, double x1, double y1, double z1, double x2, double y2, double z2, short direction)
        {
            if (doc.ActiveSketch == null) return null;
            var c = ToModel(xc, yc, zc);
            var p1 = ToModel(x1, y1, z1);
            var p2 = ToModel(x2, y2, z2);
            var s = doc.ActiveSketch;
            var normal = new[] { s.Plane[6], s.Plane[7], s.Plane[8] };
            var curve = direction >= 0 ? Curve.Arc(c, normal, MathHelp.Length(MathHelp.Sub(p1, c)), p1, p2)
                                       : Curve.Arc(c, MathHelp.Mul(normal, -1), MathHelp.Length(MathHelp.Sub(p1, c)), p1, p2);
            if (curve.Radius == 0) return null;
            return Add(new SketchArc { Curve = curve }, "Arc");
        }

        public SketchSegment CreateCircleByRadius(double xc, double yc, double zc, double radius)
        {
            if (doc.ActiveSketch == null || radius <= 0) return null;
            var c = ToModel(xc, yc, zc);
            var s = doc.ActiveSketch;
            var normal = new[] { s.Plane[6], s.Plane[7], s.Plane[8] };
            var start = ToModel(xc + radius, yc, zc);
            var curve = Curve.Arc(c, normal, radius, start, start);
            return Add(new SketchArc { Curve = curve }, "Arc");
        }

        public SketchPoint CreatePoint(double x, double y, double z)
        {
            var s = doc.ActiveSketch;
            if (s == null) return null;
            var p = ToModel(x, y, z);
            var pt = new SketchPoint { X = p[0], Y = p[1], Z = p[2], Sketch = s, Owner = s.Owner };
            s.Points.Add(pt);
            s.Owner.Dirty = true;
            return pt;
        }
    }

    public class Configuration
    {
        internal readonly ModelDoc2 Doc;
        internal readonly int Id;
        internal readonly Dictionary<string, string> Parameters = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        public string Name { get; set; }

        internal Configuration(ModelDoc2 doc, string name, int id) { Doc = doc; Name = name; Id = id; }

        public int GetID() { return Id; }
        /// <summary>
        /// In this stub the value is fixed at false. SolidWorks returns true for a SpeedPak
        /// configuration.
        /// </summary>
        public bool IsSpeedPak() { return false; }
        public CustomPropertyManager CustomPropertyManager { get { return new CustomPropertyManager(Doc, Name); } }
        public int GetParameterCount() { return Parameters.Count; }

        public bool GetParameters(ref object names, ref object values)
        {
            names = Parameters.Keys.ToArray();
            values = Parameters.Values.ToArray();
            return true;
        }

        public bool SetParameters(object names, object values)
        {
            var n = names as Array; var v = values as Array;
            if (n == null || v == null || n.Length != v.Length) return false;
            for (int i = 0; i < n.Length; i++) Parameters[Convert.ToString(n.GetValue(n.GetLowerBound(0) + i))] = Convert.ToString(v.GetValue(v.GetLowerBound(0) + i));
            Doc.Dirty = true;
            return true;
        }

        public int GetCustomProperties(ref object names, ref object values, ref object types)
        {
            var d = Doc.Props(Name);
            names = d.Keys.ToArray();
            values = d.Values.Select(x => x.Value).ToArray();
            types = d.Values.Select(x => x.Type).ToArray();
            return d.Count;
        }

        /// <summary>The assembly's top: its children are the inserted components.</summary>
        public object GetRootComponent() { return Doc is AssemblyDoc ? new RootComponent(Doc) : null; }
        /// <summary>
        /// The resolve flag is ignored in this stub. SolidWorks uses it to resolve lightweight
        /// components before returning the root.
        /// </summary>
        public object GetRootComponent3(bool resolve) { return GetRootComponent(); }
    }

    public class RootComponent : Component2
    {
        internal RootComponent(ModelDoc2 doc) : base(doc as AssemblyDoc, doc, doc.Title) { }
    }

    public class ConfigurationManager
    {
        private readonly ModelDoc2 doc;
        internal ConfigurationManager(ModelDoc2 doc) { this.doc = doc; }
        public Configuration ActiveConfiguration { get { return doc.Active; } }
    }

    public interface ICustomPropertyManager
    {
        int Delete(string name);
        bool Get3(string name, bool useCached, ref string value, ref string resolvedValue);
    }

    /// <summary>The custom properties of a document ("" configuration) or of one configuration.</summary>
    public class CustomPropertyManager : ICustomPropertyManager
    {
        private readonly ModelDoc2 doc;
        private readonly string configuration;
        internal CustomPropertyManager(ModelDoc2 doc, string configuration) { this.doc = doc; this.configuration = configuration ?? ""; }

        public int Delete(string name) { doc.Dirty = true; return doc.Props(configuration).Remove(name) ? 0 : 1; }

        /// <summary>
        /// The resolved value is the stored text unchanged. SolidWorks evaluates linked and
        /// expression values into the resolved value, so the two can differ there. useCached is
        /// also ignored.
        /// </summary>
        public bool Get3(string name, bool useCached, ref string value, ref string resolvedValue)
        {
            CustomValue v;
            if (!doc.Props(configuration).TryGetValue(name, out v)) { value = ""; resolvedValue = ""; return false; }
            value = v.Value; resolvedValue = v.Value;
            return true;
        }

        public int Add2(string name, int type, string value)
        {
            return doc.AddCustomInfo3(configuration, name, type, value) ? 1 : 0;
        }

        public object GetNames() { var k = doc.Props(configuration).Keys.ToArray(); return k.Length == 0 ? null : k; }
    }

    public delegate int DestroyNotify2Handler(int destroyType);
    public delegate int FeatMgrViewNotifyHandler(ref object view);

    public class ModelView
    {
        private readonly ModelDoc2 doc;
        internal int Orientation;
        internal ModelView(ModelDoc2 doc) { this.doc = doc; }
        public event DestroyNotify2Handler DestroyNotify2;
        internal void RaiseDestroy() { DestroyNotify2?.Invoke(0); }
        public object GetModelDoc() { return doc; }
    }

    public class ModelViewManager
    {
        private readonly ModelDoc2 doc;
        internal ModelViewManager(ModelDoc2 doc) { this.doc = doc; }

        /// <summary>A tab in the feature tree showing the control whose class GUID (or ProgId) is given.</summary>
        public FeatMgrView CreateFeatureMgrControl4(object bitmaps, string progId, string licenseKey, string toolTip, int whichPane)
        {
            // The control is made by searching the loaded .NET assemblies for a type with a
            // matching Guid or ProgId attribute, or with that full name, and calling its
            // parameterless constructor. It is not activated through COM registration as in
            // SolidWorks. The bitmaps, license key and pane arguments are ignored.
            var control = ControlFactory.Create(progId);
            if (control == null) return null;
            var view = new FeatMgrView(control, toolTip);
            doc.App.FeatureTabs.Add(view);
            return view;
        }

        public FeatMgrView CreateFeatureMgrControl2(object bitmap, string progId, string licenseKey, string toolTip, int whichPane)
        {
            return CreateFeatureMgrControl4(bitmap, progId, licenseKey, toolTip, whichPane);
        }
    }

    internal static class ControlFactory
    {
        /// <summary>Finds a loaded class by its Guid attribute or its ProgId (or full name) and makes one.</summary>
        public static object Create(string id)
        {
            var key = (id ?? "").Trim('{', '}');
            foreach (var asm in AppDomain.CurrentDomain.GetAssemblies())
            {
                Type[] types;
                try { types = asm.GetTypes(); } catch (System.Reflection.ReflectionTypeLoadException e) { types = e.Types.Where(t => t != null).ToArray(); }
                foreach (var t in types)
                {
                    if (t.IsAbstract || t.GetConstructor(Type.EmptyTypes) == null) continue;
                    var guid = t.GetCustomAttributes(typeof(System.Runtime.InteropServices.GuidAttribute), false).Cast<System.Runtime.InteropServices.GuidAttribute>().FirstOrDefault();
                    var prog = t.GetCustomAttributes(typeof(System.Runtime.InteropServices.ProgIdAttribute), false).Cast<System.Runtime.InteropServices.ProgIdAttribute>().FirstOrDefault();
                    if ((guid != null && string.Equals(guid.Value, key, StringComparison.OrdinalIgnoreCase))
                        || (prog != null && string.Equals(prog.Value, id, StringComparison.OrdinalIgnoreCase))
                        || string.Equals(t.FullName, id, StringComparison.OrdinalIgnoreCase))
                        return Activator.CreateInstance(t);
                }
            }
            return null;
        }
    }

    public class FeatMgrView
    {
        private readonly object control;
        internal readonly string Title;
        public event FeatMgrViewNotifyHandler ActivateNotify;
        public event FeatMgrViewNotifyHandler DeactivateNotify;

        internal FeatMgrView(object control, string title) { this.control = control; Title = title; }

        public object GetControl() { return control; }

        public bool ActivateView()
        {
            object v = this;
            ActivateNotify?.Invoke(ref v);
            return true;
        }

        public bool DeActivateView()
        {
            object v = this;
            DeactivateNotify?.Invoke(ref v);
            return true;
        }

        /// <summary>
        /// Deleting here only raises the deactivate event and returns true. The view stays in the
        /// application's feature tabs, whereas SolidWorks removes the tab.
        /// </summary>
        public bool DeleteView() { return DeActivateView(); }
    }
}
