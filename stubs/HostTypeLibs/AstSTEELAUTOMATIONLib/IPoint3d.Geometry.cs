// Stand-in for the host's AstSTEELAUTOMATIONLib type library: IPoint3d, a point in 3D model space.
// Implemented by DSCGEOMCOMLib.Point3dClass (stubs/HostTypeLibs/DSCGEOMCOMLib).
using DSCGEOMCOMLib;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IPoint3d
    {
        double x { get; set; }
        double y { get; set; }
        double z { get; set; }
        void Create(double x, double y, double z);
        void setFrom(IPoint3d source);
        void Add(IVector3d vector);
        Vector3d Subtract(IPoint3d point);
        double DistanceTo(IPoint3d point);
        void TransformBy(IMatrix3d matrix);
        void orthoProject(IPlane plane);
        void Project(IPlane plane, IVector3d direction);
    }
}
