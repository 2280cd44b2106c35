/*
 * Exposes a creatable COM material control that selects an item by its string key, returns the
 * selected item's key, and sets a grouping role from the eGroupingRole enumeration. Strings cross
 * as BSTRs in both directions.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ValsaVel
{
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComSourceInterfaces("ValsaVel._DAstMaterialControlEvents\0\0")]
	[Guid("7318CBF5-0A83-47DA-9357-192504E946FB")]
	public class AstMaterialControlClass : _DAstMaterialControl, AstMaterialControl, _DAstMaterialControlEvents_Event
	{
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(4)]
		// SelectItemByKey
		public virtual extern void SelectItemByKey(
			[MarshalAs(UnmanagedType.BStr)]
	string Key);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(5)]
		// getSelectedItemKey
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string getSelectedItemKey();

		/// <summary>
		/// ComAliasName records that the parameter's type-library type is the eGroupingRole alias,
		/// so the enum value is passed as that type.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(6)]
		// SetGroupingRole
		public virtual extern void SetGroupingRole(
		[ComAliasName("ValsaVel.eGroupingRole")] eGroupingRole newGroupingRole);
	};
}
