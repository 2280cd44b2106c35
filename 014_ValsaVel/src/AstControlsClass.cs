/*
 * Exposes a creatable COM bitmap control with two calls: one switches its frame on or off, and the
 * other reads the image dimensions.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace ValsaVel
{
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComSourceInterfaces("ValsaVel._DAstBitmapControlEvents\0\0")]
	[Guid("916DA9C4-75E2-46C6-A41F-E1522ECCF871")]
	public class AstControlsClass : _DAstBitmapControl, AstControls, _DAstBitmapControlEvents_Event
	{
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(2)]
		// SetHasFrame
		public virtual extern void SetHasFrame(
			bool newValue);

		/// <summary>
		/// Results come back through the two ref arguments, so the caller passes variables that
		/// receive the width and height.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(3)]
		// GetImageSize
		public virtual extern void GetImageSize(
		ref int width,
		ref int height);
	};
}
