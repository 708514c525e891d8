// Stand-in for the CAD host's main interop assembly: points, vectors and transforms.
// A transform holds 16 values: 0-8 the rotation matrix (rows), 9-11 the translation, 12 the scale, 13-15 unused.
// A point p is carried to p * R * scale + t.
using System;

namespace SolidWorks.Interop.sldworks
{
    public class MathUtility
    {
        public object CreatePoint(object coords) { return new MathPoint(MathHelp.ToArray(coords, 3)); }
        public object CreateVector(object coords) { return new MathVector(MathHelp.ToArray(coords, 3)); }
        public object CreateTransform(object data) { return new MathTransform(MathHelp.ToArray(data, 16)); }
    }

    internal static class MathHelp
    {
        public static double[] ToArray(object values, int size)
        {
            var result = new double[size];
            if (values is Array a)
                for (int i = 0; i < Math.Min(size, a.Length); i++)
                    result[i] = Convert.ToDouble(a.GetValue(a.GetLowerBound(0) + i));
            return result;
        }

        public static double[] Identity()
        {
            return new double[] { 1, 0, 0, 0, 1, 0, 0, 0, 1, 0, 0, 0, 1, 0, 0, 0 };
        }

        public static double[] Apply(double[] t, double[] p, bool translate)
        {
            double s = t[12] == 0 ? 1 : t[12];
            var r = new double[3];
            for (int j = 0; j < 3; j++)
                r[j] = (p[0] * t[j] + p[1] * t[3 + j] + p[2] * t[6 + j]) * s + (translate ? t[9 + j] : 0);
            return r;
        }

        public static double Length(double[] v) { return Math.Sqrt(v[0] * v[0] + v[1] * v[1] + v[2] * v[2]); }

        public static double[] Cross(double[] a, double[] b)
        {
            return new[] { a[1] * b[2] - a[2] * b[1], a[2] * b[0] - a[0] * b[2], a[0] * b[1] - a[1] * b[0] };
        }

        public static double[] Sub(double[] a, double[] b) { return new[] { a[0] - b[0], a[1] - b[1], a[2] - b[2] }; }
        public static double[] Add(double[] a, double[] b) { return new[] { a[0] + b[0], a[1] + b[1], a[2] + b[2] }; }
        public static double[] Mul(double[] a, double k) { return new[] { a[0] * k, a[1] * k, a[2] * k }; }
        public static double Dot(double[] a, double[] b) { return a[0] * b[0] + a[1] * b[1] + a[2] * b[2]; }
    }

    public class MathPoint
    {
        private readonly double[] data;
        public MathPoint(double[] data) { this.data = (double[])data.Clone(); }
        /// <summary>
        /// ArrayData only returns a copy in this stub; the host's MathPoint lets ArrayData be set
        /// as well.
        /// </summary>
        public object ArrayData { get { return data.Clone(); } }
        public object MultiplyTransform(object transform)
        {
            return new MathPoint(MathHelp.Apply(((MathTransform)transform).Data, data, true));
        }
        public object AddVector(object vector) { return new MathPoint(MathHelp.Add(data, ((MathVector)vector).Data)); }
        public object Subtract(object point) { return new MathVector(MathHelp.Sub(data, ((MathPoint)point).data)); }
    }

    /// <summary>
    /// This stub's MathVector offers only Scale, while the host's MathVector also has Cross, Dot,
    /// GetLength, Normalise and MultiplyTransform.
    /// </summary>
    public class MathVector
    {
        internal readonly double[] Data;
        public MathVector(double[] data) { Data = (double[])data.Clone(); }
        public object ArrayData { get { return Data.Clone(); } }
        public object Scale(double factor) { return new MathVector(MathHelp.Mul(Data, factor)); }
    }

    public class MathTransform
    {
        internal readonly double[] Data;
        public MathTransform(double[] data) { Data = (double[])data.Clone(); if (Data[12] == 0) Data[12] = 1; }
        public object ArrayData { get { return Data.Clone(); } }

        /// <summary>This transform followed by the other one.</summary>
        public object Multiply(object other)
        {
            var b = ((MathTransform)other).Data;
            var r = new double[16];
            for (int i = 0; i < 3; i++)
                for (int j = 0; j < 3; j++)
                    r[i * 3 + j] = Data[i * 3] * b[j] + Data[i * 3 + 1] * b[3 + j] + Data[i * 3 + 2] * b[6 + j];
            var t = MathHelp.Apply(b, new[] { Data[9], Data[10], Data[11] }, true);
            r[9] = t[0]; r[10] = t[1]; r[11] = t[2];
            r[12] = Data[12] * b[12];
            return new MathTransform(r);
        }

        public object Inverse()
        {
            // The rotation is orthonormal: its inverse is its transpose.
            double s = Data[12] == 0 ? 1 : Data[12];
            var r = new double[16];
            for (int i = 0; i < 3; i++)
                for (int j = 0; j < 3; j++)
                    r[i * 3 + j] = Data[j * 3 + i];
            r[12] = 1 / s;
            var t = MathHelp.Apply(r, new[] { -Data[9], -Data[10], -Data[11] }, false);
            r[9] = t[0]; r[10] = t[1]; r[11] = t[2];
            return new MathTransform(r);
        }
    }
}
