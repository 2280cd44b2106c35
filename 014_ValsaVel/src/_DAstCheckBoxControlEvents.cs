/*
 * Declares a dispatch event interface with one Click notification, and the delegate type that
 * managed handlers use for it.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ValsaVel
{
    [ComImport]
    [Guid("74A271AA-92D6-42AE-BA00-5EDB2C1326AA")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DAstCheckBoxControlEvents
    {
        /// <summary>
        /// -600 is the standard OLE dispatch ID for a Click event, so the sink matches the
        /// control's stock click.
        /// </summary>
        [DispId(-600)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Click();
    }
    [ComVisible(false)]
    public delegate void _DAstCheckBoxControlEvents_ClickEventHandler();
}
