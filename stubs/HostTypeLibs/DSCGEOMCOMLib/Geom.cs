// Stand-in for the host's DSCGEOMCOMLib type library: shared vector arithmetic and tolerances of
// the geometry classes in this folder. Lengths are model units (mm), angles radians.
using System;
using AstSTEELAUTOMATIONLib;

namespace DSCGEOMCOMLib
{
    internal static partial class Geom
    {
        // Tolerances of the tests that take none: a length for point coincidence and intersections,
        // an angle for the parallel and perpendicular tests of vectors.
        internal const double LengthTolerance = 1e-6;
        internal const double AngleTolerance = 1e-6;

        internal static double[] Of(IPoint3d p) { return new[] { p.x, p.y, p.z }; }
        internal static double[] Of(IVector3d v) { return new[] { v.x, v.y, v.z }; }
        internal static double[] Add(double[] a, double[] b) { return new[] { a[0] + b[0], a[1] + b[1], a[2] + b[2] }; }
        internal static double[] Sub(double[] a, double[] b) { return new[] { a[0] - b[0], a[1] - b[1], a[2] - b[2] }; }
        internal static double[] Mul(double[] a, double f) { return new[] { a[0] * f, a[1] * f, a[2] * f }; }
        internal static double Dot(double[] a, double[] b) { return a[0] * b[0] + a[1] * b[1] + a[2] * b[2]; }
        internal static double[] Cross(double[] a, double[] b)
        {
            return new[] { a[1] * b[2] - a[2] * b[1], a[2] * b[0] - a[0] * b[2], a[0] * b[1] - a[1] * b[0] };
        }
        internal static double Length(double[] a) { return Math.Sqrt(Dot(a, a)); }

        // The unit vector of a; a zero vector stays zero.
        internal static double[] Unit(double[] a)
        {
            double l = Length(a);
            return l > 0.0 ? Mul(a, 1.0 / l) : new[] { a[0], a[1], a[2] };
        }

        // Angle between a and b in [0, pi].
        internal static double Angle(double[] a, double[] b)
        {
            return Math.Atan2(Length(Cross(a, b)), Dot(a, b));
        }

        // A unit vector perpendicular to n.
        internal static double[] Perpendicular(double[] n)
        {
            double[] axis = Math.Abs(n[0]) < 0.9 ? new[] { 1.0, 0.0, 0.0 } : new[] { 0.0, 1.0, 0.0 };
            return Unit(Cross(n, axis));
        }

        // Rodrigues' rotation of v about the unit axis k by angle (right-hand rule).
        internal static double[] Rotate(double[] v, double[] k, double angle)
        {
            double c = Math.Cos(angle), s = Math.Sin(angle);
            return Add(Add(Mul(v, c), Mul(Cross(k, v), s)), Mul(k, Dot(k, v) * (1.0 - c)));
        }

        internal static Point3dClass Point(double[] a) { var p = new Point3dClass(); p.Create(a[0], a[1], a[2]); return p; }
        internal static Vector3dClass Vector(double[] a) { var v = new Vector3dClass(); v.Create(a[0], a[1], a[2]); return v; }

        // Parameters of the closest points of lines p + s*d and q + t*e; false when they are parallel.
        internal static bool ClosestParameters(double[] p, double[] d, double[] q, double[] e, out double s, out double t)
        {
            double a = Dot(d, d), b = Dot(d, e), c = Dot(e, e);
            double[] w = Sub(p, q);
            double dd = Dot(d, w), ee = Dot(e, w);
            double den = a * c - b * b;
            s = t = 0.0;
            if (den <= 1e-12 * a * c)
                return false;
            s = (b * ee - c * dd) / den;
            t = (a * ee - b * dd) / den;
            return true;
        }
    }
}
