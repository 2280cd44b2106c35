/*
 * Declares a dispatch event interface whose SelChange passes a name string, and the delegate with
 * the same signature for managed handlers.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ValsaVel
{
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [Guid("1ED58D8E-C456-4BB5-B744-656F26B10A33")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DAstMaterialControlEvents
    {
        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SelChange([MarshalAs(UnmanagedType.BStr)] string name);
    }
    /// <summary>
    /// The delegate repeats the BStr marshaling of SelChange, so handlers receive name as a managed
    /// string.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DAstMaterialControlEvents_SelChangeEventHandler([MarshalAs(UnmanagedType.BStr)] string name);
}
