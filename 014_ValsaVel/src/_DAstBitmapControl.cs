/*
 * Declares a hidden dispatch-only interface whose two late-bound calls set a frame flag and read
 * an image size.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ValsaVel
{
    [ComImport]
    [Guid("30E1DC7A-6136-4898-8D30-9087D945DFF0")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FHidden)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DAstBitmapControl
    {
        [DispId(2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetHasFrame(bool newValue);

        /// <summary>
        /// width and height are passed by ref, so they must be assigned before the call and hold
        /// the native values afterwards.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void GetImageSize(ref int width, ref int height);
    }
}
