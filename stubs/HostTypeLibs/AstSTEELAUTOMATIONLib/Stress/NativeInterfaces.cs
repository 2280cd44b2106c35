// Stand-in for the host's type library, stress area's part: the interfaces the design modules hand
// to the native joints utility library (JointsUtilities.cs) are IUnknown-based, as mono builds its
// COM callable wrappers only for those; through them the managed side gets its objects back.
using System.Runtime.InteropServices;

namespace AstSTEELAUTOMATIONLib
{
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public partial interface IPoint3dArray
    {
    }

    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public partial interface IVector3d
    {
    }

    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public partial interface IBeam
    {
    }

    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public partial interface IStraightBeam
    {
    }

    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public partial interface IStressModuleJoint
    {
    }
}
