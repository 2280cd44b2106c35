/*
 * Declares a dispatch event interface with one argument-free GratingChange notification, and the
 * delegate type used to handle it.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ValsaVel
{
    [ComImport]
    [Guid("5A6B3997-18B9-4381-9A33-7682C33A419F")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DAstGratingControlEvents
    {
        /// <summary>
        /// DispId 1 must match the ID the native control fires with, since the event sink routes
        /// incoming calls by that ID.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void GratingChange();
    }
    [ComVisible(false)]
    public delegate void _DAstGratingControlEvents_GratingChangeEventHandler();
}
