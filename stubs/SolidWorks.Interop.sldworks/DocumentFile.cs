// Stand-in for the CAD host's main interop assembly: a document saved as a plain text file that lists it, and read back.
// One record a line, fields separated by tabs: TYPE, TITLE, HISTORY, UNITS, MATERIAL, PLMID, CONFIG, PROP,
// COMPONENT, FEATURE (then its SKETCH/SEG/POINT/EXTRUDE/CSYS/PLANE/ATTR/HOLE/COLOR/BODY/FACE/EDGE lines), NOTE.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;

namespace SolidWorks.Interop.sldworks
{
    /// <summary>
    /// Saves a document as UTF-8 text, one tab-separated record per line after a fixed header, and
    /// loads such text back into a document. Fields are escaped so tabs, backslashes and line
    /// breaks survive the split, and numbers use invariant round-trip formatting. Write keeps the
    /// file's earlier HISTORY entries, adds one, and omits the origin and the three default planes.
    /// ReadInto depends on record order: detail records apply to the last FEATURE, FACE to the last
    /// BODY and EDGE to the last FACE. Owners and parents are resolved by name after every record
    /// is read, then bodies are rebuilt and the document marked unchanged.
    /// </summary>
    internal static class DocumentFile
    {
        private const string Header = "# CAD document";
        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        private static string Esc(string s)
        {
            return (s ?? "").Replace("\\", "\\\\").Replace("\t", "\\t").Replace("\r", "\\r").Replace("\n", "\\n");
        }

        private static string Unesc(string s)
        {
            var b = new StringBuilder();
            for (int i = 0; i < s.Length; i++)
            {
                if (s[i] == '\\' && i + 1 < s.Length)
                {
                    char c = s[++i];
                    b.Append(c == 't' ? '\t' : c == 'n' ? '\n' : c == 'r' ? '\r' : c);
                }
                else b.Append(s[i]);
            }
            return b.ToString();
        }

        private static string Nums(IEnumerable<double> v) { return string.Join(",", v.Select(x => x.ToString("R", Inv))); }
        private static double[] ParseNums(string s) { return s.Length == 0 ? new double[0] : s.Split(',').Select(x => double.Parse(x, Inv)).ToArray(); }
        private static string D(double v) { return v.ToString("R", Inv); }
        private static double P(string s) { return double.Parse(s, Inv); }

        private static string CurveText(Curve c)
        {
            return (c.Circle ? "C" : "L") + ";" + Nums(c.Root) + ";" + Nums(c.Dir) + ";" + D(c.Radius) + ";" + Nums(c.U) + ";" + D(c.T0) + ";" + D(c.T1);
        }

        private static Curve ParseCurve(string s)
        {
            var p = s.Split(';');
            return new Curve { Circle = p[0] == "C", Root = ParseNums(p[1]), Dir = ParseNums(p[2]), Radius = P(p[3]), U = ParseNums(p[4]), T0 = P(p[5]), T1 = P(p[6]) };
        }

        private static string Line(params object[] fields) { return string.Join("\t", fields.Select(f => f is double d ? D(d) : Esc(Convert.ToString(f, Inv)))); }

        public static void Write(ModelDoc2 doc, string path)
        {
            var history = File.Exists(path) ? ReadHistory(path) : new List<string>();
            history.Add(SldWorks.Revision.Replace(".", "") + "[" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", Inv) + "]");
            var lines = new List<string> { Header };
            lines.Add(Line("TYPE", doc.DocType));
            lines.Add(Line("TITLE", Path.GetFileName(path)));
            foreach (var h in history) lines.Add(Line("HISTORY", h));
            lines.Add(Line("UNITS", doc.Units));
            lines.Add(Line("MATERIAL", Nums(doc.Material)));
            lines.Add(Line("PLMID", doc.PLMID));
            foreach (var c in doc.Configurations)
                lines.Add(Line(new object[] { "CONFIG", c.Id, c.Name, c == doc.Active ? 1 : 0 }.Concat(c.Parameters.Select(p => (object)(p.Key + "=" + p.Value))).ToArray()));
            foreach (var cfg in doc.CustomProps)
                foreach (var p in cfg.Value)
                    lines.Add(Line("PROP", cfg.Key, p.Key, p.Value.Type, p.Value.Value));
            if (doc is AssemblyDoc asm)
                foreach (var c in asm.Components.Where(x => !x.Removed))
                    lines.Add(Line("COMPONENT", c.GetPathName(), c.Name2, c.ReferencedConfiguration, c.ComponentReference, c.State, c.Fixed ? 1 : 0, Nums(c.Data)));
            foreach (var f in doc.AllFeatures())
            {
                if (f.Name == "Origin" || f.TypeName == "RefPlane" && new[] { "Front Plane", "Top Plane", "Right Plane" }.Contains(f.Name)) continue;
                lines.Add(Line("FEATURE", f.Name, f.TypeName, f.Suppressed ? 1 : 0, f.OwnerFeature?.Name ?? "", string.Join("|", f.Parents.Select(x => x.Name))));
                if (f.Color != null) lines.Add(Line("COLOR", Nums(f.Color)));
                if (f.Specific is Sketch s)
                {
                    lines.Add(Line("SKETCH", s.Id, s.Is3D ? 1 : 0, s.Blanked ? 1 : 0, Nums(s.Plane)));
                    foreach (var seg in s.Segments) lines.Add(Line("SEG", seg is SketchArc ? "A" : "L", seg.Id, seg.SegmentName, seg.Construction ? 1 : 0, CurveText(seg.Curve)));
                    foreach (var pt in s.Points) lines.Add(Line("POINT", pt.X, pt.Y, pt.Z));
                    foreach (var r in s.Relations) lines.Add(Line("RELATION", r));
                }
                if (f.Definition is IExtrudeFeatureData2 e)
                    lines.Add(Line("EXTRUDE", e.Forward ? 1 : 0, e.Depth, e.Offset, e.Thin ? 1 : 0, e.ThinWall, e.Cut ? 1 : 0, e.ThroughAll ? 1 : 0));
                if (f.Definition is CoordinateSystemFeatureData cs) lines.Add(Line("CSYS", Nums(cs.Data)));
                if (f.Definition is double[] plane) lines.Add(Line("PLANE", Nums(plane)));
                if (f.Definition is WizardHoleFeatureData2 h)
                    lines.Add(Line(new object[] { "HOLE", h.Type, h.Diameter }.Concat(h.Points.Select(p => (object)Nums(new[] { p.X, p.Y, p.Z }))).ToArray()));
                if (f.Specific is Attribute a)
                {
                    string owner = a.OwnerEntity is Component2 oc ? "COMPONENT:" + oc.Name2 : "";
                    lines.Add(Line(new object[] { "ATTR", a.Definition.Name, owner }.Concat(a.Values.Select(v => (object)(v.Key + "=" + v.Value.Value))).ToArray()));
                }
                if (f.Body != null && !(f.Definition is IExtrudeFeatureData2))
                {
                    lines.Add(Line("BODY", f.Body.Sheet ? 1 : 0, f.Body.Volume));
                    foreach (var face in f.Body.Faces)
                    {
                        var sf = face.Surface;
                        lines.Add(Line("FACE", Nums(sf.Root), Nums(sf.Normal), Nums(sf.XAxis), sf.SweptCurve == null ? "" : CurveText(sf.SweptCurve), sf.SweepVector == null ? "" : Nums(sf.SweepVector)));
                        foreach (var edge in face.Edges) lines.Add(Line("EDGE", CurveText(edge.Curve)));
                    }
                }
            }
            foreach (var n in doc.Notes)
                lines.Add(Line("NOTE", n.Text, Nums(n.Annotation.Position), n.Annotation.Format.CharHeight, n.Annotation.Format.LineLength, n.Justification));
            File.WriteAllLines(path, lines, Encoding.UTF8);
        }

        private static List<string[]> Records(string path)
        {
            var lines = File.ReadAllLines(path, Encoding.UTF8);
            if (lines.Length == 0 || lines[0] != Header) throw new InvalidDataException("Not a document file: " + path);
            return lines.Skip(1).Where(l => l.Length > 0).Select(l => l.Split('\t').Select(Unesc).ToArray()).ToList();
        }

        public static int? ReadType(string path)
        {
            try
            {
                var t = Records(path).FirstOrDefault(r => r[0] == "TYPE");
                return t == null ? (int?)null : int.Parse(t[1], Inv);
            }
            catch (Exception) { return null; }
        }

        public static string ReadPLMID(string path)
        {
            try { return Records(path).FirstOrDefault(r => r[0] == "PLMID")?.ElementAtOrDefault(1) ?? ""; }
            catch (Exception) { return ""; }
        }

        /// <summary>Sets the file's PLMID record, the rest of the file as it is (a file of another kind is left alone).</summary>
        public static void WritePLMID(string path, string id)
        {
            if (ReadType(path) == null) return;
            var lines = File.ReadAllLines(path, Encoding.UTF8).Where(l => !l.StartsWith("PLMID\t")).ToList();
            lines.Insert(1, Line("PLMID", id));
            File.WriteAllLines(path, lines, Encoding.UTF8);
        }

        public static List<string> ReadHistory(string path)
        {
            try { return Records(path).Where(r => r[0] == "HISTORY").Select(r => r[1]).ToList(); }
            catch (Exception) { return new List<string>(); }
        }

        /// <summary>Reads the file's contents into the document (a template gives only its settings, properties and features).</summary>
        public static void ReadInto(ModelDoc2 doc, string path, bool whole)
        {
            var records = Records(path);
            Feature feat = null;
            Body2 body = null;
            Face2 face = null;
            var owners = new Dictionary<Feature, string>();
            var parents = new Dictionary<Feature, string>();
            bool configsRead = false;
            foreach (var r in records)
            {
                switch (r[0])
                {
                    case "TITLE": if (whole) doc.Title = r[1]; break;
                    case "UNITS": doc.Units = int.Parse(r[1], Inv); break;
                    case "MATERIAL": doc.Material = ParseNums(r[1]); break;
                    case "PLMID": if (whole) doc.PLMID = r[1]; break;
                    case "CONFIG":
                        if (!configsRead) { doc.Configurations.Clear(); configsRead = true; }
                        var cfg = new Configuration(doc, r[2], int.Parse(r[1], Inv));
                        foreach (var kv in r.Skip(4)) { int i = kv.IndexOf('='); if (i > 0) cfg.Parameters[kv.Substring(0, i)] = kv.Substring(i + 1); }
                        doc.Configurations.Add(cfg);
                        if (r[3] == "1") doc.Active = cfg;
                        break;
                    case "PROP":
                        doc.Props(r[1])[r[2]] = new CustomValue { Type = int.Parse(r[3], Inv), Value = r[4] };
                        break;
                    case "COMPONENT":
                        if (!whole || !(doc is AssemblyDoc asm)) break;
                        var comp = asm.Insert(r[1], r[3], ParseNums(r[7]));
                        if (comp == null) break;
                        comp.Name2 = r[2];
                        comp.ComponentReference = r[4];
                        comp.State = int.Parse(r[5], Inv);
                        comp.Fixed = r[6] == "1";
                        break;
                    case "FEATURE":
                        feat = r[2] == "ProfileFeature" || r[2] == "3DProfileFeature" ? new Sketch(doc, r[1], r[2]) : new Feature(doc, r[1], r[2]);
                        feat.Suppressed = r[3] == "1";
                        if (r[4] != "") owners[feat] = r[4]; else doc.Features.Add(feat);
                        if (r[5] != "") parents[feat] = r[5];
                        body = null;
                        break;
                    case "COLOR": feat.Color = ParseNums(r[1]); break;
                    case "SKETCH":
                    {
                        var s = (Sketch)feat;
                        s.Id = int.Parse(r[1], Inv); s.Is3D = r[2] == "1"; s.Blanked = r[3] == "1"; s.Plane = ParseNums(r[4]);
                        break;
                    }
                    case "SEG":
                    {
                        var s = (Sketch)feat.Specific;
                        SketchSegment seg = r[1] == "A" ? (SketchSegment)new SketchArc() : new SketchLine();
                        seg.Id = int.Parse(r[2], Inv); seg.SegmentName = r[3]; seg.Construction = r[4] == "1";
                        seg.Curve = ParseCurve(r[5]); seg.Sketch = s; seg.Owner = doc;
                        s.Segments.Add(seg);
                        break;
                    }
                    case "POINT":
                    {
                        var s = (Sketch)feat.Specific;
                        s.Points.Add(new SketchPoint { X = P(r[1]), Y = P(r[2]), Z = P(r[3]), Sketch = s, Owner = doc });
                        break;
                    }
                    case "RELATION": ((Sketch)feat.Specific).Relations.Add(r[1]); break;
                    case "EXTRUDE":
                        feat.Definition = new IExtrudeFeatureData2 { Forward = r[1] == "1", Depth = P(r[2]), Offset = P(r[3]), Thin = r[4] == "1", ThinWall = P(r[5]), Cut = r[6] == "1", ThroughAll = r[7] == "1" };
                        break;
                    case "CSYS": feat.Definition = new CoordinateSystemFeatureData { Data = ParseNums(r[1]) }; break;
                    case "PLANE": feat.Definition = ParseNums(r[1]); break;
                    case "HOLE":
                    {
                        var h = new WizardHoleFeatureData2 { Type = int.Parse(r[1], Inv), Diameter = P(r[2]) };
                        foreach (var p in r.Skip(3)) { var v = ParseNums(p); h.Points.Add(new SketchPoint { X = v[0], Y = v[1], Z = v[2], Owner = doc }); }
                        feat.Definition = h;
                        break;
                    }
                    case "ATTR":
                    {
                        var def = (AttributeDef)doc.App.DefineAttribute(r[1]);
                        foreach (var kv in r.Skip(3))
                        {
                            int i = kv.IndexOf('=');
                            if (i > 0 && !def.ParameterNames.Contains(kv.Substring(0, i))) { def.ParameterNames.Add(kv.Substring(0, i)); def.Defaults[kv.Substring(0, i)] = ""; }
                        }
                        def.Registered = true;
                        var att = new Attribute(def, feat.Name) { Feature = feat };
                        foreach (var kv in r.Skip(3)) { int i = kv.IndexOf('='); if (i > 0) att.Values[kv.Substring(0, i)].Value = kv.Substring(i + 1); }
                        if (r[2].StartsWith("COMPONENT:") && doc is AssemblyDoc a2)
                        {
                            var oc = a2.Components.FirstOrDefault(c => c.Name2 == r[2].Substring(10));
                            if (oc != null) { att.OwnerEntity = oc; oc.Attributes.Add(att); }
                        }
                        feat.Specific = att;
                        break;
                    }
                    case "BODY":
                        body = new Body2 { Sheet = r[1] == "1", Volume = P(r[2]), Feature = feat };
                        feat.Body = body;
                        break;
                    case "FACE":
                    {
                        var sf = new Surface { Root = ParseNums(r[1]), Normal = ParseNums(r[2]), XAxis = ParseNums(r[3]) };
                        if (r[4] != "") { sf.SweptCurve = ParseCurve(r[4]); sf.SweepVector = ParseNums(r[5]); }
                        face = new Face2(sf, new Curve[0]);
                        body.AddFace(face);
                        break;
                    }
                    case "EDGE": face.Edges.Add(new Edge(ParseCurve(r[1]))); break;
                    case "NOTE":
                    {
                        var n = (Note)doc.InsertNote(r[1]);
                        n.Annotation.Position = ParseNums(r[2]);
                        n.Annotation.Format.CharHeight = P(r[3]);
                        n.Annotation.Format.LineLength = P(r[4]);
                        n.Justification = int.Parse(r[5], Inv);
                        break;
                    }
                }
            }
            foreach (var o in owners)
            {
                var owner = doc.FindFeature(o.Value);
                if (owner == null) { doc.Features.Add(o.Key); continue; }
                o.Key.OwnerFeature = owner;
                owner.Subs.Add(o.Key);
            }
            foreach (var p in parents)
                foreach (var n in p.Value.Split('|'))
                {
                    var parent = doc.FindFeature(n);
                    if (parent != null) p.Key.Parents.Add(parent);
                }
            doc.RebuildBodies();
            doc.Dirty = false;
        }
    }
}
