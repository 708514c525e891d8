// Stand-in for the CAD host's main interop assembly: part and assembly documents kept in memory.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using SolidWorks.Interop.swconst;

namespace SolidWorks.Interop.sldworks
{
    /// <summary>
    /// Keeps part and assembly documents in memory. Each document starts with an origin, three
    /// reference planes and a "Default" configuration. Its solid and sheet bodies are recomputed by
    /// RebuildBodies from its unsuppressed features: cuts subtract from the bodies made before
    /// them, and every other feature adds a copy of its body. Selection is routed to the active
    /// assembly whenever that assembly holds this document as a component that has not been
    /// removed. New sketches and features go to the part an assembly edits after EditPart2, until
    /// EditAssembly. Components carry a 16-value transform, which GetBodies2 and GetBox apply to
    /// the model's bodies. Editing calls set Dirty, and a successful SaveAs4 clears it.
    /// </summary>
    public delegate int DocNotifyHandler();
    public delegate int AddItemNotifyHandler(int entityType, string itemName);
    public delegate int FileSaveAsNotifyHandler(string fileName);

    public interface IModelDoc2
    {
        string GetPathName();
    }

    /// <summary>A name-indexed value: lets callers write Doc.CustomInfo2(config, name) = value.</summary>
    public class CustomInfoAccess
    {
        private readonly ModelDoc2 doc;
        internal CustomInfoAccess(ModelDoc2 doc) { this.doc = doc; }
        public string this[string configuration, string name]
        {
            get { return doc.GetCustomInfoValue(configuration, name); }
            set { doc.Props(configuration)[name] = new CustomValue { Type = (int)swCustomInfoType_e.swCustomInfoText, Value = value ?? "" }; }
        }
    }

    internal class CustomValue
    {
        public int Type;
        public string Value;
    }

    /// <summary>One document: its features (with the sketches and bodies they made), configurations, custom properties, notes.</summary>
    public class ModelDoc2 : IModelDoc2
    {
        internal readonly SldWorks App;
        internal readonly int DocType;
        internal string Title;
        internal string PathName = "";
        /// <summary>Shown in a window of its own (else only loaded as a component of an assembly).</summary>
        internal bool InWindow;
        internal readonly List<Feature> Features = new List<Feature>();
        internal readonly List<Configuration> Configurations = new List<Configuration>();
        internal Configuration Active;
        internal readonly Dictionary<string, Dictionary<string, CustomValue>> CustomProps = new Dictionary<string, Dictionary<string, CustomValue>>(StringComparer.OrdinalIgnoreCase);
        internal readonly List<Note> Notes = new List<Note>();
        internal readonly List<Decal> Decals = new List<Decal>();
        internal readonly Dictionary<int, bool> Toggles = new Dictionary<int, bool>();
        internal readonly List<Body2> Bodies = new List<Body2>();
        private readonly SelectionMgr selection;
        private Sketch activeSketch;
        internal bool Dirty;
        internal bool ReadOnly;
        internal bool ViewOnly;
        internal int Units = (int)swLengthUnit_e.swMM;
        internal double[] Material = { 0.8, 0.8, 0.8, 1, 1, 0.5, 0.4, 0, 0 };
        internal bool AddToDB;
        internal bool DisplayWhenAdded = true;
        internal string PLMID = "";
        internal readonly ModelView View;
        private readonly ModelDocExtension extension;
        private readonly FeatureManager featureManager;
        private readonly SketchManager sketchManager;

        public event DocNotifyHandler DestroyNotify;
        public event DocNotifyHandler NewSelectionNotify;
        public event AddItemNotifyHandler AddItemNotify;
        public event DocNotifyHandler RegenPostNotify;
        public event FileSaveAsNotifyHandler FileSaveAsNotify;

        internal ModelDoc2(SldWorks app, int docType, string title)
        {
            App = app; DocType = docType; Title = title;
            selection = new SelectionMgr(this);
            extension = new ModelDocExtension(this);
            featureManager = new FeatureManager(this);
            sketchManager = new SketchManager(this);
            View = new ModelView(this);
            var def = new Configuration(this, "Default", 1);
            Configurations.Add(def);
            Active = def;
            AddFeature("Origin", "OriginProfileFeature");
            foreach (var plane in new[] { "Front Plane", "Top Plane", "Right Plane" }) AddFeature(plane, "RefPlane");
        }

        /// <summary>The document type (part, assembly, drawing).</summary>
        public new int GetType() { return DocType; }

        internal Dictionary<string, CustomValue> Props(string configuration)
        {
            configuration = configuration ?? "";
            Dictionary<string, CustomValue> d;
            if (!CustomProps.TryGetValue(configuration, out d)) CustomProps[configuration] = d = new Dictionary<string, CustomValue>(StringComparer.OrdinalIgnoreCase);
            return d;
        }

        internal string NextName(string stem)
        {
            int n = 1;
            while (FindFeature(stem + n) != null) n++;
            return stem + n;
        }

        internal Feature AddFeature(string name, string typeName) { return AddFeature(new Feature(this, name, typeName)); }

        internal Feature AddFeature(Feature f)
        {
            var name = f.Name;
            Features.Add(f);
            Dirty = true;
            AddItemNotify?.Invoke(3, name);
            return f;
        }

        internal IEnumerable<Feature> AllFeatures()
        {
            foreach (var f in Features)
            {
                yield return f;
                foreach (var s in f.Subs) yield return s;
            }
        }

        internal Feature FindFeature(string name)
        {
            return AllFeatures().FirstOrDefault(f => string.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>The solid and sheet bodies after each feature, in order: each extrusion made again from its sketch, bosses add, cuts subtract.</summary>
        internal void RebuildBodies()
        {
            Bodies.Clear();
            foreach (var f in Features.Where(x => !x.Suppressed))
            {
                if (f.Definition is IExtrudeFeatureData2) FeatureManager.Build(this, f);
                if (f.Body == null) continue;
                var def = f.Definition as IExtrudeFeatureData2;
                if (def != null && def.Cut)
                {
                    for (int i = 0; i < Bodies.Count; i++)
                    {
                        int err = 0;
                        var r = Bodies[i].Operations2((int)swBodyOperationType_e.swBodyOperationSubtract, f.Body, ref err) as object[];
                        if (r != null && r.Length > 0) Bodies[i] = (Body2)r[0];
                    }
                }
                else
                {
                    var b = (Body2)f.Body.Copy();
                    b.Name = f.Name; b.Feature = f;
                    Bodies.Add(b);
                }
            }
            foreach (var b in Bodies) b.SetOwner(this);
            RegenPostNotify?.Invoke();
        }

        /// <summary>The active assembly that has this document as a component: what is selected in this document is selected there.</summary>
        private AssemblyDoc Context
        {
            get { var a = App.ActiveDoc as AssemblyDoc; return a != null && a != this && a.Components.Any(c => !c.Removed && c.Model == this) ? a : null; }
        }

        internal SelectionMgr Selection { get { return Context?.Selection ?? selection; } }

        /// <summary>The document that takes new sketches and features: the part of the component an assembly edits (EditPart2), else this one.</summary>
        private ModelDoc2 EditTarget { get { return (this as AssemblyDoc)?.EditedPart ?? this; } }

        /// <summary>The open sketch, which may be a component's (EditSketch in the assembly).</summary>
        internal Sketch ActiveSketch { get { return EditTarget.activeSketch; } set { EditTarget.activeSketch = value; } }

        internal void RaiseNewSelection() { NewSelectionNotify?.Invoke(); }
        internal void RaiseDestroy() { DestroyNotify?.Invoke(); View.RaiseDestroy(); }
        internal void RaiseSaveAs(string file) { FileSaveAsNotify?.Invoke(file); }

        public ModelDocExtension Extension { get { return extension; } }
        public FeatureManager FeatureManager { get { return EditTarget.featureManager; } }
        public SketchManager SketchManager { get { return EditTarget.sketchManager; } }
        public SelectionMgr SelectionManager { get { return Selection; } }
        public ConfigurationManager ConfigurationManager { get { return new ConfigurationManager(this); } }
        public ModelViewManager ModelViewManager { get { return new ModelViewManager(this); } }
        public object ActiveView { get { return View; } }
        public bool Visible { get; set; } = true;
        /// <summary>Where the feature tree's panes are split, as a fraction of its height.</summary>
        public double FeatureManagerSplitterPosition { get; set; }

        public string GetTitle() { return Title; }
        public string GetPathName() { return PathName; }
        public bool SetTitle2(string title) { Title = title; return true; }
        public object GetNext() { return App.NextDocument(this); }
        public bool IsOpenedReadOnly() { return ReadOnly; }
        public bool IsOpenedViewOnly() { return ViewOnly; }
        public void SetSaveFlag() { Dirty = true; }
        public bool GetSaveFlag() { return Dirty; }
        /// <summary>Length unit, fraction base, denominator, significant digits, round to fraction.</summary>
        public short[] GetUnits() { return new short[] { (short)Units, 0, 0, 2, 0 }; }

        public object MaterialPropertyValues { get { return Material.Clone(); } set { Material = MathHelp.ToArray(value, 9); } }

        public bool GetUserPreferenceToggle(int preference) { bool v; return Toggles.TryGetValue(preference, out v) ? v : App.GetUserPreferenceToggle(preference); }
        public bool SetUserPreferenceToggle(int preference, bool value) { Toggles[preference] = value; return true; }

        public void SetAddToDB(bool value) { AddToDB = value; }
        public void SetDisplayWhenAdded(bool value) { DisplayWhenAdded = value; }
        public void SetDisplayWhenAdded(string value) { DisplayWhenAdded = bool.Parse(value); }

        // Configurations
        public object AddConfiguration3(string name, string comment, string alternateName, int options)
        {
            if (Configurations.Any(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))) return null;
            var added = new Configuration(this, name, Configurations.Max(x => x.Id) + 1);
            Configurations.Add(added);
            if ((options & (int)swConfigurationOptions2_e.swConfigOption_DontActivate) == 0) Active = added;
            Dirty = true;
            return added;
        }

        public bool ShowConfiguration(string name)
        {
            var c = (Configuration)GetConfigurationByName(name);
            if (c == null) return false;
            Active = c;
            return true;
        }

        public bool ShowConfiguration2(string name) { return ShowConfiguration(name); }
        public object GetConfigurationNames() { return Configurations.Select(c => c.Name).ToArray(); }
        public object GetConfigurationByName(string name) { return Configurations.FirstOrDefault(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase)); }
        public object GetActiveConfiguration() { return Active; }

        // Custom properties
        public bool AddCustomInfo3(string configuration, string name, int type, string value)
        {
            var d = Props(configuration);
            if (d.ContainsKey(name)) return false;
            d[name] = new CustomValue { Type = type, Value = value ?? "" };
            Dirty = true;
            return true;
        }

        public CustomInfoAccess CustomInfo2 { get { return new CustomInfoAccess(this); } }

        public bool DeleteCustomInfo2(string configuration, string name) { Dirty = true; return Props(configuration).Remove(name); }
        public object GetCustomInfoNames2(string configuration) { return Props(configuration).Keys.ToArray(); }

        public string GetCustomInfoValue(string configuration, string name)
        {
            CustomValue v;
            return Props(configuration).TryGetValue(name, out v) ? v.Value : "";
        }

        // Features
        public object FirstFeature() { return Features.Count > 0 ? Features[0] : null; }
        public object FeatureByName(string name) { return FindFeature(name); }

        public object GetCoordinateSystemXformByName(string name)
        {
            var f = FindFeature(name);
            var d = f?.Definition as CoordinateSystemFeatureData;
            return d == null ? null : new MathTransform(d.Data);
        }

        public bool EditRebuild3() { RebuildBodies(); return true; }
        /// <summary>
        /// topOnly is ignored and the whole document is rebuilt, whereas in SolidWorks true limits
        /// an assembly's rebuild to its top level.
        /// </summary>
        public bool ForceRebuild3(bool topOnly) { RebuildBodies(); return true; }
        /// <summary>
        /// These three view calls do nothing here, whereas SolidWorks redraws the graphics window,
        /// zooms to fit the model and zooms to the selection.
        /// </summary>
        public void GraphicsRedraw2() { }
        public void ViewZoomtofit2() { }
        public void ViewZoomToSelection() { }
        public void ShowNamedView2(string name, int view) { View.Orientation = view; }
        public void EditAssembly() { if (this is AssemblyDoc a) a.EditedPart = null; }

        /// <summary>Edits the selected component's part in the assembly: it takes the new sketches and features until EditAssembly.</summary>
        public int EditPart2(bool silent, bool allowReadOnly, ref int info)
        {
            var c = Selection.Items.Select(i => i.Object).OfType<Component2>().FirstOrDefault();
            if (this is AssemblyDoc a && c != null) a.EditedPart = c.Model;
            info = 0;
            return 0;
        }

        // Sketches
        public void InsertSketch2(bool updateEditRebuild) { SketchManager.InsertSketch(updateEditRebuild); }
        public object GetActiveSketch2() { return ActiveSketch; }

        public void EditSketch()
        {
            var f = Selection.Items.Select(i => i.Object).OfType<Feature>().FirstOrDefault(x => x.Specific is Sketch);
            if (f != null) ActiveSketch = (Sketch)f.Specific;
        }

        public void BlankSketch()
        {
            foreach (var f in Selection.Items.Select(i => i.Object).OfType<Feature>())
                if (f.Specific is Sketch s) s.Blanked = true;
        }

        /// <summary>Relations between sketch segments are kept by name on the active sketch.</summary>
        public void SketchAddConstraints(string relation)
        {
            var sketch = ActiveSketch;
            if (sketch == null) return;
            var names = Selection.Items.Select(i => i.Object).OfType<SketchSegment>().Select(s => s.SegmentName).ToArray();
            if (names.Length > 0) sketch.Relations.Add(relation + ":" + string.Join(",", names));
        }

        public void SketchConstraintsDelAll() { ActiveSketch?.Relations.Clear(); }

        // Selection
        public void ClearSelection() { Selection.Clear(); }
        public void ClearSelection2(bool all) { Selection.Clear(); }

        public bool SelectByID(string name, string type, double x, double y, double z)
        {
            return Extension.SelectByID2(name, type, x, y, z, false, 0, null, 0);
        }

        /// <summary>Removes the selected features, sketch segments and notes.</summary>
        public bool EditDelete() { return Extension.DeleteSelection2(0); }

        /// <summary>Sets the colour/material values of the selected feature (else the named one) and gives it the name when no other feature has it.</summary>
        public bool SelectedFeatureProperties(int color, double ambient, double diffuse, double specular, double shininess, double transparency, double emission, bool suppressed, bool noChange, string name)
        {
            var f = Selection.Items.Select(i => i.Object).OfType<Feature>().FirstOrDefault() ?? FindFeature(name);
            if (f == null) return false;
            if (!string.IsNullOrEmpty(name) && FindFeature(name) == null) f.Name = name;
            f.Color = new[] { color, ambient, diffuse, specular, shininess, transparency, emission };
            if (!noChange) f.Suppressed = suppressed;
            Dirty = true;
            return true;
        }

        // Notes
        public object InsertNote(string text)
        {
            var n = new Note(this, text);
            Notes.Add(n);
            Dirty = true;
            return n;
        }

        public object GetFirstAnnotation2() { return Notes.Count > 0 ? Notes[0].Annotation : null; }

        // Assembly helpers on the common document
        public int GetComponentCount(bool topLevelOnly) { return this is AssemblyDoc a ? a.Components.Count(c => !c.Removed) : 0; }

        public bool ResolveAllLightWeightComponents(bool warnUser)
        {
            if (this is AssemblyDoc a)
                foreach (var c in a.Components.Where(c => c.State == (int)swComponentSuppressionState_e.swComponentLightweight))
                    c.State = (int)swComponentSuppressionState_e.swComponentResolved;
            return true;
        }

        // Saving
        public bool SaveAs4(string name, int version, int options, ref int errors, ref int warnings)
        {
            errors = 0; warnings = 0;
            try
            {
                RaiseSaveAs(name);
                DocumentFile.Write(this, name);
                PathName = Path.GetFullPath(name);
                Title = Path.GetFileName(name);
                Dirty = false;
                return true;
            }
            catch (Exception)
            {
                errors = 1;
                return false;
            }
        }

        public int Save2(bool silent)
        {
            int e = 0, w = 0;
            if (PathName == "") return 1;
            return SaveAs4(PathName, 0, 0, ref e, ref w) ? 0 : 1;
        }

        public bool Save3(int options, ref int errors, ref int warnings)
        {
            if (PathName == "") { errors = 1; return false; }
            return SaveAs4(PathName, 0, options, ref errors, ref warnings);
        }
    }

    public interface IPartDoc
    {
        object CreateFeatureFromBody3(object body, bool makeRefSurface, int options);
    }

    public class PartDoc : ModelDoc2, IPartDoc
    {
        internal readonly Dictionary<string, Entity> EntityNames = new Dictionary<string, Entity>(StringComparer.OrdinalIgnoreCase);

        internal PartDoc(SldWorks app, string title) : base(app, (int)swDocumentTypes_e.swDocPART, title) { }

        /// <summary>
        /// bodyType and visibleOnly are ignored, so every body is returned, whereas SolidWorks
        /// returns only bodies of the requested type and, when visibleOnly is true, only the
        /// visible ones.
        /// </summary>
        public object GetBodies2(int bodyType, bool visibleOnly)
        {
            return Bodies.Count == 0 ? null : Bodies.Cast<object>().ToArray();
        }

        public object GetPartBox(bool noUpdate)
        {
            return Geometry2D.Box(Bodies.SelectMany(b => b.Faces).SelectMany(f => f.Edges).SelectMany(e => e.Curve.Points()));
        }

        /// <summary>Makes a feature of a body built with the modeler.</summary>
        public object CreateFeatureFromBody3(object body, bool makeRefSurface, int options)
        {
            var b = body as Body2;
            if (b == null) return null;
            var f = AddFeature(NextName(makeRefSurface ? "Surface-Imported" : "Imported"), makeRefSurface ? "RefSurface" : "BaseBody");
            f.Body = b;
            RebuildBodies();
            return f;
        }

        public bool SetEntityName(object entity, string name)
        {
            var e = entity as Entity;
            if (e == null || EntityNames.ContainsKey(name)) return false;
            EntityNames[name] = e;
            return true;
        }

        public bool DeleteEntityName(object entity)
        {
            var key = EntityNames.FirstOrDefault(p => p.Value == entity).Key;
            return key != null && EntityNames.Remove(key);
        }

        public object GetEntityByName(string name, int entityType)
        {
            Entity e;
            return EntityNames.TryGetValue(name, out e) ? e : null;
        }
    }

    public class AssemblyDoc : ModelDoc2
    {
        internal readonly List<Component2> Components = new List<Component2>();
        internal ModelDoc2 EditedPart;

        internal AssemblyDoc(SldWorks app, string title) : base(app, (int)swDocumentTypes_e.swDocASSEMBLY, title) { }

        /// <summary>Inserts each named document with its transform (16 values a component).</summary>
        public object AddComponents3(object names, object transforms, object configurations)
        {
            var n = names as Array;
            if (n == null) return null;
            var t = transforms as Array;
            var cfg = configurations as Array;
            var added = new List<object>();
            int i = 0;
            foreach (var o in n)
            {
                var data = new double[16];
                if (t != null)
                    for (int k = 0; k < 16 && i * 16 + k < t.Length; k++) data[k] = Convert.ToDouble(t.GetValue(t.GetLowerBound(0) + i * 16 + k));
                else data = MathHelp.Identity();
                string config = cfg != null && i < cfg.Length ? Convert.ToString(cfg.GetValue(cfg.GetLowerBound(0) + i)) : "";
                var c = Insert(Convert.ToString(o), config, data);
                if (c != null) added.Add(c);
                i++;
            }
            RebuildBodies();
            return added.ToArray();
        }

        public object AddComponents(object names, object transforms) { return AddComponents3(names, transforms, null); }

        public object AddComponent5(string path, int configOption, string newConfigName, bool useConfigForPartReferences, string existingConfigName, double x, double y, double z)
        {
            var data = MathHelp.Identity();
            data[9] = x; data[10] = y; data[11] = z;
            return Insert(path, existingConfigName, data);
        }

        internal Component2 Insert(string path, string configuration, double[] transform)
        {
            var model = App.OpenOrCreate(path);
            if (model == null) return null;
            string stem = Path.GetFileNameWithoutExtension(path);
            int n = 1;
            while (Components.Any(c => string.Equals(c.Name2, stem + "-" + n, StringComparison.OrdinalIgnoreCase))) n++;
            var comp = new Component2(this, model, stem + "-" + n)
            {
                ReferencedConfiguration = string.IsNullOrEmpty(configuration) ? model.Active.Name : configuration,
                Data = transform.Length == 16 ? (double[])transform.Clone() : MathHelp.Identity()
            };
            if (comp.Data[12] == 0) comp.Data[12] = 1;
            Components.Add(comp);
            Dirty = true;
            return comp;
        }

        public object GetComponents(bool topLevelOnly)
        {
            var list = new List<Component2>();
            foreach (var c in Components.Where(c => !c.Removed))
            {
                list.Add(c);
                if (!topLevelOnly && c.Model is AssemblyDoc sub) list.AddRange(((object[])sub.GetComponents(false)).Cast<Component2>());
            }
            return list.Cast<object>().ToArray();
        }

        public object GetComponentByName(string name)
        {
            return Components.FirstOrDefault(c => !c.Removed && (string.Equals(c.Name2, name, StringComparison.OrdinalIgnoreCase)
                || string.Equals(c.Model.PathName, name, StringComparison.OrdinalIgnoreCase)));
        }

        /// <summary>Fixes the selected components in place.</summary>
        public void FixComponent()
        {
            foreach (var c in Selection.Items.Select(i => i.Object).OfType<Component2>()) c.Fixed = true;
        }
    }

    public interface IComponent2
    {
        string ReferencedConfiguration { get; set; }
    }

    /// <summary>A document placed in an assembly with a transform.</summary>
    public class Component2 : Entity, IComponent2
    {
        internal readonly AssemblyDoc Parent;
        internal readonly ModelDoc2 Model;
        internal double[] Data = MathHelp.Identity();
        internal int State = (int)swComponentSuppressionState_e.swComponentFullyResolved;
        internal bool Fixed;
        internal bool Removed;
        private string name;

        internal Component2(AssemblyDoc parent, ModelDoc2 model, string name)
        {
            Parent = parent; Model = model; this.name = name; Owner = parent;
        }

        public string Name { get { return name; } set { name = value; } }
        public string Name2 { get { return name; } set { name = value; } }
        public string ComponentReference { get; set; } = "";
        public string ReferencedConfiguration { get; set; } = "";

        public MathTransform Transform2
        {
            get { return new MathTransform(Data); }
            set { if (value != null) { Data = (double[])value.Data.Clone(); Parent.Dirty = true; } }
        }

        public object GetModelDoc() { return IsSuppressed() ? null : Model; }
        public object GetModelDoc2() { return IsSuppressed() ? null : Model; }
        public string GetPathName() { return Model.PathName != "" ? Model.PathName : Model.Title; }
        public object FirstFeature() { return Model.FirstFeature(); }
        public object FeatureByName(string featureName) { return Model.FindFeature(featureName); }
        public object GetConfigurationNames() { return Model.GetConfigurationNames(); }

        public object GetChildren()
        {
            var sub = Model as AssemblyDoc;
            return sub == null ? new object[0] : sub.Components.Where(c => !c.Removed).Cast<object>().ToArray();
        }

        /// <summary>The model's bodies carried into the assembly by the transform.</summary>
        public object GetBodies2(int bodyType)
        {
            // bodyType is ignored and every body of the model is carried over, whereas SolidWorks
            // returns only bodies of the requested type.
            if (IsSuppressed()) return null;
            var t = new MathTransform(Data);
            var list = new List<object>();
            foreach (var b in Model.Bodies)
            {
                var copy = new Body2 { Sheet = b.Sheet, Volume = b.Volume, Name = b.Name, Feature = b.Feature };
                foreach (var f in b.Faces)
                {
                    var s = Moved(f.Surface, t);
                    copy.AddFace(new Face2(s, f.Edges.Select(e => Moved(e.Curve, t))));
                }
                copy.SetOwner(Parent);
                list.Add(copy);
            }
            return list.Count == 0 ? null : list.ToArray();
        }

        private static Curve Moved(Curve c, MathTransform t)
        {
            var r = (Curve)c.CreateTrimmedCurve2(c.StartPoint[0], c.StartPoint[1], c.StartPoint[2], c.EndPoint[0], c.EndPoint[1], c.EndPoint[2]);
            r.T0 = c.T0; r.T1 = c.T1;
            r.Root = MathHelp.Apply(t.Data, c.Root, true);
            r.Dir = MathHelp.Apply(t.Data, c.Dir, false);
            r.U = MathHelp.Apply(t.Data, c.U, false);
            return r;
        }

        private static Surface Moved(Surface s, MathTransform t)
        {
            return new Surface
            {
                Root = MathHelp.Apply(t.Data, s.Root, true),
                Normal = MathHelp.Apply(t.Data, s.Normal, false),
                XAxis = MathHelp.Apply(t.Data, s.XAxis, false),
                SweptCurve = s.SweptCurve == null ? null : Moved(s.SweptCurve, t),
                SweepVector = s.SweepVector == null ? null : MathHelp.Apply(t.Data, s.SweepVector, false)
            };
        }

        public object GetBox(bool includeRefGeometry, bool tight)
        {
            var bodies = GetBodies2(0) as object[];
            if (bodies == null) return new double[6];
            return Geometry2D.Box(bodies.Cast<Body>().SelectMany(b => b.Faces).SelectMany(f => f.Edges).SelectMany(e => e.Curve.Points()));
        }

        public int GetSuppression() { return State; }
        public bool IsSuppressed() { return State == (int)swComponentSuppressionState_e.swComponentSuppressed; }

        public int SetSuppression2(int state)
        {
            State = state;
            Parent.Dirty = true;
            return 1;
        }

        public bool Select2(bool append, int mark) { return Parent.Selection.Add(this, append, swSelectType_e.swSelCOMPONENTS, mark); }
        internal override swSelectType_e SelectionType() { return swSelectType_e.swSelCOMPONENTS; }
    }
}
