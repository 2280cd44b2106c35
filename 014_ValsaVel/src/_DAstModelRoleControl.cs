/*
 * Declares a hidden dispatch-only interface with the same key-selection pair as
 * _DAstMaterialControl, plus an integer object-type setter.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ValsaVel
{
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FHidden)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [Guid("D57D8CBF-5EB6-4DB8-B774-C754416C016F")]
    public interface _DAstModelRoleControl
    {
        /// <summary>
        /// DispIds 4 to 6 repeat those of _DAstMaterialControl without conflict, because each
        /// dispatch interface has its own ID space.
        /// </summary>
        [DispId(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SelectItemByKey([MarshalAs(UnmanagedType.BStr)] string Key);

        [DispId(5)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string getSelectedItemKey();

        /// <summary>
        /// objectType is a plain int; which values are valid is decided by the native control.
        /// </summary>
        [DispId(6)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetObjectType(int objectType);
    }
}
