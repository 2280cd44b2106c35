/*
 * Exposes a creatable COM control whose methods add or remove accepted class names one at a time,
 * or add a whole class group by subtype name. Its events come through the interface named in
 * ComSourceInterfaces.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace ValsaVel
{
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComSourceInterfaces("ValsaVel._DAstProfileControlEvents\0\0")]
	[Guid("574D51EF-85F9-415C-81CE-5A0FC45B1F79")]
	public class AstComboProfileClass : _DAstProfileControl, AstComboProfile, _DAstProfileControlEvents_Event
	{
		/// <summary>
		/// No managed body: the runtime forwards the call to the COM object, passing the string as
		/// a BSTR under dispatch id 17.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(17)]
		// AppendAcceptedClass
		public virtual extern void AppendAcceptedClass(
			[MarshalAs(UnmanagedType.BStr)]
	string newAcceptedClass);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(18)]
		// RemoveAcceptedClass
		public virtual extern void RemoveAcceptedClass(
			[MarshalAs(UnmanagedType.BStr)]
	string AcceptedClass);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(19)]
		// AppendAcceptedClassGroup
		public virtual extern void AppendAcceptedClassGroup(
			[MarshalAs(UnmanagedType.BStr)]
	string SubtypeName);
	};
}
