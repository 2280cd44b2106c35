/*
 * Exposes a creatable COM model-role control with the same key-selection pair as the material
 * control at dispatch ids 4 and 5, plus a call that sets an object type.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace ValsaVel
{
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComSourceInterfaces("ValsaVel._DAstModelRoleControlEvents\0\0")]
	[Guid("EECAC4EE-AA4C-471C-AD0A-C1557EB828DC")]
	public class AstModelRoleControlClass : _DAstModelRoleControl, AstModelRoleControl, _DAstModelRoleControlEvents_Event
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
		/// Takes a plain int rather than an enum, so the caller must supply whichever numeric
		/// object type the control accepts.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(6)]
		// SetObjectType
		public virtual extern void SetObjectType(
		int objectType);
	};
}
