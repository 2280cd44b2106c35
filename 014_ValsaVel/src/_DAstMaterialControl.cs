/*
 * Declares a hidden dispatch-only interface that selects an item by string key, returns the
 * selected key, and sets a grouping role.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ValsaVel
{
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FHidden)]
    [Guid("9828613E-D802-4FEE-BA18-0D7043745142")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DAstMaterialControl
    {
        [DispId(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SelectItemByKey([MarshalAs(UnmanagedType.BStr)] string Key);

        /// <summary>
        /// The key comes back as a BSTR, which the marshaler turns into a managed string and then
        /// frees. A null BSTR arrives as null.
        /// </summary>
        [DispId(5)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string getSelectedItemKey();

        [DispId(6)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetGroupingRole([ComAliasName("ASTCONTROLSLib.eGroupingRole")] eGroupingRole newGroupingRole);
    }
}
