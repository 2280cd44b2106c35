// Stand-in for the host's DSCGEOMCOMLib type library: Point3d, a point in 3D model space.
// `new Point3d()` creates a Point3dClass (CoClass); the class also serves the host's
// AstSTEELAUTOMATIONLib.IPoint3d, from which the interface derives.
using System;
using System.Runtime.InteropServices;
using AstSTEELAUTOMATIONLib;

namespace DSCGEOMCOMLib
{
    [ComImport, Guid("28E9BB00-5FE1-4E62-BB1F-F5C7E2CC8EF9"), CoClass(typeof(Point3dClass))]
    public partial interface Point3d : IPoint3d
    {
    }

    public partial class Point3dClass : Point3d
    {
        public double x { get; set; }
        public double y { get; set; }
        public double z { get; set; }

        public void Create(double x, double y, double z)
        {
            this.x = x;
            this.y = y;
            this.z = z;
        }

        public void setFrom(IPoint3d source)
        {
            Create(source.x, source.y, source.z);
        }

        // Moves the point by the vector.
        public void Add(IVector3d vector)
        {
            Create(x + vector.x, y + vector.y, z + vector.z);
        }

        // The vector from point to this point.
        public Vector3d Subtract(IPoint3d point)
        {
            return Geom.Vector(Geom.Sub(Geom.Of(this), Geom.Of(point)));
        }

        public double DistanceTo(IPoint3d point)
        {
            return Geom.Length(Geom.Sub(Geom.Of(this), Geom.Of(point)));
        }

        public void TransformBy(IMatrix3d matrix)
        {
            double[] p = Matrix3dClass.Of(matrix).TransformPoint(Geom.Of(this));
            Create(p[0], p[1], p[2]);
        }

        // Moves the point to its foot on the plane.
        public void orthoProject(IPlane plane)
        {
            double[] n = Geom.Unit(Geom.Of(plane.Normal));
            double d = Geom.Dot(Geom.Sub(Geom.Of(this), Geom.Of(plane.PointOnPlane)), n);
            setFrom(Geom.Point(Geom.Sub(Geom.Of(this), Geom.Mul(n, d))));
        }

        // Moves the point along direction onto the plane; a direction parallel to the plane
        // leaves it where it is.
        public void Project(IPlane plane, IVector3d direction)
        {
            double[] n = Geom.Of(plane.Normal), dir = Geom.Of(direction);
            double dn = Geom.Dot(dir, n);
            if (dn == 0.0 || Math.Abs(Geom.Angle(dir, n) - Math.PI / 2) <= Geom.AngleTolerance)
                return;
            double t = Geom.Dot(Geom.Sub(Geom.Of(plane.PointOnPlane), Geom.Of(this)), n) / dn;
            setFrom(Geom.Point(Geom.Add(Geom.Of(this), Geom.Mul(dir, t))));
        }
    }
}
