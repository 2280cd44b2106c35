/*
 * Declares the managed COM view of a set of ActiveX controls. It has dispatch interfaces that the
 * program calls to drive a grid, a profile control and a weld control. It also has event
 * interfaces that those controls, plus model-role, unit and bolt-standard controls, call back on,
 * and one delegate per event method with the same signature. Every interface is ComImport with
 * InterfaceType 2 (IDispatch), so each member is reached by its DispId, and those numbers must
 * match the control's type library. No state or logic lives here; all behavior is in the native
 * controls.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace ValsaVel
{
    /// <summary>
    /// Event source for the model-role control: a sink implementing it is called with one string
    /// argument whenever the control raises SelChange.
    /// </summary>
    [Guid("432B184B-B6C5-4FAE-8DC8-2D1F87B73D4E")]
    [TypeLibType(4096)]
    [InterfaceType(2)]
    [ComImport]
    public interface _DAstModelRoleControlEvents
    {
        /// <summary>
        /// The control fires this by DispId 1, so changing that number would stop the call from
        /// reaching this method; the BSTR argument is converted into a managed string before the
        /// handler sees it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(1)]
        void SelChange([MarshalAs(UnmanagedType.BStr)] string name);
    }

    /// <summary>
    /// Has the same parameter list as SelChange, so a handler written for the event can be bound to
    /// this delegate; ComVisible(false) keeps the type out of what COM clients see if the assembly
    /// is exported.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DAstModelRoleControlEvents_SelChangeEventHandler([MarshalAs(UnmanagedType.BStr)] string name);

    /// <summary>
    /// Calls on the grid go through IDispatch by DispId, so declaration order here carries no
    /// meaning, but every DispId must stay equal to the control's own.
    /// </summary>
    [Guid("17E26038-9908-4532-9B64-FF56752EDDB5")]
    [TypeLibType(4112)]
    [InterfaceType(2)]
    [ComImport]
    public interface _DAstOCXGrid
    {
        // DispIds 1 to 8: the grid's properties, which the AxHost wrapper (006) reads and writes.
        [DispId(1)]
        int ColumnCount { get; set; }
        [DispId(2)]
        int RowCount { get; set; }
        [DispId(3)]
        int FixedRowCount { get; set; }
        [DispId(4)]
        int FixedColumnCount { get; set; }
        [DispId(5)]
        IUnitsManager Units { get; set; }
        [DispId(6)]
        bool HeaderSort { get; set; }
        [DispId(7)]
        bool ListMode { get; set; }
        /// <summary>
        /// A property that takes a row index cannot be written as a C# interface property, so it is
        /// split into SpecialName get_ and set_ methods; both carry DispId 8 and the dispatch call
        /// tells reading from writing by its property-get or property-put flag.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [SpecialName]
        [DispId(8)]
        int get_RowHeight(int nRow);

        /// <summary>
        /// The new value comes last, after the index, which is the order a dispatch property put
        /// expects.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [SpecialName]
        [DispId(8)]
        void set_RowHeight(int nRow, int p1);

        /// <summary>
        /// Same split-property pattern as row height, here keyed by column index and sharing DispId
        /// 9.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [SpecialName]
        [DispId(9)]
        int get_ColumnWidth(int nColumn);
        
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [SpecialName]
        [DispId(9)]
        void set_ColumnWidth(int nColumn, int p1);
        
        /// <summary>
        /// Colors cross as OLE_COLOR packed into a uint; in plain RGB form the low byte is red,
        /// then green, then blue, so pure red is 0x000000FF and pure blue 0x00FF0000.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [SpecialName]
        [DispId(10)]
        [return: ComAliasName("stdole.OLE_COLOR")]
        uint get_CellBkColor(int nRow, int nCol);
        
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [SpecialName]
        [DispId(10)]
        void set_CellBkColor(int nRow, int nCol, [ComAliasName("stdole.OLE_COLOR")] uint p2);
        
        /// <summary>
        /// Foreground color uses the same encoding and the same row-then-column index order as the
        /// background color, under DispId 11.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [SpecialName]
        [DispId(11)]
        [return: ComAliasName("stdole.OLE_COLOR")]
        uint get_CellFgColor(int nRow, int nCol);
        
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [SpecialName]
        [DispId(11)]
        void set_CellFgColor(int nRow, int nCol, [ComAliasName("stdole.OLE_COLOR")] uint p2);
        
        /// <summary>
        /// ComAliasName only records the enum's type library name; the value itself crosses as the
        /// enum's number.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [SpecialName]
        [DispId(12)]
        [return: ComAliasName("ASTCONTROLSLib.eColumnType")]
        eColumnType get_ColumnType(int nCol);
        
        /// <summary>
        /// The same column type can also be given up front as an InsertColumn argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [SpecialName]
        [DispId(12)]
        void set_ColumnType(int nCol, [ComAliasName("ASTCONTROLSLib.eColumnType")] eColumnType p1);
        
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [SpecialName]
        [DispId(13)]
        [return: ComAliasName("ASTCONTROLSLib.eColumnDataType")]
        eColumnDataType get_DataTypeForColumn(int nCol);
        
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [SpecialName]
        [DispId(13)]
        void set_DataTypeForColumn(int nCol, [ComAliasName("ASTCONTROLSLib.eColumnDataType")] eColumnDataType p1);
        
        /// <summary>
        /// Units per column follow the same get/set pattern under DispId 14.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [SpecialName]
        [DispId(14)]
        [return: ComAliasName("ASTCONTROLSLib.eColumnUnitType")]
        eColumnUnitType get_ColumnUnits(int nCol);
        
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [SpecialName]
        [DispId(14)]
        void set_ColumnUnits(int nCol, [ComAliasName("ASTCONTROLSLib.eColumnUnitType")] eColumnUnitType p1);
        
        /// <summary>
        /// Cell contents have three typed accessor pairs on one (row, column) address: double under
        /// DispId 15, integer under 16 and text under 17.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [SpecialName]
        [DispId(15)]
        double get_ItemDoubleValue(int nRow, int nCol);
        
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [SpecialName]
        [DispId(15)]
        void set_ItemDoubleValue(int nRow, int nCol, double p2);
        
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [SpecialName]
        [DispId(16)]
        int get_ItemIntegerValue(int nRow, int nCol);
        
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [SpecialName]
        [DispId(16)]
        void set_ItemIntegerValue(int nRow, int nCol, int p2);
        
        /// <summary>
        /// The returned BSTR is copied into a managed string by the marshaler.
        /// </summary>
        [DispId(17)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        string get_ItemTextValue(int nRow, int nCol);
        
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [SpecialName]
        [DispId(17)]
        void set_ItemTextValue(int nRow, int nCol, [MarshalAs(UnmanagedType.BStr)] string p2);
        
        /// <summary>
        /// Row and column of the focused cell come from two separate calls, so a caller pairing
        /// them gets one consistent cell only if focus does not move between the calls.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(18)]
        int GetFocusCellRow();
        
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(19)]
        int GetFocusCellColumn();
        
        /// <summary>
        /// The flag is a 16-bit integer rather than bool, so the caller supplies the numeric value
        /// directly and no bool conversion happens.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(20)]
        void EnableCell(int nRow, int nCol, short bEnable);
        
        /// <summary>
        /// The heading is passed as a BSTR by reference, so the caller must pass an assignable
        /// variable, not a literal, and any string the control writes back replaces the caller's
        /// value. Position, format, column type, data type and units are all set in this one call,
        /// which returns an int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(21)]
        int InsertColumn([MarshalAs(UnmanagedType.BStr)] ref string strHeading, int nFormat, int nCol, [ComAliasName("ASTCONTROLSLib.eColumnType")] eColumnType nType, [ComAliasName("ASTCONTROLSLib.eColumnDataType")] eColumnDataType dataType, [ComAliasName("ASTCONTROLSLib.eColumnUnitType")] eColumnUnitType unitType);

        /// <summary>
        /// Same by-reference heading rule as InsertColumn, with the row position as the second
        /// argument.
        /// </summary>
        [DispId(22)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        int InsertRow([MarshalAs(UnmanagedType.BStr)] ref string strHeading, int nRow);
        
        /// <summary>
        /// The deletion calls 23 to 25 report their outcome as a bool return.
        /// </summary>
        [DispId(23)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        bool DeleteColumn(int nCol);
        
        [DispId(24)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        bool DeleteRow(int nRow);
        
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(25)]
        bool DeleteAllItems();
        
        /// <summary>
        /// The string again goes by reference, so a variable is required at the call site.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(26)]
        void AddStringToControl([MarshalAs(UnmanagedType.BStr)] ref string newValue);
        
        /// <summary>
        /// The sort direction is a 16-bit integer like EnableCell's flag, not a bool.
        /// </summary>
        [DispId(27)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        bool SortItems(int nCol, short bAscending);
        
        /// <summary>
        /// The check state is a short, the same width as the nCheck value the OnCheckBoxClicked
        /// event hands back.
        /// </summary>
        [DispId(28)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void SetChecked(int nRow, int nCol, short nChecked);

        /// <summary>
        /// The sizing calls 29 to 36 return nothing. AutoSizeRow and AutoSizeColumn take an index,
        /// and the others take no arguments.
        /// </summary>
        [DispId(29)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void AutoSizeRow(int nRow);
        
        [DispId(30)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void AutoSizeColumn(int nCol);
        
        [DispId(31)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void AutoSizeRows();
        
        [DispId(32)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void AutoSizeColumns();

        [DispId(33)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void AutoSize();
        
        [DispId(34)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void ExpandColumnsToFit();

        [DispId(35)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void ExpandRowsToFit();
        
        [DispId(36)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void ExpandToFit();

        /// <summary>
        /// Unlike EnableCell, this flag is a real bool, so the two switches are passed in different
        /// forms.
        /// </summary>
        [DispId(37)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void SetEditable(bool bEditable);
        
        [DispId(38)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void RedrawCell(int nRow, int nCol);
        
        /// <summary>
        /// DispId -552 is the standard OLE number for a control's about box, which is how
        /// containers find it.
        /// </summary>
        [DispId(-552)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void AboutBox();
    }

    /// <summary>
    /// A sink for the grid implements these five methods and is called by DispIds 1 to 5.
    /// </summary>
    [Guid("C64A65A8-AD9A-4856-8218-1180EEFCDE65")]
    [TypeLibType(4096)]
    [InterfaceType(2)]
    [ComImport]
    public interface _DAstOCXGridEvents
    {
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(1)]
        void OnLButtonDblClk();

        /// <summary>
        /// Row comes before column here, the same order the grid's cell accessors take, so the pair
        /// can be passed straight back into them.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(2)]
        void OnGridCellEdited(int nRow, int nCol);

        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(3)]
        void OnFillComboItems(int nCol);

        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(4)]
        void OnFillListItems(int nCol);

        /// <summary>
        /// nCheck is a short, matching the width SetChecked takes.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(5)]
        void OnCheckBoxClicked(int nRow, int nCol, short nCheck);
    }

    /// <summary>
    /// Each of these five delegates copies the parameters of one grid event method exactly.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DAstOCXGridEvents_OnCheckBoxClickedEventHandler(int nRow, int nCol, short nCheck);

    [ComVisible(false)]
    public delegate void _DAstOCXGridEvents_OnFillComboItemsEventHandler(int nCol);

    [ComVisible(false)]
    public delegate void _DAstOCXGridEvents_OnFillListItemsEventHandler(int nCol);

    [ComVisible(false)]
    public delegate void _DAstOCXGridEvents_OnGridCellEditedEventHandler(int nRow, int nCol);

    [ComVisible(false)]
    public delegate void _DAstOCXGridEvents_OnLButtonDblClkEventHandler();

    /// <summary>
    /// Profile control members handle accepted classes by name: one adds a class, one removes a
    /// class, and one adds a group given by subtype name.
    /// </summary>
    [Guid("4076768B-993C-48DC-9017-D6BA682946A2")]
    [TypeLibType(4112)]
    [InterfaceType(2)]
    [ComImport]
    public interface _DAstProfileControl
    {
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(17)]
        void AppendAcceptedClass([MarshalAs(UnmanagedType.BStr)] string newAcceptedClass);

        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(18)]
        void RemoveAcceptedClass([MarshalAs(UnmanagedType.BStr)] string AcceptedClass);

        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(19)]
        void AppendAcceptedClassGroup([MarshalAs(UnmanagedType.BStr)] string SubtypeName);
    }

    /// <summary>
    /// Profile events use DispIds 20 to 22. ProfileChanged and CheckPressed carry no arguments, and
    /// DropDown carries three ints.
    /// </summary>
    [Guid("59D7E259-929C-40B4-9900-651F2600E5A8")]
    [TypeLibType(4096)]
    [InterfaceType(2)]
    [ComImport]
    public interface _DAstProfileControlEvents
    {
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(20)]
        void ProfileChanged();

        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(21)]
        void CheckPressed();

        /// <summary>
        /// bShow arrives as an int, not a bool, alongside the x and y values.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(22)]
        void DropDown(int bShow, int x, int y);
    }

    [ComVisible(false)]
    public delegate void _DAstProfileControlEvents_CheckPressedEventHandler();

    [ComVisible(false)]
    public delegate void _DAstProfileControlEvents_DropDownEventHandler(int bShow, int x, int y);

    [ComVisible(false)]
    public delegate void _DAstProfileControlEvents_ProfileChangedEventHandler();

    /// <summary>
    /// ValueChanged has no parameters, so a handler gets no new value through this call itself.
    /// </summary>
    [Guid("1872DBCA-839B-4587-9C08-FCCAB7488496")]
    [TypeLibType(4096)]
    [InterfaceType(2)]
    [ComImport]
    public interface _DAstUnitControlEvents
    {
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(1)]
        void ValueChanged();
    }

    [ComVisible(false)]
    public delegate void _DAstUnitControlEvents_ValueChangedEventHandler();

    /// <summary>
    /// The weld control selects and reports items by an int key, and IsCombiWelding returns a bool.
    /// </summary>
    [Guid("1DCFA644-9428-44B4-930D-CB1ABA8BD352")]
    [TypeLibType(4112)]
    [InterfaceType(2)]
    [ComImport]
    public interface _DAstWeldControl
    {
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void SelectItemByKey(int Key);
        
        /// <summary>
        /// Returns an int of the same type that SelectItemByKey takes.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        int getSelectedItemKey();
        
        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        bool IsCombiWelding();
    }

    /// <summary>
    /// Has the same SelChange shape as the model-role events but its own GUID, so each control's
    /// sink is a separate interface.
    /// </summary>
    [TypeLibType(4096)]
    [Guid("AE1891B7-FA49-4A4E-AA24-51C455CF8B81")]
    [InterfaceType(2)]
    [ComImport]
    public interface _DAstWeldControlEvents
    {
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void SelChange([MarshalAs(UnmanagedType.BStr)] string name);
    }

    [ComVisible(false)]
    public delegate void _DAstWeldControlEvents_SelChangeEventHandler([MarshalAs(UnmanagedType.BStr)] string name);

    /// <summary>
    /// The bolt-standard control raises five separate notifications, DispIds 1 to 5, none of which
    /// carries arguments.
    /// </summary>
    [TypeLibType(4096)]
    [InterfaceType(2)]
    [Guid("8BDCF330-0B41-4FFF-9167-E0867E93BBB9")]
    [ComImport]
    public interface _DBoltStandardsEvents
    {
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(1)]
        void BoltStandardChanged();

        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(2)]
        void BoltMaterialChanged();

        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(3)]
        void BoltSetChanged();

        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(4)]
        void BoltDiameterChanged();

        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(5)]
        void BoltChanged();
    }

    /// <summary>
    /// These five delegates are parameterless, matching the bolt-standard event methods one for
    /// one.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DBoltStandardsEvents_BoltChangedEventHandler();
    [ComVisible(false)]
    public delegate void _DBoltStandardsEvents_BoltDiameterChangedEventHandler();
    [ComVisible(false)]
    public delegate void _DBoltStandardsEvents_BoltMaterialChangedEventHandler();
    [ComVisible(false)]
    public delegate void _DBoltStandardsEvents_BoltSetChangedEventHandler();
    [ComVisible(false)]
    public delegate void _DBoltStandardsEvents_BoltStandardChangedEventHandler();
}
