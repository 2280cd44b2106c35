/*
 * Exposes a creatable COM grating control that keeps a label database key and a label length for
 * each sub-control picked by a GratingControls value, each with a getter and setter pair. Every
 * call goes to the COM object by its DispId.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace ValsaVel
{
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComSourceInterfaces("ValsaVel._DAstGratingControlEvents\0\0")]
	[Guid("CCDDD738-9CDA-4677-8885-057F0256F61C")]
	public class AstGratingControlClass : _DAstGratingControl, AstGratingControl, _DAstGratingControlEvents_Event
	{
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(2)]
		// GetLabelDBKey
		public virtual extern int GetLabelDBKey(
		GratingControls ctrl);

		/// <summary>
		/// Uses dispatch id 3, one above the matching getter, and both take the GratingControls
		/// value as their first argument.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(3)]
		// SetLabelDBKey
		public virtual extern void SetLabelDBKey(
		GratingControls ctrl,
		int nNewValue);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(4)]
		// GetLabelLength
		public virtual extern int GetLabelLength(
		GratingControls ctrl);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(5)]
		// SetLabelLength
		public virtual extern void SetLabelLength(
		GratingControls ctrl,
		int nNewValue);
	};
}
