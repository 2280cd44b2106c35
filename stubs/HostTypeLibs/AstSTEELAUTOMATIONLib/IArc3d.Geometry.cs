// Stand-in for the host's AstSTEELAUTOMATIONLib type library: IArc3d, a circular arc (a full
// circle when created from centre, normal and radius). Implemented by DSCGEOMCOMLib.Arc3dClass.
using DSCGEOMCOMLib;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IArc3d : ICurve3d
    {
        IPoint3d Center { get; }
        IVector3d Normal { get; }
        void CreateFromPointAndNormal(IPoint3d center, IVector3d normal, double radius);
        Point3dArray GetTanIntersections(IPoint3d point, bool onlyOnArc);
    }
}
