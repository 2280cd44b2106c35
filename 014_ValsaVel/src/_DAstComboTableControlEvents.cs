/*
 * Declares a dispatch event interface with a single argument-free SelChange notification, and the
 * matching delegate for managed handlers.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ValsaVel
{
    [ComImport]
    [Guid("8ADD9221-9FB4-4C31-BDFA-3B81983C0DEB")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DAstComboTableControlEvents
    {
        [DispId(7)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SelChange();
    }
    /// <summary>
    /// ComVisible(false) keeps the delegate out of COM. Its empty parameter list mirrors SelChange,
    /// so handlers fit the event.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DAstComboTableControlEvents_SelChangeEventHandler();
}
