/*
 * Maps a second creatable COM control class whose methods forward through InternalCall to the
 * native instance. One method sizes the control in pixels; the rest are argument-free commands
 * whose effects stay inside the native object. Events arrive through the implemented events
 * interface.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ValsaVel
{
    [ComImport]
    [Guid("96A00BF4-262B-4AF7-A193-E3D977FCE75F")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl)]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("ASTCONTROLSLib._DLabelDesignerShapeEvents\0\0")]
    public class LabelDesignerShapeClass : _DLabelDesignerShape, LabelDesignerShape, _DLabelDesignerShapeEvents_Event
    {
        /// <summary>
        /// cx and cy are width and height in pixels, per their stdole size aliases. The int result
        /// is the native return value passed straight back.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(7)]
        public virtual extern int SetSize([ComAliasName("stdole.OLE_XSIZE_PIXELS")] int cx, [ComAliasName("stdole.OLE_YSIZE_PIXELS")] int cy);

        /// <summary>
        /// This and the commands after it take no arguments and return nothing, so a call reports
        /// no outcome to the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(8)]
        public virtual extern void bold();

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(9)]
        public virtual extern void italic();

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(10)]
        public virtual extern void Size();

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(11)]
        public virtual extern void Face();

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(12)]
        public virtual extern void color();

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(13)]
        public virtual extern void Token();

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(14)]
        public virtual extern void Function();
    }
}
