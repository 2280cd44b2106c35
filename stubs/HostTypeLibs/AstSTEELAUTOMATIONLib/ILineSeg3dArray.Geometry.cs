// Stand-in for the host's AstSTEELAUTOMATIONLib type library: ILineSeg3dArray, an ordered list of
// line segments. Implemented by DSCGEOMCOMLib.LineSeg3dArrayClass.
using System.Collections;
using DSCGEOMCOMLib;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface ILineSeg3dArray : IEnumerable
    {
        int Count { get; }
        LineSeg3d this[object index] { get; }
    }
}
