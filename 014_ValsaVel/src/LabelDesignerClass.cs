/*
 * Maps a creatable COM control class so .NET code can instantiate it and set its defaults: font
 * face, size, colour index, bold, italic and underline. It also sets background colour, several
 * inputs passed as IUnknown objects, an object type key, and key handling. Each method is extern
 * InternalCall, so the runtime forwards it to the native instance. The class holds no managed
 * state, and its events come through the implemented events interface.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ValsaVel
{
    /// <summary>
    /// With ComImport and FCanCreate, new LabelDesignerClass() creates the native object by the
    /// Guid above. ClassInterface None means no class interface is generated. The
    /// ComSourceInterfaces string is a NUL-separated list ended by a double NUL, here naming one
    /// event source.
    /// </summary>
    [ComImport]
    [Guid("17E31323-F78C-4F94-AEFE-0C249D07EED7")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl)]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("ASTCONTROLSLib._DLabelDesignerEvents\0\0")]
    public class LabelDesignerClass : _DLabelDesigner, LabelDesigner, _DLabelDesignerEvents_Event
    {
        /// <summary>
        /// pUnk is marshaled as a raw IUnknown, so any COM-visible object can be passed; no managed
        /// type check is done here.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        public virtual extern void SetGenericString([MarshalAs(UnmanagedType.IUnknown)] object pUnk);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        public virtual extern void SetListOfSizes([MarshalAs(UnmanagedType.IUnknown)] object pUnk);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5)]
        public virtual extern void SetDefaultFont([MarshalAs(UnmanagedType.BStr)] string lpszFontFace);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(6)]
        public virtual extern void SetDefaultSize(double dSize);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(7)]
        public virtual extern void SetDefaultColor(int colorIdx);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(8)]
        public virtual extern void SetGUIIUnits([MarshalAs(UnmanagedType.IUnknown)] object pUnk);

        /// <summary>
        /// Flags here and in SetDefaultBold, SetDefaultItalic and SetDefaultUnderline are ints, not
        /// bool, so they are passed as plain integers.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(9)]
        public virtual extern void Enable(int bEnable);

        /// <summary>
        /// The result comes back only through the out parameter ret, which the caller reads after
        /// the call returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(10)]
        public virtual extern void ProcessKeyDown(int nCode, out int ret);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(11)]
        public virtual extern void SetGenericStringGroups([MarshalAs(UnmanagedType.IUnknown)] object pUnk);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(12)]
        public virtual extern void SetObjectTypeKey(int Key);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(13)]
        public virtual extern void SetGenericStringForExamples([MarshalAs(UnmanagedType.IUnknown)] object pUnk);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(14)]
        public virtual extern void SetBkColor(int color);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(15)]
        public virtual extern void SetDefaultBold(int bold);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(16)]
        public virtual extern void SetDefaultItalic(int italic);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(17)]
        public virtual extern void SetDefaultUnderline(int underline);
    }
}
