// Stand-in for the host's AstSTEELAUTOMATIONLib type library: IMatrix3d, an affine 4x4 transform.
// Implemented by DSCGEOMCOMLib.Matrix3dClass.
using DSCGEOMCOMLib;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IMatrix3d
    {
        Matrix3d Inverse();
    }
}
