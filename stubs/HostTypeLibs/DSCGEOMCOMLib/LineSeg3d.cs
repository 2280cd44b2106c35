// Stand-in for the host's DSCGEOMCOMLib type library: LineSeg3d, a straight segment from a start
// point to an end point. `new LineSeg3d()` creates a LineSeg3dClass (CoClass).
using System.Runtime.InteropServices;
using AstSTEELAUTOMATIONLib;

namespace DSCGEOMCOMLib
{
    [ComImport, Guid("47C62376-04F9-4E36-AB29-6B7FA4FC5E9E"), CoClass(typeof(LineSeg3dClass))]
    public partial interface LineSeg3d : ILine3d
    {
        IPoint3d StartPoint { get; }
        IPoint3d EndPoint { get; }
        double Length { get; }
    }

    public partial class LineSeg3dClass : Line3dClass, LineSeg3d
    {
        private double length;

        public IPoint3d StartPoint
        {
            get { return Geom.Point(origin); }
        }

        public IPoint3d EndPoint
        {
            get { return Geom.Point(At(length)); }
        }

        public double Length
        {
            get { return length; }
        }

        internal override double MinParameter { get { return 0.0; } }
        internal override double MaxParameter { get { return length; } }

        // The segment from point to point + direction.
        public override void CreateFromVectorAndPoint(IPoint3d point, IVector3d direction)
        {
            base.CreateFromVectorAndPoint(point, direction);
            length = direction.Length;
        }

        public override void CreateFromPoints(IPoint3d point1, IPoint3d point2)
        {
            base.CreateFromPoints(point1, point2);
            length = point1.DistanceTo(point2);
        }

        // Same as CreateFromPoints (009's ConstructLineSeg3d calls it late bound).
        public void CreateFromPoints_2(IPoint3d point1, IPoint3d point2)
        {
            CreateFromPoints(point1, point2);
        }
    }
}
