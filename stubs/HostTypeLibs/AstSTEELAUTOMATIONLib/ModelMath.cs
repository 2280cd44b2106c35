// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): vector arithmetic the
// model objects share, and the conversions between plain arrays and the host's geometry objects
// (DSCGEOMCOMLib). Lengths are model units (mm), angles radians.
using System;
using DSCGEOMCOMLib;

namespace AstSTEELAUTOMATIONLib
{
    internal static partial class ModelMath
    {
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
        internal static double[] Unit(double[] a)
        {
            double l = Length(a);
            return l > 1e-12 ? Mul(a, 1.0 / l) : new[] { a[0], a[1], a[2] };
        }

        // Any unit vector perpendicular to a.
        internal static double[] Perpendicular(double[] a)
        {
            double[] helper = Math.Abs(a[2]) < 0.9 ? new[] { 0.0, 0.0, 1.0 } : new[] { 1.0, 0.0, 0.0 };
            return Unit(Cross(helper, a));
        }

        internal static Point3d Point(double[] p)
        {
            Point3d point = new Point3dClass();
            point.Create(p[0], p[1], p[2]);
            return point;
        }

        internal static Vector3d Vector(double[] v)
        {
            Vector3d vector = new Vector3dClass();
            vector.Create(v[0], v[1], v[2]);
            return vector;
        }

        internal static CS3d CS(double[] origin, double[] x, double[] y, double[] z)
        {
            CS3d cs = new CS3dClass();
            cs.Origin = Point(origin);
            cs.XAxis = Vector(x);
            cs.YAxis = Vector(y);
            cs.ZAxis = Vector(z);
            return cs;
        }

        // A right-handed frame whose x is along x and whose z is as close to zHint as x allows.
        internal static double[][] Frame(double[] x, double[] zHint)
        {
            double[] ux = Unit(x);
            double[] z = Sub(zHint, Mul(ux, Dot(zHint, ux)));
            z = Length(z) < 1e-9 ? Perpendicular(ux) : Unit(z);
            double[] y = Cross(z, ux);
            return new[] { ux, y, z };
        }

        // World coordinates of a point given in the frame (origin, axes).
        internal static double[] ToWorld(double[] origin, double[][] axes, double u, double v, double w)
        {
            return Add(origin, Add(Mul(axes[0], u), Add(Mul(axes[1], v), Mul(axes[2], w))));
        }

        // Parameter along the line (p, dir) where it meets the plane (q, n); NaN when parallel.
        internal static double LinePlane(double[] p, double[] dir, double[] q, double[] n)
        {
            double d = Dot(dir, n);
            if (Math.Abs(d) < 1e-12)
                return double.NaN;
            return Dot(Sub(q, p), n) / d;
        }

        // Parameters s, t of the closest points of the lines p + s*u and q + t*v.
        internal static bool ClosestParameters(double[] p, double[] u, double[] q, double[] v, out double s, out double t)
        {
            double[] w = Sub(p, q);
            double a = Dot(u, u), b = Dot(u, v), c = Dot(v, v), d = Dot(u, w), e = Dot(v, w);
            double den = a * c - b * b;
            if (Math.Abs(den) < 1e-12 * a * c)
            {
                s = 0.0;
                t = e / c;
                return false;
            }
            s = (b * e - c * d) / den;
            t = (a * e - b * d) / den;
            return true;
        }
    }
}
