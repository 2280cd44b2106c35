/*
 * Declares a hidden dispatch-only interface that reads and writes two integer settings, a label DB
 * key and a label length, through late-bound get/set pairs. Each pair is selected by a
 * GratingControls value.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ValsaVel
{
    [ComImport]
    [Guid("6BBA2602-9BD8-4306-B5BB-4CB6CE026B68")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FHidden)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DAstGratingControl
    {
        /// <summary>
        /// Getters return the value directly as int. Each setter takes the same GratingControls
        /// selector as the getter above it, followed by nNewValue.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetLabelDBKey(GratingControls ctrl);

        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetLabelDBKey(GratingControls ctrl, int nNewValue);

        [DispId(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetLabelLength(GratingControls ctrl);

        [DispId(5)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetLabelLength(GratingControls ctrl, int nNewValue);
    }
}
