// Stand-in for the host's DSCGEOMCOMLib type library: plane, an infinite plane held as a point on
// it and a unit normal. `new plane()` creates a planeClass (CoClass); it also serves
// AstSTEELAUTOMATIONLib.IPlane.
using System;
using System.Runtime.InteropServices;
using AstSTEELAUTOMATIONLib;

namespace DSCGEOMCOMLib
{
    [ComImport, Guid("178BF4A6-F533-40AD-91CC-9439D14B1FE5"), CoClass(typeof(planeClass))]
    public partial interface plane : IPlane
    {
    }

    public partial class planeClass : plane
    {
        private double[] point = { 0.0, 0.0, 0.0 };
        private double[] normal = { 0.0, 0.0, 1.0 };

        public IVector3d Normal
        {
            get { return Geom.Vector(normal); }
        }

        public IPoint3d PointOnPlane
        {
            get { return Geom.Point(point); }
        }

        public void CreateFromPointAndNormal(IPoint3d point, IVector3d normal)
        {
            this.point = Geom.Of(point);
            this.normal = Geom.Unit(Geom.Of(normal));
        }

        // The plane through three points; its normal follows the right-hand rule from point1
        // over point2 to point3.
        public void CreateFromPoints(IPoint3d point1, IPoint3d point2, IPoint3d point3)
        {
            double[] p1 = Geom.Of(point1);
            point = p1;
            normal = Geom.Unit(Geom.Cross(Geom.Sub(Geom.Of(point3), p1), Geom.Sub(Geom.Of(point2), p1)));
        }

        // Moves the plane along its normal.
        public void Translate(double distance)
        {
            point = Geom.Add(point, Geom.Mul(normal, distance));
        }

        // Distance of the point from the plane, without sign.
        public double get_DistanceTo(IPoint3d point)
        {
            return Math.Abs(SignedDistance(Geom.Of(point)));
        }

        public bool PointIsOnPlaneTol(IPoint3d point, double tolerance)
        {
            return get_DistanceTo(point) <= tolerance;
        }

        internal double SignedDistance(double[] p)
        {
            return Geom.Dot(Geom.Sub(p, point), normal);
        }

        // The point where the line meets the plane; false when the line runs parallel to it (a
        // segment must also reach the plane).
        public bool intersectWithLine(ILine3d line, ref IPoint3d intersection)
        {
            double[] o = Geom.Of(line.Origin), d = Geom.Unit(Geom.Of(line.Direction));
            double dn = Geom.Dot(d, normal);
            if (Math.Abs(dn) < Math.Sin(Geom.AngleTolerance))
                return false;
            double t = -SignedDistance(o) / dn;
            var segment = line as LineSeg3dClass;
            if (segment != null && (t < -Geom.LengthTolerance || t > segment.Length + Geom.LengthTolerance))
                return false;
            intersection = Store(intersection, Geom.Add(o, Geom.Mul(d, t)));
            return true;
        }

        // The points where the arc crosses the plane: count is 0, 1 or 2.
        public bool intersectWithArc(IArc3d arc, ref int count, ref IPoint3d intersection1, ref IPoint3d intersection2)
        {
            var points = Arc3dClass.Of(arc).IntersectPlane(this);
            count = points.Count;
            if (count > 0)
                intersection1 = Store(intersection1, points[0]);
            if (count > 1)
                intersection2 = Store(intersection2, points[1]);
            return count > 0;
        }

        internal double[] PointArray { get { return point; } }
        internal double[] NormalArray { get { return normal; } }

        // Writes the result into the caller's point, or into a new one when none was given.
        private static IPoint3d Store(IPoint3d target, double[] p)
        {
            if (target == null)
                target = new Point3dClass();
            target.Create(p[0], p[1], p[2]);
            return target;
        }
    }
}
