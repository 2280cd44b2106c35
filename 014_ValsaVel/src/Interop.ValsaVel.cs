/*
 * Declares the managed view of a COM label-designer component: three dispatch-only interfaces, an
 * event delegate, and the enums used for grid columns, unit pages and grouping. Each interface
 * member is reached through IDispatch by its DispId, so the number, not the method name or its
 * position, selects what the component runs. _DLabelDesignerEvents is the outgoing interface, and
 * its OnTextChanged matches the parameterless delegate. The enums carry alias members that reuse
 * existing values, so differently spelled names compile to the same integers.
 */
namespace ValsaVel
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    
    
    /// <summary>
    /// TypeLibType 4112 combines FHidden (16) and FDispatchable (4096), and InterfaceType 2 is
    /// InterfaceIsIDispatch, so calls go through IDispatch::Invoke rather than a vtable. ComImport
    /// means the runtime supplies the implementation, and the Guid must match the component's
    /// registered interface ID or casting a COM object to this interface fails.
    /// </summary>
    [TypeLibType(((short)(4112)))]
    [Guid("AFCE4983-3953-4A53-9B59-3B5CEDC8D56B")]
    [ComImport()]
    [InterfaceType(((short)(2)))]
    public interface _DLabelDesigner
    {
        
        /// <summary>
        /// DispIds here start at 3, and changing one routes the call to a different member of the
        /// component. The IUnknown marshalling passes the object's COM identity rather than a
        /// dispatch pointer.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetGenericString([MarshalAs(UnmanagedType.IUnknown)] object pUnk);
        
        [DispId(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetListOfSizes([MarshalAs(UnmanagedType.IUnknown)] object pUnk);
        
        [DispId(5)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetDefaultFont([MarshalAs(UnmanagedType.BStr)] string lpszFontFace);
        
        [DispId(6)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetDefaultSize(double dSize);
        
        [DispId(7)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetDefaultColor(int colorIdx);
        
        [DispId(8)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetGUIIUnits([MarshalAs(UnmanagedType.IUnknown)] object pUnk);
        
        /// <summary>
        /// This flag, like those of SetDefaultBold, SetDefaultItalic and SetDefaultUnderline, is
        /// declared as int rather than bool, so callers pass an integer themselves.
        /// </summary>
        [DispId(9)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Enable(int bEnable);
        
        /// <summary>
        /// The component fills ret as an out value, so callers read it after the call returns,
        /// while nCode is passed through as a plain int.
        /// </summary>
        [DispId(10)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void ProcessKeyDown(int nCode, out int ret);
        
        [DispId(11)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetGenericStringGroups([MarshalAs(UnmanagedType.IUnknown)] object pUnk);
        
        [DispId(12)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetObjectTypeKey(int Key);
        
        [DispId(13)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetGenericStringForExamples([MarshalAs(UnmanagedType.IUnknown)] object pUnk);
        
        [DispId(14)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetBkColor(int color);
        
        [DispId(15)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetDefaultBold(int bold);
        
        [DispId(16)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetDefaultItalic(int italic);
        
        [DispId(17)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetDefaultUnderline(int underline);
    }
    
    /// <summary>
    /// Only FDispatchable (4096) is set, so unlike the other two interfaces this one is not hidden.
    /// The component calls into it, and DispId 1 is its only event.
    /// </summary>
    [Guid("2D7E932C-4677-4509-880E-C453E83366F8")]
    [TypeLibType(((short)(4096)))]
    [ComImport()]
    [InterfaceType(((short)(2)))]
    public interface _DLabelDesignerEvents
    {
        
        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnTextChanged();
    }
    
    [Guid("5863B4CA-A423-468F-8BDF-B56EFCD3EAA3")]
    [TypeLibType(((short)(4112)))]
    [ComImport()]
    [InterfaceType(((short)(2)))]
    public interface _DLabelDesignerShape
    {
        
        /// <summary>
        /// The ComAliasName attributes only record stdole pixel-size type names for tooling, so
        /// both values still marshal as plain int. PreserveSig keeps the int result exactly as the
        /// component returns it.
        /// </summary>
        [DispId(7)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int SetSize([ComAliasName("stdole.OLE_XSIZE_PIXELS")] int cx, [ComAliasName("stdole.OLE_YSIZE_PIXELS")] int cy);
        
        /// <summary>
        /// These DispIds (8 to 14) overlap those of _DLabelDesigner without conflict, because each
        /// dispatch interface resolves its own ids.
        /// </summary>
        [DispId(8)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void bold();
        
        [DispId(9)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void italic();
        
        [DispId(10)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Size();
        
        [DispId(11)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Face();
        
        [DispId(12)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void color();
        
        [DispId(13)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Token();
        
        [DispId(14)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Function();
    }
    
    /// <summary>
    /// ComVisible(false) keeps this delegate out of any exported type library, and its empty
    /// signature mirrors OnTextChanged.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DLabelDesignerEvents_OnTextChangedEventHandler();
    
    public enum eColumnType
    {
        
        kEditBox = 0,
        
        kListBox = 1,
        
        kComboBox = 2,
        
        kCheckBox = 3,
        
        kProfileEdit = 4,
        
        kButton = 5,
        
        // The names the grid dialogs of 008 and 010 spell for an edit column.
        EDIT_COMBO = kEditBox,
        /// <summary>
        /// Because these aliases share the value 0, Enum.ToString or Enum.GetName on 0 may return
        /// any of these names, and a switch cannot list two of them as separate cases.
        /// </summary>
        ctEdit = kEditBox,
        ectMasked = kEditBox,
        ctTextBox = kEditBox,
        eCOL_TEXT = kEditBox,
    }
    
    public enum eColumnDataType
    {
        
        kUnits = 0,
        
        kDouble = 1,
        
        kInteger = 2,
        
        kString = 3,
        
        // The names the grid dialogs of 008 and 010 spell for text and double columns.
        STRING = kString,
        /// <summary>
        /// For example, eColumnDataType.cdtText == eColumnDataType.kString is true, and Enum.Parse
        /// of "gdtTextOnly" yields 3.
        /// </summary>
        gdtTextOnly = kString,
        cdtText = kString,
        FLOAT_TYPE = kDouble,
        gdtDouble = kDouble,
        ecdtDouble = kDouble,
        cdtDouble = kDouble,
        eTypeReal = kDouble,
    }
    
    public enum eColumnUnitType
    {
        
        kUnitDistance = 0,
        
        kUnitAngle = 1,
        
        kUnitWeight = 2,
        
        kUnitDistanceGUI = 3,
        
        kUnitArea = 4,
        
        kUnitVolume = 5,
        
        kUnitForce = 6,
        
        kUnitMoment = 7,
        
        // The names the grid dialogs of 008 and 010 spell for force and moment (force times length) columns.
        UFORCE = kUnitForce,
        utForce = kUnitForce,
        ecutUnitOfForce = kUnitForce,
        cutForce = kUnitForce,
        eColUnitForce = kUnitForce,
        utMoment = kUnitMoment,
        ecutUnitOfMoment = kUnitMoment,
        cutMoment = kUnitMoment,
        /// <summary>
        /// eColUnitFMLength equals kUnitMoment (7), not kUnitDistance (0).
        /// </summary>
        eColUnitFMLength = kUnitMoment,
    }
    
    public enum eFirstPage
    {
        
        /// <summary>
        /// Each value is a single bit, so pages can be combined with |, and for example kAnglePage
        /// | kLengthPage is 9. Without a Flags attribute, ToString of such a combination prints the
        /// number.
        /// </summary>
        kAnglePage = 1,
        
        kAreaPage = 2,
        
        kWeightPage = 4,
        
        kLengthPage = 8,
        
        kWeightPerDistancePage = 16,
        
        /// <summary>
        /// 255 sets all eight low bits, including 32, 64 and 128, which name no page here, so a
        /// test like (value &amp; kAllPages) == kAllPages is false unless those bits are set too.
        /// </summary>
        kAllPages = 255,
        
        /// <summary>
        /// kNull (0) has no bit set, so HasFlag(kNull) is always true, and an equality test with ==
        /// is needed instead.
        /// </summary>
        kNull = 0,
    }
    
    public enum eGroupingRole
    {
        
        /// <summary>
        /// Numbering starts at 1, so default(eGroupingRole) is 0, which is not a named member.
        /// </summary>
        kBeam = 1,
        
        kPlate = 2,
    }
}
