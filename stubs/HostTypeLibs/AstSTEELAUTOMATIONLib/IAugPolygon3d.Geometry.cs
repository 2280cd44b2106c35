// Stand-in for the host's AstSTEELAUTOMATIONLib type library: IAugPolygon3d, a closed planar
// polygon. Implemented by DSCGEOMCOMLib.AugPolygon3dClass.
using DSCGEOMCOMLib;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IAugPolygon3d
    {
        Point3dArray Vertices { get; }
        Extents Extents { get; }
        double Area { get; }
        double Perimeter { get; }
        ePolyValidity Validity { get; }
        Vector3d Normal();
        void AppendVertex(IPoint3d vertex);
        void AppendNewVertex(IPoint3d vertex, object arcCenter, bool clockwise);
        void Reinitialize(bool removeDuplicates);
        void GetMomentsOfInertia(out double ix, out double iy, out double ixy, out Point3d centroid);
        AugPolygonsArray Subtract(IAugPolygon3d polygon, double tolerance);
        AugPolygonsArray SeparateByPolyline(AugPolyline3d polyline, double tolerance);
        Point3dArray IntersectWithCurve(ICurve3d curve);
        void TransformBy(IMatrix3d matrix);
        void orthoProject(IPlane plane);
        void Project(IPlane plane, IVector3d direction);
    }
}
