// Stand-in for the host's AstSTEELAUTOMATIONLib type library: ICurve3d, the common interface of
// lines, line segments and arcs. Implemented by the DSCGEOMCOMLib curve classes.
using DSCGEOMCOMLib;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface ICurve3d
    {
        Point3dArray IntersectCurve(ICurve3d curve);
    }
}
