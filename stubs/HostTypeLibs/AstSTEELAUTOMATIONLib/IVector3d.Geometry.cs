// Stand-in for the host's AstSTEELAUTOMATIONLib type library: IVector3d, a free vector in 3D.
// Implemented by DSCGEOMCOMLib.Vector3dClass. Tolerances of the Is* tests are angles in radians.
using DSCGEOMCOMLib;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IVector3d
    {
        double x { get; set; }
        double y { get; set; }
        double z { get; set; }
        double Length { get; }
        void Create(double x, double y, double z);
        void setFrom(IVector3d source);
        Vector3d Clone();
        Vector3d Add(IVector3d vector);
        void Multiply(double factor);
        void Normalize();
        Vector3d CrossProduct(IVector3d vector);
        double DotProduct(IVector3d vector);
        double GetAngle(IVector3d vector);
        double GetAngleWithReference(IVector3d vector, IVector3d reference);
        bool IsParallelWith(IVector3d vector);
        bool IsParallelTo(IVector3d vector, double tolerance = 1e-6);
        bool IsCodirectionalWith(IVector3d vector);
        bool IsCodirectionalWithTol(IVector3d vector, double tolerance);
        bool IsPerpendicularTo(IVector3d vector);
        void Project(IPlane plane);
        Vector3d ProjectByDir(IPlane plane, IVector3d direction);
        void TransformBy(IMatrix3d matrix);
        void RotateBy(IVector3d axis, double angle);
    }
}
