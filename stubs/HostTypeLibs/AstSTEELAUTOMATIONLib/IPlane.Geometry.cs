// Stand-in for the host's AstSTEELAUTOMATIONLib type library: IPlane, an infinite plane.
// Implemented by DSCGEOMCOMLib.planeClass.
namespace AstSTEELAUTOMATIONLib
{
    public partial interface IPlane
    {
        IVector3d Normal { get; }
        IPoint3d PointOnPlane { get; }
        void CreateFromPointAndNormal(IPoint3d point, IVector3d normal);
        void CreateFromPoints(IPoint3d point1, IPoint3d point2, IPoint3d point3);
        void Translate(double distance);
        double get_DistanceTo(IPoint3d point);
        bool PointIsOnPlaneTol(IPoint3d point, double tolerance);
        bool intersectWithLine(ILine3d line, ref IPoint3d intersection);
        bool intersectWithArc(IArc3d arc, ref int count, ref IPoint3d intersection1, ref IPoint3d intersection2);
    }
}
