// Stand-in for the host's DSCGEOMCOMLib type library: Vector3d, a free vector in 3D.
// `new Vector3d()` creates a Vector3dClass (CoClass); it also serves AstSTEELAUTOMATIONLib.IVector3d.
// Add, CrossProduct, Clone and ProjectByDir return new vectors; the other operations change this one.
using System;
using System.Runtime.InteropServices;
using AstSTEELAUTOMATIONLib;

namespace DSCGEOMCOMLib
{
    [ComImport, Guid("CF922279-7DD0-40AB-A6DE-7FB27A834BF2"), CoClass(typeof(Vector3dClass))]
    public partial interface Vector3d : IVector3d
    {
    }

    public partial class Vector3dClass : Vector3d
    {
        public double x { get; set; }
        public double y { get; set; }
        public double z { get; set; }

        public double Length
        {
            get { return Geom.Length(Geom.Of(this)); }
        }

        public void Create(double x, double y, double z)
        {
            this.x = x;
            this.y = y;
            this.z = z;
        }

        public void setFrom(IVector3d source)
        {
            Create(source.x, source.y, source.z);
        }

        public Vector3d Clone()
        {
            return Geom.Vector(Geom.Of(this));
        }

        public Vector3d Add(IVector3d vector)
        {
            return Geom.Vector(Geom.Add(Geom.Of(this), Geom.Of(vector)));
        }

        public void Multiply(double factor)
        {
            Create(x * factor, y * factor, z * factor);
        }

        // Scales the vector to length 1; a zero vector stays zero.
        public void Normalize()
        {
            double[] u = Geom.Unit(Geom.Of(this));
            Create(u[0], u[1], u[2]);
        }

        public Vector3d CrossProduct(IVector3d vector)
        {
            return Geom.Vector(Geom.Cross(Geom.Of(this), Geom.Of(vector)));
        }

        public double DotProduct(IVector3d vector)
        {
            return Geom.Dot(Geom.Of(this), Geom.Of(vector));
        }

        // Angle between the two vectors, 0 to pi.
        public double GetAngle(IVector3d vector)
        {
            return Geom.Angle(Geom.Of(this), Geom.Of(vector));
        }

        // Angle from this vector to vector, turning counterclockwise about reference: 0 to 2 pi.
        public double GetAngleWithReference(IVector3d vector, IVector3d reference)
        {
            double[] a = Geom.Of(this), b = Geom.Of(vector);
            double angle = Geom.Angle(a, b);
            if (Geom.Dot(Geom.Cross(a, b), Geom.Of(reference)) < 0.0)
                angle = 2 * Math.PI - angle;
            return angle;
        }

        public bool IsParallelWith(IVector3d vector)
        {
            return IsParallelTo(vector, Geom.AngleTolerance);
        }

        // Parallel in either sense, within tolerance (radians).
        public bool IsParallelTo(IVector3d vector, double tolerance = Geom.AngleTolerance)
        {
            double angle = GetAngle(vector);
            return angle <= tolerance || angle >= Math.PI - tolerance;
        }

        public bool IsCodirectionalWith(IVector3d vector)
        {
            return IsCodirectionalWithTol(vector, Geom.AngleTolerance);
        }

        // Parallel and pointing the same way, within tolerance (radians). A zero vector (shorter than
        // the length tolerance) points no way, so it is codirectional with nothing.
        public bool IsCodirectionalWithTol(IVector3d vector, double tolerance)
        {
            if (Geom.Length(Geom.Of(this)) < Geom.LengthTolerance || Geom.Length(Geom.Of(vector)) < Geom.LengthTolerance)
                return false;
            return GetAngle(vector) <= tolerance;
        }

        public bool IsPerpendicularTo(IVector3d vector)
        {
            return Math.Abs(GetAngle(vector) - Math.PI / 2) <= Geom.AngleTolerance;
        }

        // Removes the component along the plane normal.
        public void Project(IPlane plane)
        {
            double[] n = Geom.Unit(Geom.Of(plane.Normal)), v = Geom.Of(this);
            double[] r = Geom.Sub(v, Geom.Mul(n, Geom.Dot(v, n)));
            Create(r[0], r[1], r[2]);
        }

        // The vector slid along direction into the plane, as a new vector; a direction parallel
        // to the plane gives an unchanged copy.
        public Vector3d ProjectByDir(IPlane plane, IVector3d direction)
        {
            double[] n = Geom.Of(plane.Normal), v = Geom.Of(this), dir = Geom.Of(direction);
            double dn = Geom.Dot(dir, n);
            if (dn == 0.0 || Math.Abs(Geom.Angle(dir, n) - Math.PI / 2) <= Geom.AngleTolerance)
                return Clone();
            return Geom.Vector(Geom.Sub(v, Geom.Mul(dir, Geom.Dot(v, n) / dn)));
        }

        // Applies the linear part of the matrix (no translation).
        public void TransformBy(IMatrix3d matrix)
        {
            double[] r = Matrix3dClass.Of(matrix).TransformVector(Geom.Of(this));
            Create(r[0], r[1], r[2]);
        }

        // Turns the vector about axis by angle (right-hand rule).
        public void RotateBy(IVector3d axis, double angle)
        {
            double[] r = Geom.Rotate(Geom.Of(this), Geom.Unit(Geom.Of(axis)), angle);
            Create(r[0], r[1], r[2]);
        }
    }
}
