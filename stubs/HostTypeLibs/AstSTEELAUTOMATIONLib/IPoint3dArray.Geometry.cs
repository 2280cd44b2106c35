// Stand-in for the host's AstSTEELAUTOMATIONLib type library: IPoint3dArray, an ordered list of
// points. Implemented by DSCGEOMCOMLib.Point3dArrayClass.
using System.Collections;
using DSCGEOMCOMLib;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IPoint3dArray : IEnumerable
    {
        int Count { get; }
        Point3d this[object index] { get; }
        void Add(IPoint3d point);
        void Clear();
    }
}
