// Stand-in for the host's DSCGEOMCOMLib type library: CS3d, a coordinate system (origin and three
// axes). `new CS3d()` is the model coordinate system. Properties hand out and take copies, so
// changing a returned point or vector does not move the coordinate system.
using System;
using System.Runtime.InteropServices;
using AstSTEELAUTOMATIONLib;

namespace DSCGEOMCOMLib
{
    [ComImport, Guid("5C4F6C0D-A8BC-43F2-B3BB-2F33FCCC5589"), CoClass(typeof(CS3dClass))]
    public partial interface CS3d : ICS3d
    {
    }

    public partial class CS3dClass : CS3d
    {
        private double[] origin = { 0.0, 0.0, 0.0 };
        private double[] xAxis = { 1.0, 0.0, 0.0 };
        private double[] yAxis = { 0.0, 1.0, 0.0 };
        private double[] zAxis = { 0.0, 0.0, 1.0 };

        public IPoint3d Origin
        {
            get { return Geom.Point(origin); }
            set { origin = Geom.Of(value); }
        }

        // An axis set alone is stored as a unit vector; the other axes stay as they are.
        public IVector3d XAxis
        {
            get { return Geom.Vector(xAxis); }
            set { xAxis = Geom.Unit(Geom.Of(value)); }
        }

        public IVector3d YAxis
        {
            get { return Geom.Vector(yAxis); }
            set { yAxis = Geom.Unit(Geom.Of(value)); }
        }

        public IVector3d ZAxis
        {
            get { return Geom.Vector(zAxis); }
            set { zAxis = Geom.Unit(Geom.Of(value)); }
        }

        // Maps local coordinates to model coordinates; setting it sets the axes and the origin.
        public IMatrix3d Matrix3d
        {
            get { return Matrix3dClass.FromColumns(xAxis, yAxis, zAxis, origin); }
            set
            {
                Matrix3dClass matrix = Matrix3dClass.Of(value);
                xAxis = matrix.Column(0);
                yAxis = matrix.Column(1);
                zAxis = matrix.Column(2);
                origin = matrix.Column(3);
            }
        }

        public void setFrom(ICS3d source)
        {
            origin = Geom.Of(source.Origin);
            xAxis = Geom.Of(source.XAxis);
            yAxis = Geom.Of(source.YAxis);
            zAxis = Geom.Of(source.ZAxis);
        }

        // Moves the origin by an offset given in this system's own axes.
        public void TranslateCS(IVector3d localOffset)
        {
            origin = Geom.Add(origin, Geom.Add(Geom.Add(Geom.Mul(xAxis, localOffset.x), Geom.Mul(yAxis, localOffset.y)), Geom.Mul(zAxis, localOffset.z)));
        }

        // Turns the other two axes about the own X axis by angle (right-hand rule).
        public void RotateCSAroundX(double angle)
        {
            Turn(ref yAxis, ref zAxis, angle);
        }

        public void RotateCSAroundY(double angle)
        {
            Turn(ref zAxis, ref xAxis, angle);
        }

        public void RotateCSAroundZ(double angle)
        {
            Turn(ref xAxis, ref yAxis, angle);
        }

        private static void Turn(ref double[] first, ref double[] second, double angle)
        {
            double c = Math.Cos(angle), s = Math.Sin(angle);
            double[] a = Geom.Add(Geom.Mul(first, c), Geom.Mul(second, s));
            double[] b = Geom.Sub(Geom.Mul(second, c), Geom.Mul(first, s));
            first = a;
            second = b;
        }

        // The transform that carries this coordinate system onto target.
        public Matrix3d SetToAlignCS(ICS3d target)
        {
            return Matrix3dClass.Of(target.Matrix3d).Times(Matrix3dClass.Of(Matrix3d.Inverse()));
        }

        // Turns the axes one step round: the old Y axis becomes X, Z becomes Y and X becomes Z, so
        // the former YZ plane is the new XY plane. Three calls give the original system back.
        public void ChangeCS2XY()
        {
            double[] oldX = xAxis;
            xAxis = yAxis;
            yAxis = zAxis;
            zAxis = oldX;
        }
    }
}
