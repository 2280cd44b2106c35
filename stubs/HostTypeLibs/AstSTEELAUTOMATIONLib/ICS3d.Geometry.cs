// Stand-in for the host's AstSTEELAUTOMATIONLib type library: ICS3d, a coordinate system (origin
// and three axes). Implemented by DSCGEOMCOMLib.CS3dClass.
using DSCGEOMCOMLib;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface ICS3d
    {
        IPoint3d Origin { get; set; }
        IVector3d XAxis { get; set; }
        IVector3d YAxis { get; set; }
        IVector3d ZAxis { get; set; }
        IMatrix3d Matrix3d { get; set; }
        void setFrom(ICS3d source);
        void TranslateCS(IVector3d localOffset);
        void RotateCSAroundX(double angle);
        void RotateCSAroundY(double angle);
        void RotateCSAroundZ(double angle);
        Matrix3d SetToAlignCS(ICS3d target);
        void ChangeCS2XY();
    }
}
