// Stand-in for the CAD host's main interop assembly: curves, surfaces, bodies, faces, edges and the modeler.
// Bodies are built from what was sketched and extruded: a face per profile side plus the two caps.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using SolidWorks.Interop.swconst;

namespace SolidWorks.Interop.sldworks
{
    /// <summary>A line (root point, unit direction) or a circle (centre, axis, radius), trimmed between two parameters.</summary>
    public class Curve
    {
        internal bool Circle;
        internal double[] Root = new double[3];
        internal double[] Dir = new double[3];   // line direction or circle axis
        internal double Radius;
        internal double[] U = new double[3];     // circle: unit vector to the parameter-0 point
        internal double T0, T1;

        internal static Curve Line(double[] a, double[] b)
        {
            var d = MathHelp.Sub(b, a);
            double len = MathHelp.Length(d);
            return new Curve { Root = (double[])a.Clone(), Dir = len == 0 ? new double[] { 1, 0, 0 } : MathHelp.Mul(d, 1 / len), T0 = 0, T1 = len };
        }

        internal static Curve Arc(double[] centre, double[] axis, double radius, double[] start, double[] end)
        {
            var c = new Curve { Circle = true, Root = (double[])centre.Clone(), Radius = radius };
            double al = MathHelp.Length(axis);
            c.Dir = al == 0 ? new double[] { 0, 0, 1 } : MathHelp.Mul(axis, 1 / al);
            var u = MathHelp.Sub(start, centre);
            double ul = MathHelp.Length(u);
            c.U = ul == 0 ? Perpendicular(c.Dir) : MathHelp.Mul(u, 1 / ul);
            c.T0 = 0;
            c.T1 = c.ParamOf(end);
            if (c.T1 <= 1e-12) c.T1 = 2 * Math.PI;
            return c;
        }

        private static double[] Perpendicular(double[] n)
        {
            var p = Math.Abs(n[0]) < 0.9 ? new double[] { 1, 0, 0 } : new double[] { 0, 1, 0 };
            var c = MathHelp.Cross(n, p);
            return MathHelp.Mul(c, 1 / MathHelp.Length(c));
        }

        internal double[] At(double t)
        {
            if (!Circle) return MathHelp.Add(Root, MathHelp.Mul(Dir, t));
            var v = MathHelp.Cross(Dir, U);
            return MathHelp.Add(Root, MathHelp.Add(MathHelp.Mul(U, Radius * Math.Cos(t)), MathHelp.Mul(v, Radius * Math.Sin(t))));
        }

        internal double ParamOf(double[] p)
        {
            var d = MathHelp.Sub(p, Root);
            if (!Circle) return MathHelp.Dot(d, Dir);
            var v = MathHelp.Cross(Dir, U);
            double a = Math.Atan2(MathHelp.Dot(d, v), MathHelp.Dot(d, U));
            return a < 0 ? a + 2 * Math.PI : a;
        }

        internal double[] StartPoint { get { return At(T0); } }
        internal double[] EndPoint { get { return At(T1); } }
        internal double Length { get { return Circle ? Radius * (T1 - T0) : T1 - T0; } }

        internal Curve Moved(double[] offset)
        {
            var c = (Curve)MemberwiseClone();
            c.Root = MathHelp.Add(Root, offset);
            return c;
        }

        /// <summary>Points along the curve, the ends included.</summary>
        internal List<double[]> Points(int arcSteps = 32)
        {
            var list = new List<double[]>();
            int n = Circle ? Math.Max(2, (int)Math.Ceiling(arcSteps * (T1 - T0) / (2 * Math.PI))) : 1;
            for (int i = 0; i <= n; i++) list.Add(At(T0 + (T1 - T0) * i / n));
            return list;
        }

        public object CircleParams
        {
            get { return Circle ? new[] { Root[0], Root[1], Root[2], Dir[0], Dir[1], Dir[2], Radius } : null; }
        }

        public object LineParams
        {
            get { return Circle ? null : new[] { Root[0], Root[1], Root[2], Dir[0], Dir[1], Dir[2] }; }
        }

        public bool IsCircle() { return Circle; }
        public bool IsBcurve() { return false; }
        public bool IsLine() { return !Circle; }
        public int Identity() { return (int)(Circle ? swCurveTypes_e.CIRCLE_TYPE : swCurveTypes_e.LINE_TYPE); }

        public Curve CreateTrimmedCurve2(double x1, double y1, double z1, double x2, double y2, double z2)
        {
            var c = (Curve)MemberwiseClone();
            c.T0 = ParamOf(new[] { x1, y1, z1 });
            c.T1 = ParamOf(new[] { x2, y2, z2 });
            if (Circle && c.T1 <= c.T0) c.T1 += 2 * Math.PI;
            return c;
        }

        public object Evaluate(double t)
        {
            var p = At(t);
            return new[] { p[0], p[1], p[2], t };
        }

        public object GetClosestPointOn(double x, double y, double z)
        {
            double t = ParamOf(new[] { x, y, z });
            var p = At(t);
            return new[] { p[0], p[1], p[2], t };
        }

        public bool GetEndParams(ref double start, ref double end, ref bool isClosed, ref bool isPeriodic)
        {
            start = T0; end = T1;
            isClosed = Circle && Math.Abs(T1 - T0 - 2 * Math.PI) < 1e-9;
            isPeriodic = Circle;
            return true;
        }

        public object GetTessPts(double chordTolerance, double lengthTolerance, object startPoint, object endPoint)
        {
            // The chord and length tolerances are ignored here. A line always gives just its two
            // end points, and an arc is cut into 32 steps per full turn with at least two.
            // SolidWorks spaces the points to meet the given tolerances.
            var a = MathHelp.ToArray(startPoint, 3);
            var b = MathHelp.ToArray(endPoint, 3);
            double ta = ParamOf(a), tb = ParamOf(b);
            if (Circle && tb <= ta) tb += 2 * Math.PI;
            int n = Circle ? Math.Max(2, (int)Math.Ceiling(32 * (tb - ta) / (2 * Math.PI))) : 1;
            var flat = new List<double>();
            for (int i = 0; i <= n; i++) flat.AddRange(At(ta + (tb - ta) * i / n));
            return flat.ToArray();
        }
    }

    /// <summary>A plane (root point, normal, x direction), or a surface swept from a curve along a vector.</summary>
    public class Surface
    {
        internal double[] Root = new double[3];
        internal double[] Normal = { 0, 0, 1 };
        internal double[] XAxis = { 1, 0, 0 };
        internal Curve SweptCurve;
        internal double[] SweepVector;

        public object PlaneParams
        {
            get { return SweptCurve != null ? null : new[] { Normal[0], Normal[1], Normal[2], Root[0], Root[1], Root[2] }; }
        }

        /// <summary>A sheet body of one face bounded by the given curves.</summary>
        public object CreateTrimmedSheet4(object curves, bool preserveAnalyticCurves)
        {
            var list = new List<Curve>();
            if (curves is Array a) foreach (var c in a) if (c is Curve cv) list.Add(cv);
            if (list.Count == 0 && SweptCurve == null) return null;
            var body = new Body2 { Sheet = true };
            body.AddFace(new Face2(this, list));
            return body;
        }
    }

    public class Entity
    {
        internal ModelDoc2 Owner;
        internal List<Attribute> Attributes = new List<Attribute>();

        public object FindAttribute(object attributeDef, int whichOne)
        {
            var found = Attributes.Where(a => a.Definition == attributeDef).ToList();
            return whichOne >= 0 && whichOne < found.Count ? found[whichOne] : null;
        }

        public bool Select(bool append)
        {
            if (Owner == null) return false;
            return Owner.Selection.Add(SelectionObject(), append, SelectionType());
        }

        internal virtual object SelectionObject() { return this; }

        internal virtual swSelectType_e SelectionType() { return swSelectType_e.swSelFACES; }
    }

    public class Vertex
    {
        private readonly double[] point;
        internal Vertex(double[] point) { this.point = point; }
        public object GetPoint() { return point.Clone(); }
    }

    public class Edge : Entity
    {
        internal Curve Curve;
        internal Edge(Curve curve) { Curve = curve; }
        public Curve IGetCurve() { return Curve; }
        public object GetCurve() { return Curve; }
        public object GetStartVertex() { return new Vertex(Curve.StartPoint); }
        public object GetEndVertex() { return new Vertex(Curve.EndPoint); }
        internal override swSelectType_e SelectionType() { return swSelectType_e.swSelEDGES; }
    }

    public class Face : Entity
    {
        internal Surface Surface;
        internal List<Edge> Edges = new List<Edge>();
        internal Body2 Body;
        internal string EntityName;

        /// <summary>The face normal: that of its plane, or for a swept face the direction across the sweep.</summary>
        public object Normal
        {
            get
            {
                if (Surface.SweptCurve == null) return Surface.Normal.Clone();
                var mid = Surface.SweptCurve.At((Surface.SweptCurve.T0 + Surface.SweptCurve.T1) / 2);
                double[] tangent;
                if (Surface.SweptCurve.Circle)
                {
                    var r = MathHelp.Sub(mid, Surface.SweptCurve.Root);
                    return MathHelp.Mul(r, 1 / MathHelp.Length(r));
                }
                tangent = Surface.SweptCurve.Dir;
                var n = MathHelp.Cross(tangent, Surface.SweepVector);
                double l = MathHelp.Length(n);
                return l == 0 ? new double[3] : MathHelp.Mul(n, 1 / l);
            }
        }
    }

    public class Face2 : Face
    {
        internal Face2(Surface surface, IEnumerable<Curve> boundary)
        {
            Surface = surface;
            foreach (var c in boundary) Edges.Add(new Edge(c));
        }

        public object GetEdges() { return Edges.Cast<object>().ToArray(); }
        public object GetSurface() { return Surface; }
        public int GetLoopCount() { return Geometry2D.Loops(Edges.Select(e => e.Curve).ToList()).Count; }

        public object GetNextFace()
        {
            if (Body == null) return null;
            int i = Body.Faces.IndexOf(this);
            return i >= 0 && i + 1 < Body.Faces.Count ? Body.Faces[i + 1] : null;
        }

        public double GetArea()
        {
            // For a swept face this is the curve's length times the sweep vector's length. That
            // equals the true area only when the sweep is at right angles to the curve, that is
            // across a line or along a circle's axis. SolidWorks measures the actual surface.
            if (Surface.SweptCurve != null)
                return Surface.SweptCurve.Length * MathHelp.Length(Surface.SweepVector);
            return Geometry2D.Area(Edges.Select(e => e.Curve).ToList(), Surface.Normal);
        }

        public object GetBox()
        {
            return Geometry2D.Box(Edges.SelectMany(e => e.Curve.Points()));
        }
    }

    /// <summary>Plane geometry helpers: closed loops of curves and the area they enclose.</summary>
    internal static class Geometry2D
    {
        const double Tol = 1e-9;

        static bool Same(double[] a, double[] b) { return MathHelp.Length(MathHelp.Sub(a, b)) < 1e-7; }

        /// <summary>Chains curves that meet end to end into loops of points.</summary>
        public static List<List<double[]>> Loops(List<Curve> curves)
        {
            var loops = new List<List<double[]>>();
            var left = new List<Curve>(curves);
            while (left.Count > 0)
            {
                var first = left[0]; left.RemoveAt(0);
                var pts = first.Points();
                bool grown = true;
                while (grown && !Same(pts[0], pts[pts.Count - 1]))
                {
                    grown = false;
                    foreach (var c in left)
                    {
                        var cp = c.Points();
                        if (Same(cp[0], pts[pts.Count - 1])) { pts.AddRange(cp.Skip(1)); }
                        else if (Same(cp[cp.Count - 1], pts[pts.Count - 1])) { cp.Reverse(); pts.AddRange(cp.Skip(1)); }
                        else continue;
                        left.Remove(c); grown = true; break;
                    }
                }
                loops.Add(pts);
            }
            return loops;
        }

        static double LoopArea(List<double[]> pts, double[] normal)
        {
            var sum = new double[3];
            for (int i = 0; i + 1 < pts.Count; i++) sum = MathHelp.Add(sum, MathHelp.Cross(pts[i], pts[i + 1]));
            sum = MathHelp.Add(sum, MathHelp.Cross(pts[pts.Count - 1], pts[0]));
            return Math.Abs(MathHelp.Dot(sum, normal)) / 2;
        }

        /// <summary>The largest loop's area less the areas of the loops inside it.</summary>
        public static double Area(List<Curve> curves, double[] normal)
        {
            var areas = Loops(curves).Select(l => LoopArea(l, normal)).OrderByDescending(a => a).ToList();
            if (areas.Count == 0) return 0;
            return Math.Max(0, areas[0] - areas.Skip(1).Sum());
        }

        public static double[] Box(IEnumerable<double[]> points)
        {
            var b = new[] { double.MaxValue, double.MaxValue, double.MaxValue, double.MinValue, double.MinValue, double.MinValue };
            bool any = false;
            foreach (var p in points)
            {
                any = true;
                for (int i = 0; i < 3; i++) { b[i] = Math.Min(b[i], p[i]); b[i + 3] = Math.Max(b[i + 3], p[i]); }
            }
            return any ? b : new double[6];
        }
    }

    public class Body
    {
        internal List<Face2> Faces = new List<Face2>();
        internal bool Sheet;
        internal double Volume;
        internal string Name = "";
        internal Feature Feature;

        internal void AddFace(Face2 f) { f.Body = (Body2)this; Faces.Add(f); }

        internal void SetOwner(ModelDoc2 doc)
        {
            foreach (var f in Faces) { f.Owner = doc; foreach (var e in f.Edges) e.Owner = doc; }
        }

        /// <summary>A solid made by moving a closed profile along a vector: two caps and a side face per curve.</summary>
        internal static Body2 Extrude(List<Curve> profile, double[] normal, double[] offset)
        {
            var body = new Body2();
            var plane = new Surface { Root = profile.Count > 0 ? profile[0].StartPoint : new double[3], Normal = normal };
            body.AddFace(new Face2(plane, profile));
            var top = new Surface { Root = MathHelp.Add(plane.Root, offset), Normal = normal };
            body.AddFace(new Face2(top, profile.Select(c => c.Moved(offset))));
            foreach (var c in profile)
            {
                var side = new Surface { SweptCurve = c, SweepVector = offset, Root = c.StartPoint };
                body.AddFace(new Face2(side, new[] { c, c.Moved(offset), Curve.Line(c.StartPoint, MathHelp.Add(c.StartPoint, offset)), Curve.Line(c.EndPoint, MathHelp.Add(c.EndPoint, offset)) }));
            }
            body.Volume = Geometry2D.Area(profile, normal) * Math.Abs(MathHelp.Dot(offset, normal));
            return body;
        }

        public object Copy()
        {
            var b = new Body2 { Sheet = Sheet, Volume = Volume, Name = Name };
            foreach (var f in Faces) b.AddFace(new Face2(f.Surface, f.Edges.Select(e => e.Curve)));
            return b;
        }

        public object GetFirstFace() { return Faces.Count > 0 ? Faces[0] : null; }

        public object GetFaces() { return Faces.Cast<object>().ToArray(); }

        public object GetBodyBox()
        {
            return Geometry2D.Box(Faces.SelectMany(f => f.Edges).SelectMany(e => e.Curve.Points()));
        }

        /// <summary>Centre x, y, z, volume, surface area, mass.</summary>
        public object GetMassProperties(double density)
        {
            // This stub returns six values, with the centre of the bounding box in place of the
            // centre of mass and the volume stored when the body was built. A box from (0,0,0) to
            // (2,4,6) gives a centre of (1,2,3). SolidWorks computes the real centre of mass and
            // also returns moments of inertia after these values.
            var box = (double[])GetBodyBox();
            double area = Faces.Sum(f => f.GetArea());
            return new[] { (box[0] + box[3]) / 2, (box[1] + box[4]) / 2, (box[2] + box[5]) / 2, Volume, area, Volume * density };
        }

        /// <summary>Union keeps the faces of both, subtraction takes away the overlap of the boxes, intersection keeps it.</summary>
        public object Operations2(int operationType, object toolBody, ref int error)
        {
            var tool = toolBody as Body;
            error = 0;
            if (tool == null) { error = 1; return null; }
            var result = (Body2)Copy();
            // The overlap is not taken from the solids. It is the volume where the two bounding
            // boxes meet, capped by the smaller body volume. Two unit cubes whose boxes share a
            // 0.5×1×1 slab give an overlap of 0.5, so subtraction leaves 0.5 and union gives 1.5.
            // SolidWorks works on the actual solids and can return several bodies.
            double overlap = Math.Min(BoxOverlap((double[])GetBodyBox(), (double[])tool.GetBodyBox()), Math.Min(Volume, tool.Volume));
            switch ((swBodyOperationType_e)operationType)
            {
                case swBodyOperationType_e.swBodyOperationUnion:
                    foreach (var f in tool.Faces) result.AddFace(new Face2(f.Surface, f.Edges.Select(e => e.Curve)));
                    result.Volume = Volume + tool.Volume - overlap;
                    break;
                case swBodyOperationType_e.swBodyOperationSubtract:
                    if (overlap > 0) foreach (var f in tool.Faces) result.AddFace(new Face2(f.Surface, f.Edges.Select(e => e.Curve)));
                    result.Volume = Volume - overlap;
                    break;
                default:
                    if (overlap <= 0) return new object[0];
                    result.Volume = overlap;
                    break;
            }
            return new object[] { result };
        }

        public object Operations2(swBodyOperationType_e operationType, object toolBody, ref int error)
        {
            return Operations2((int)operationType, toolBody, ref error);
        }

        public object MatchedBoolean(int operationType, object toolBodies, int numMatchedFaces, object faceList1, object faceList2, ref int error)
        {
            object tool = toolBodies is Array a && a.Length > 0 ? a.GetValue(a.GetLowerBound(0)) : toolBodies;
            return Operations2(operationType, tool, ref error);
        }

        private static double BoxOverlap(double[] a, double[] b)
        {
            double v = 1;
            for (int i = 0; i < 3; i++)
            {
                double d = Math.Min(a[i + 3], b[i + 3]) - Math.Max(a[i], b[i]);
                if (d <= 0) return 0;
                v *= d;
            }
            return v;
        }
    }

    public class Body2 : Body
    {
    }

    public class Modeler
    {
        public object CreateLine(object rootPoint, object direction)
        {
            var p = MathHelp.ToArray(rootPoint, 3);
            var d = MathHelp.ToArray(direction, 3);
            var c = Curve.Line(p, MathHelp.Add(p, d));
            // The line is trimmed to parameters ±1e6 here, while SolidWorks creates an unbounded
            // line.
            c.T0 = -1e6; c.T1 = 1e6;
            return c;
        }

        public object CreateArc(object center, object axis, double radius, object startPoint, object endPoint)
        {
            return Curve.Arc(MathHelp.ToArray(center, 3), MathHelp.ToArray(axis, 3), radius, MathHelp.ToArray(startPoint, 3), MathHelp.ToArray(endPoint, 3));
        }

        public object CreatePlanarSurface2(object rootPoint, object normal, object xAxis)
        {
            return new Surface { Root = MathHelp.ToArray(rootPoint, 3), Normal = MathHelp.ToArray(normal, 3), XAxis = MathHelp.ToArray(xAxis, 3) };
        }

        public object CreateSweptSurface(object curve, object vector)
        {
            var c = curve as Curve;
            if (c == null) return null;
            var v = vector is MathVector mv ? mv.Data : MathHelp.ToArray(vector, 3);
            return new Surface { SweptCurve = c, SweepVector = v, Root = c.StartPoint };
        }

        /// <summary>A solid from a planar sheet, pushed along its normal by the thickness (both ways when direction is 0).</summary>
        public object ThickenSheet(object sheet, double thickness, int direction)
        {
            var s = sheet as Body;
            if (s == null || s.Faces.Count == 0) return null;
            // Only the first face of the sheet is thickened, along its plane normal, whereas
            // SolidWorks thickens the whole sheet body.
            var face = s.Faces[0];
            var n = face.Surface.Normal;
            var curves = face.Edges.Select(e => e.Curve).ToList();
            if (direction == 0)
            {
                var back = MathHelp.Mul(n, -thickness / 2);
                return Body.Extrude(curves.Select(c => c.Moved(back)).ToList(), n, MathHelp.Mul(n, thickness));
            }
            return Body.Extrude(curves, n, MathHelp.Mul(n, direction == 2 ? -thickness : thickness));
        }

        /// <summary>For each body, the edges of the face that looks most along the view axis; each curve's id is the number of its body.</summary>
        public int GetBodyOutline(object bodies, object viewAxis, double tolerance, ref object outlineCurves, ref object outlineEntities, ref object outlineIds)
        {
            var axis = viewAxis is MathVector mv ? mv.Data : MathHelp.ToArray(viewAxis, 3);
            var curves = new List<object>(); var entities = new List<object>(); var ids = new List<double>();
            if (bodies is Array a)
            {
                int id = 0;
                foreach (var item in a)
                {
                    var b = (item is DispatchWrapper w ? w.WrappedObject : item) as Body;
                    if (b != null)
                    {
                        // The tolerance is ignored and no silhouette is traced. Each body gives
                        // only the edges of its planar face whose normal points most along the
                        // view axis, while SolidWorks computes the outline as seen along that
                        // axis.
                        var face = b.Faces.Where(f => f.Surface.SweptCurve == null)
                                          .OrderByDescending(f => MathHelp.Dot(f.Surface.Normal, axis)).FirstOrDefault();
                        if (face != null)
                            foreach (var e in face.Edges) { curves.Add(e.Curve); entities.Add(e); ids.Add(id); }
                    }
                    id++;
                }
            }
            outlineCurves = curves.ToArray(); outlineEntities = entities.ToArray(); outlineIds = ids.ToArray();
            return curves.Count;
        }
    }
}
