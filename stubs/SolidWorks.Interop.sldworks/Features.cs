// Stand-in for the CAD host's main interop assembly: features, sketches and their segments, feature data.
using System;
using System.Collections.Generic;
using System.Linq;
using SolidWorks.Interop.swconst;

namespace SolidWorks.Interop.sldworks
{
    /// <summary>One feature of a document: its type name, parameters (definition), sub-features and the body it made.</summary>
    public class Feature : Entity
    {
        private string name;
        // As in the host, a name another feature of the document holds is refused.
        public string Name
        {
            get { return name; }
            set { var other = Owner?.FindFeature(value); if (other == null || other == this) name = value; }
        }
        internal string TypeName;
        internal object Definition;
        internal object Specific;
        internal readonly List<Feature> Subs = new List<Feature>();
        internal readonly List<Feature> Parents = new List<Feature>();
        internal Feature OwnerFeature;
        internal bool Suppressed;
        internal Body2 Body;
        internal double[] Color;
        internal bool RolledBack;
        /// <summary>Once deleted, the feature that followed it: a walk of the features goes on there.</summary>
        internal Feature Follower;
        private int subCursor;

        internal Feature(ModelDoc2 owner, string name, string typeName)
        {
            Owner = owner; this.name = name; TypeName = typeName;
        }

        public string GetTypeName() { return TypeName; }
        public string GetTypeName2() { return TypeName; }
        public object GetSpecificFeature2() { return Specific ?? this; }
        public object GetDefinition() { return Definition; }

        /// <summary>Takes the changed parameters and rebuilds what the feature made.</summary>
        public bool ModifyDefinition(object definition, object topDoc, object component)
        {
            if (definition == null) return false;
            Definition = definition;
            Owner?.RebuildBodies();
            return true;
        }

        public object GetFirstSubFeature() { subCursor = 0; return Subs.Count > 0 ? Subs[0] : null; }
        /// <summary>
        /// In this stub the parent feature keeps the cursor, so the walk goes on by calling this on
        /// the parent again. SolidWorks asks the next sub-feature of the current sub-feature; here
        /// that call would instead read that sub-feature's own sub-features.
        /// </summary>
        public object GetNextSubFeature() { subCursor++; return subCursor < Subs.Count ? Subs[subCursor] : null; }

        public object GetNextFeature()
        {
            if (Owner == null) return null;
            var list = OwnerFeature != null ? OwnerFeature.Subs : Owner.Features;
            int i = list.IndexOf(this);
            if (i < 0) return Follower == null || list.Contains(Follower) ? Follower : Follower.GetNextFeature();
            return i + 1 < list.Count ? list[i + 1] : null;
        }

        public object GetOwnerFeature() { return OwnerFeature; }
        public object GetParents() { return Parents.Count == 0 ? null : Parents.Cast<object>().ToArray(); }

        public object GetChildren()
        {
            var children = Owner == null ? new List<Feature>() : Owner.AllFeatures().Where(f => f.Parents.Contains(this)).ToList();
            return children.Count == 0 ? null : children.Cast<object>().ToArray();
        }

        public int IGetChildCount() { var c = GetChildren() as object[]; return c == null ? 0 : c.Length; }
        public int IGetParentCount() { return Parents.Count; }

        public bool IsSuppressed() { return Suppressed; }

        public bool SetSuppression(int action)
        {
            Suppressed = action == (int)swFeatureSuppressionAction_e.swSuppressFeature;
            return true;
        }

        public object GetFaces() { return Body == null ? null : Body.Faces.Cast<object>().ToArray(); }
        public int GetFaceCount() { return Body == null ? 0 : Body.Faces.Count; }

        public bool GetBox(ref object box)
        {
            if (Body == null) return false;
            box = Body.GetBodyBox();
            return true;
        }

        public bool Select2(bool append, int mark) { return Owner != null && Owner.Selection.Add(this, append, SelectionType(), mark); }

        internal override swSelectType_e SelectionType()
        {
            switch (TypeName)
            {
                case "ProfileFeature": case "3DProfileFeature": return swSelectType_e.swSelSKETCHES;
                case "CoordSys": return swSelectType_e.swSelCOORDSYS;
                default: return swSelectType_e.swSelBODYFEATURES;
            }
        }
    }

    /// <summary>A sketch feature: its lines, arcs and points, in model space, and the plane it was drawn on.</summary>
    public class Sketch : Feature
    {
        internal Sketch(ModelDoc2 owner, string name, string typeName) : base(owner, name, typeName) { Specific = this; }

        internal readonly List<SketchBlockInstance> Blocks = new List<SketchBlockInstance>();
        public object GetSketchBlockInstances() { return Blocks.Count == 0 ? null : Blocks.Cast<object>().ToArray(); }

        internal readonly List<SketchSegment> Segments = new List<SketchSegment>();
        internal readonly List<SketchPoint> Points = new List<SketchPoint>();
        internal Feature Feature { get { return this; } set { } }
        internal bool Is3D;
        internal bool Blanked;
        internal readonly List<string> Relations = new List<string>();
        internal int Id;
        internal double[] Plane = MathHelp.Identity();

        public int GetArcCount() { return Segments.Count(s => s is SketchArc); }
        public object GetSketchSegments() { return Segments.Cast<object>().ToArray(); }
        public object GetSketchPoints2() { return Points.Cast<object>().ToArray(); }
        public object ModelToSketchTransform { get { return new MathTransform(Plane).Inverse(); } }

        internal List<Curve> Profile() { return Segments.Where(s => !s.Construction).Select(s => s.Curve).ToList(); }
    }

    public class SketchSegment : Entity
    {
        internal Sketch Sketch;
        internal Curve Curve;
        internal int Id;
        internal string SegmentName;
        internal bool Construction;

        public bool ConstructionGeometry { get { return Construction; } set { Construction = value; } }
        public object GetID() { return new[] { Sketch == null ? 0 : Sketch.Id, Id }; }
        public string GetName() { return SegmentName; }
        public object GetCurve() { return Curve; }
        public object GetSketch() { return Sketch; }
        internal override swSelectType_e SelectionType() { return swSelectType_e.swSelEDGES; }
    }

    public class SketchLine : SketchSegment { }

    public class SketchArc : SketchSegment
    {
        public object GetCenterPoint2() { return new SketchPoint { X = Curve.Root[0], Y = Curve.Root[1], Z = Curve.Root[2], Sketch = Sketch }; }
        public double GetRadius() { return Curve.Radius; }
    }

    public class SketchPoint : Entity
    {
        internal Sketch Sketch;
        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
        public object GetSketch() { return Sketch; }
    }

    public class SketchBlockDefinition
    {
        internal readonly List<SketchSegment> Segments = new List<SketchSegment>();
        public int GetArcCount() { return Segments.Count(s => s is SketchArc); }
        public object GetArcs() { return Segments.OfType<SketchArc>().Cast<object>().ToArray(); }
    }

    public class SketchBlockInstance
    {
        internal Sketch Owner;
        internal SketchBlockDefinition Block = new SketchBlockDefinition();
        internal double[] Transform = MathHelp.Identity();
        public object Definition { get { return Block; } }
        public object GetSketch() { return Owner; }
        public object BlockToSketchTransform { get { return new MathTransform(Transform); } }
    }

    /// <summary>Parameters of an extrusion or cut: direction, end condition and depth.</summary>
    public class IExtrudeFeatureData2
    {
        internal bool Forward = true;
        internal double Depth;
        internal bool ThroughAll;
        internal double Offset;
        internal bool Thin;
        internal double ThinWall;
        internal bool Cut;
        private bool accessed;

        public bool AccessSelections(object topDoc, object component) { accessed = true; return true; }
        public void ReleaseSelectionAccess() { accessed = false; }
        /// <summary>
        /// Only the first direction is kept in this stub: a depth set for the reverse direction is
        /// dropped and reads back as 0. SolidWorks keeps a depth for each direction.
        /// </summary>
        public void SetDepth(bool forward, double depth) { if (forward) Depth = depth; }
        public double GetDepth(bool forward) { return forward ? Depth : 0; }
    }

    public class ISimpleFilletFeatureData2
    {
        public double DefaultRadius { get; set; }
    }

    public class IChamferFeatureData2
    {
        public double EdgeChamferDistance { get; set; }
    }

    public class WizardHoleFeatureData2
    {
        public double ThruHoleDiameter { get; set; }
        public double TapDrillDiameter { get; set; }
        public double NearCounterSinkDiameter { get; set; }
        public double CounterBoreDiameter { get; set; }
        internal readonly List<SketchPoint> Points = new List<SketchPoint>();
        public int Type { get; set; }
        public double Diameter { get; set; }
        public object GetSketchPoints() { return Points.Cast<object>().ToArray(); }
    }

    /// <summary>A coordinate system; its transform is given in its part's own space, also when the part is placed in an assembly.</summary>
    public class CoordinateSystemFeatureData
    {
        internal double[] Data = MathHelp.Identity();
        public object Transform { get { return new MathTransform(Data); } }
        public void ReleaseSelectionAccess() { }
    }

    /// <summary>A pattern: one transform per copy, some copies skipped.</summary>
    public class PatternFeatureData
    {
        internal readonly List<double[]> Transforms = new List<double[]>();
        internal readonly List<int> Skipped = new List<int>();
        public int GetSkippedItemCount() { return Skipped.Count; }
        public int IGetSkippedItemArray() { return Skipped.Count > 0 ? Skipped[0] : 0; }
        public object GetSkippedItemArray() { return Skipped.ToArray(); }
        public object GetTransform(int index) { return index >= 0 && index < Transforms.Count ? new MathTransform(Transforms[index]) : null; }
        public bool PropagateVisualProperty { get; set; }
    }

    public class LinearPatternFeatureData : PatternFeatureData { }
    public class CircularPatternFeatureData : PatternFeatureData { }
    public class CurveDrivenPatternFeatureData : PatternFeatureData { }
    public class SketchPatternFeatureData : PatternFeatureData { }

    public class TablePatternFeatureData : PatternFeatureData
    {
        internal readonly List<double> PointList = new List<double>();
        public int GetPointCount() { return PointList.Count / 2; }
        public object PointArray { get { return PointList.ToArray(); } }
        public bool UseCentroid { get; set; }
    }

    /// <summary>The definition of a kind of attribute: its name and parameters.</summary>
    public class AttributeDef
    {
        internal string Name;
        internal readonly List<string> ParameterNames = new List<string>();
        internal readonly Dictionary<string, string> Defaults = new Dictionary<string, string>();
        internal bool Registered;

        /// <summary>
        /// The type and default value are ignored here, so every parameter starts as an empty
        /// string. SolidWorks gives the parameter the type and default that are passed.
        /// </summary>
        public bool AddParameter(string name, int type, double defaultValue, object options)
        {
            if (Registered || ParameterNames.Contains(name)) return false;
            ParameterNames.Add(name);
            Defaults[name] = "";
            return true;
        }

        public bool AddParameter(string name, swParamType_e type, double defaultValue, object options)
        {
            return AddParameter(name, (int)type, defaultValue, options);
        }

        public bool Register() { Registered = true; return true; }

        /// <summary>Puts an attribute of this definition on an entity (or on the document when none is given).</summary>
        public object CreateInstance5(object ownerDoc, object ownerObj, string name, int options, int configurationOption)
        {
            var doc = ownerDoc as ModelDoc2;
            if (!Registered || doc == null) return null;
            var att = new Attribute(this, name);
            var feat = doc.AddFeature(name, "Attribute");
            feat.Specific = att;
            att.Feature = feat;
            att.OwnerEntity = ownerObj;
            if (ownerObj is Entity e) e.Attributes.Add(att);
            else if (ownerObj is Component2 c) c.Attributes.Add(att);
            return att;
        }
    }

    public class Attribute
    {
        internal readonly AttributeDef Definition;
        internal readonly string Name;
        internal readonly Dictionary<string, Parameter> Values = new Dictionary<string, Parameter>();
        internal Feature Feature;
        internal object OwnerEntity;

        internal Attribute(AttributeDef def, string name)
        {
            Definition = def; Name = name;
            foreach (var p in def.ParameterNames) Values[p] = new Parameter { Name = p, Value = def.Defaults[p] };
        }

        public object GetDefinition() { return Definition; }
        public object GetParameter(string name) { Parameter p; return Values.TryGetValue(name, out p) ? p : null; }
        public string GetName() { return Name; }

        /// <summary>True when the entity it sits on is in the given state.</summary>
        public bool GetEntityState(int whichState)
        {
            switch ((swAssociatedEntityStates_e)whichState)
            {
                case swAssociatedEntityStates_e.swIsEntityInvalid:
                case swAssociatedEntityStates_e.swIsEntityDeleted:
                    return OwnerEntity == null ? false : (OwnerEntity is Component2 c ? c.Removed : false);
                case swAssociatedEntityStates_e.swIsEntitySuppressed:
                    return OwnerEntity is Component2 cs && cs.IsSuppressed();
                default:
                    return false;
            }
        }

        public bool GetEntityState(swAssociatedEntityStates_e whichState) { return GetEntityState((int)whichState); }
    }

    public class Parameter
    {
        internal string Name;
        internal string Value = "";
        public string GetStringValue() { return Value; }
        /// <summary>
        /// The configuration option and name are ignored in this stub, so the value is the same in
        /// every configuration. SolidWorks applies the value to the configurations these arguments
        /// select.
        /// </summary>
        public bool SetStringValue2(string value, int configurationOption, string configurationName) { Value = value ?? ""; return true; }
        public bool SetStringValue2(string value, swInConfigurationOpts_e configurationOption, string configurationName) { return SetStringValue2(value, (int)configurationOption, configurationName); }
    }

    /// <summary>A note's text and where it stands.</summary>
    public class Note
    {
        internal readonly Annotation Annotation;
        internal string Text;
        internal int Justification;
        internal Note(ModelDoc2 owner, string text) { Text = text; Annotation = new Annotation(owner, this); }
        public object GetAnnotation() { return Annotation; }
        public string GetText() { return Text; }
        public bool SetTextJustification(int justification) { Justification = justification; return true; }
        public bool SetTextJustification(swTextJustification_e justification) { return SetTextJustification((int)justification); }
    }

    public class TextFormat
    {
        public double CharHeight { get; set; } = 0.0035;
        public double LineLength { get; set; }
    }

    public class Annotation : Entity
    {
        internal readonly Note Note;
        internal double[] Position = new double[3];
        internal readonly TextFormat Format = new TextFormat();
        internal int LeaderStyle;

        internal Annotation(ModelDoc2 owner, Note note) { Owner = owner; Note = note; }

        public object GetNext() { return Next(); }
        public object GetNext3() { return Next(); }

        private object Next()
        {
            if (Owner == null) return null;
            int i = Owner.Notes.IndexOf(Note);
            return i >= 0 && i + 1 < Owner.Notes.Count ? Owner.Notes[i + 1].Annotation : null;
        }

        public object GetPosition() { return Position.Clone(); }

        /// <summary>The annotation kind (all annotations here are notes).</summary>
        public new int GetType() { return (int)swAnnotationType_e.swNote; }
        public bool SetPosition(double x, double y, double z) { Position = new[] { x, y, z }; return true; }
        /// <summary>
        /// The index is ignored, so every index gives the note's one format. SolidWorks returns the
        /// format of the given text item of the annotation.
        /// </summary>
        public object GetTextFormat(int index) { return Format; }
        public object GetSpecificAnnotation() { return Note; }
        public bool Select3(bool append, object data) { return Select(append); }

        public bool SetLeader3(int style, int side, bool smart, bool perpendicular, bool multiple, bool allNotes)
        {
            // Only the style is stored; the side, smart, perpendicular and other flags have no
            // effect in this stub. SolidWorks applies them to the leader.
            LeaderStyle = style;
            return true;
        }

        internal override swSelectType_e SelectionType() { return swSelectType_e.swSelNOTES; }
        internal override object SelectionObject() { return Note; }
    }

    public class SelectData
    {
        public int Mark { get; set; }
    }
}
