// Stand-in for the host's DSCGEOMCOMLib type library: Arc3d, a circular arc held as centre, unit
// normal, radius, start direction and sweep angle (counterclockwise about the normal). Created from
// centre, normal and radius it is the full circle. `new Arc3d()` creates an Arc3dClass (CoClass).
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using AstSTEELAUTOMATIONLib;

namespace DSCGEOMCOMLib
{
    [ComImport, Guid("155294AC-6766-4CA8-82E9-FF269176E4A7"), CoClass(typeof(Arc3dClass))]
    public partial interface Arc3d : IArc3d
    {
    }

    public partial class Arc3dClass : Arc3d
    {
        private double[] center = { 0.0, 0.0, 0.0 };
        private double[] normal = { 0.0, 0.0, 1.0 };
        private double[] start = { 1.0, 0.0, 0.0 };
        private double radius;
        private double sweep = 2 * Math.PI;

        internal static Arc3dClass Of(IArc3d arc)
        {
            return (Arc3dClass)arc;
        }

        public IPoint3d Center
        {
            get { return Geom.Point(center); }
        }

        public IVector3d Normal
        {
            get { return Geom.Vector(normal); }
        }

        public void CreateFromPointAndNormal(IPoint3d center, IVector3d normal, double radius)
        {
            this.center = Geom.Of(center);
            this.normal = Geom.Unit(Geom.Of(normal));
            this.radius = radius;
            start = Geom.Perpendicular(this.normal);
            sweep = 2 * Math.PI;
        }

        // For the other stand-ins (e.g. a bent beam's system line): the arc about center from
        // startPoint, turning sweepAngle counterclockwise about normal.
        internal void CreateFromStartPoint(IPoint3d center, IVector3d normal, IPoint3d startPoint, double sweepAngle)
        {
            this.center = Geom.Of(center);
            this.normal = Geom.Unit(Geom.Of(normal));
            double[] toStart = Geom.Sub(Geom.Of(startPoint), this.center);
            radius = Geom.Length(toStart);
            start = Geom.Unit(toStart);
            sweep = sweepAngle;
        }

        // True when the point, taken in the arc plane, lies within the swept angle.
        private bool WithinSweep(double[] p)
        {
            if (sweep >= 2 * Math.PI)
                return true;
            double[] w = Geom.Sub(p, center);
            double angle = Math.Atan2(Geom.Dot(w, Geom.Cross(normal, start)), Geom.Dot(w, start));
            if (angle < 0.0)
                angle += 2 * Math.PI;
            return angle <= sweep + Geom.AngleTolerance || angle >= 2 * Math.PI - Geom.AngleTolerance;
        }

        // The points where the lines from point (moved into the arc plane) touch the circle.
        public Point3dArray GetTanIntersections(IPoint3d point, bool onlyOnArc)
        {
            var result = new Point3dArrayClass();
            double[] q = Geom.Of(point);
            q = Geom.Sub(q, Geom.Mul(normal, Geom.Dot(Geom.Sub(q, center), normal)));
            double[] w = Geom.Sub(q, center);
            double distance = Geom.Length(w);
            if (distance < radius - Geom.LengthTolerance)
                return result;
            var touches = new List<double[]>();
            if (distance <= radius + Geom.LengthTolerance)
                touches.Add(q);
            else
            {
                double[] u = Geom.Unit(w), v = Geom.Cross(normal, u);
                double c = radius / distance, s = Math.Sqrt(1.0 - c * c);
                touches.Add(Geom.Add(center, Geom.Mul(Geom.Add(Geom.Mul(u, c), Geom.Mul(v, s)), radius)));
                touches.Add(Geom.Add(center, Geom.Mul(Geom.Sub(Geom.Mul(u, c), Geom.Mul(v, s)), radius)));
            }
            foreach (double[] p in touches)
                if (!onlyOnArc || WithinSweep(p))
                    result.Add(Geom.Point(p));
            return result;
        }

        // The points the arc shares with a line or a line segment.
        public Point3dArray IntersectCurve(ICurve3d curve)
        {
            var line = curve as Line3dClass;
            if (line == null)
                throw new NotSupportedException("Intersection with " + curve.GetType().Name + " is not available.");
            return line.IntersectCurve(this);
        }

        // Parameters t where the line o + t*d (d a unit vector) meets the arc.
        internal List<double> IntersectLineParameters(double[] o, double[] d)
        {
            var result = new List<double>();
            double dn = Geom.Dot(d, normal), on = Geom.Dot(Geom.Sub(o, center), normal);
            if (Math.Abs(dn) > Math.Sin(Geom.AngleTolerance))
            {
                // The line crosses the arc plane in one point.
                double t = -on / dn;
                double[] p = Geom.Add(o, Geom.Mul(d, t));
                if (Math.Abs(Geom.Length(Geom.Sub(p, center)) - radius) <= Geom.LengthTolerance * 1000 && WithinSweep(p))
                    result.Add(t);
                return result;
            }
            if (Math.Abs(on) > Geom.LengthTolerance * 1000)
                return result;
            // The line lies in the arc plane: |o + t*d - c| = r.
            double[] w = Geom.Sub(o, center);
            double b = Geom.Dot(w, d), c = Geom.Dot(w, w) - radius * radius;
            double disc = b * b - c;
            if (disc < 0.0)
            {
                if (disc < -2 * radius * Geom.LengthTolerance * 1000)
                    return result;
                disc = 0.0;
            }
            double root = Math.Sqrt(disc);
            foreach (double t in root == 0.0 ? new[] { -b } : new[] { -b - root, -b + root })
                if (WithinSweep(Geom.Add(o, Geom.Mul(d, t))))
                    result.Add(t);
            return result;
        }

        // The points where the plane cuts the arc.
        internal List<double[]> IntersectPlane(planeClass plane)
        {
            var result = new List<double[]>();
            double[] pn = plane.NormalArray;
            double[] d = Geom.Cross(normal, pn);
            if (Geom.Length(d) < Math.Sin(Geom.AngleTolerance))
                return result;
            d = Geom.Unit(d);
            // A point on both planes: from the centre, move within the arc plane towards the plane.
            double[] towards = Geom.Unit(Geom.Cross(d, normal));
            double t0 = -plane.SignedDistance(center) / Geom.Dot(towards, pn);
            double[] o = Geom.Add(center, Geom.Mul(towards, t0));
            foreach (double t in IntersectLineParameters(o, d))
                result.Add(Geom.Add(o, Geom.Mul(d, t)));
            return result;
        }
    }
}
