// Stand-in for the host's AstSTEELAUTOMATIONLib type library: ILine3d, a line through a point
// along a direction. Implemented by DSCGEOMCOMLib.Line3dClass (infinite) and LineSeg3dClass.
namespace AstSTEELAUTOMATIONLib
{
    public partial interface ILine3d : ICurve3d
    {
        IPoint3d Origin { get; }
        IVector3d Direction { get; }
        void CreateFromVectorAndPoint(IPoint3d point, IVector3d direction);
        void CreateFromPoints(IPoint3d point1, IPoint3d point2);
    }
}
