/*
 * Declares managed views of COM components from an ActiveX type library: a creatable grid control
 * class, a weld control class, several option enums and the dual unit interface IUnit. Neither
 * class has managed code; each member is virtual extern and the runtime forwards the call to the
 * COM object, identified by its DispId. Both classes name a source event interface so handlers can
 * be attached through the _Event interfaces they implement. Grid properties that take row or
 * column arguments appear as get_/set_ method pairs sharing one DispId, with the indices passed
 * before the value.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ValsaVel {

    /// <summary>
    /// ComImport with FCanCreate and FControl marks a creatable control whose implementation lives
    /// in the COM server named by the Guid. ClassInterfaceType.None means no class interface is
    /// generated, so callers reach members through the implemented interfaces. The
    /// ComSourceInterfaces string is a null-separated list of event interface names ended by a
    /// double null.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl)]
    [ComSourceInterfaces("ASTCONTROLSLib._DAstOCXGridEvents\0\0")]
    [Guid("02633A54-53DA-4506-A8C5-C510C181F23C")]
    [ClassInterface(ClassInterfaceType.None)]
    public class AstOCXGridClass : _DAstOCXGrid, AstOCXGrid, _DAstOCXGridEvents_Event {

        /// <summary>
        /// The seven plain properties carry only a DispId and are dispatched as COM property gets
        /// and puts; the grid keeps their values, not this class.
        /// </summary>
        [DispId(1)]
        public virtual extern int ColumnCount { get; set; }
        [DispId(2)]
        public virtual extern int RowCount { get; set; }
        [DispId(3)]
        public virtual extern int FixedRowCount { get; set; }
        [DispId(4)]
        public virtual extern int FixedColumnCount { get; set; }
        /// <summary>
        /// Units exchanges an IUnitsManager object reference with the control; its behaviour is
        /// decided by that interface, not here.
        /// </summary>
        [DispId(5)]
        public virtual extern IUnitsManager Units { get; set; }
        [DispId(6)]
        public virtual extern bool HeaderSort { get; set; }
        [DispId(7)]
        public virtual extern bool ListMode { get; set; }
        /// <summary>
        /// SpecialName together with the get_/set_ prefix lets these pairs act as one indexed
        /// property keyed by row; both halves must keep DispId 8 so they address the same property.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(8)]
        public virtual extern int get_RowHeight(int nRow);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(8)]
        public virtual extern void set_RowHeight(int nRow, int p1);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(9)]
        public virtual extern int get_ColumnWidth(int nColumn);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(9)]
        public virtual extern void set_ColumnWidth(int nColumn, int p1);

        /// <summary>
        /// Colours travel as an unsigned 32-bit value carrying the stdole.OLE_COLOR alias, and the
        /// setter takes it last, after the row and column.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(10)]
        [return: ComAliasName("stdole.OLE_COLOR")]
        public virtual extern uint get_CellBkColor(int nRow, int nCol);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(10)]
        public virtual extern void set_CellBkColor(int nRow, int nCol, [ComAliasName("stdole.OLE_COLOR")] uint p2);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(11)]
        [return: ComAliasName("stdole.OLE_COLOR")]
        public virtual extern uint get_CellFgColor(int nRow, int nCol);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(11)]
        public virtual extern void set_CellFgColor(int nRow, int nCol, [ComAliasName("stdole.OLE_COLOR")] uint p2);

        /// <summary>
        /// The column type, data type and unit accessors use the type library's eColumnType,
        /// eColumnDataType and eColumnUnitType, which are different types from the ColumnType,
        /// ColumnDataType and ColumnUnitType enums declared below, so values cross between them
        /// only by explicit cast.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(12)]
        [return: ComAliasName("ASTCONTROLSLib.eColumnType")]
        public virtual extern eColumnType get_ColumnType(int nCol);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(12)]
        public virtual extern void set_ColumnType(int nCol, [ComAliasName("ASTCONTROLSLib.eColumnType")] eColumnType p1);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(13)]
        [return: ComAliasName("ASTCONTROLSLib.eColumnDataType")]
        public virtual extern eColumnDataType get_DataTypeForColumn(int nCol);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(13)]
        public virtual extern void set_DataTypeForColumn(int nCol, [ComAliasName("ASTCONTROLSLib.eColumnDataType")] eColumnDataType p1);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(14)]
        [return: ComAliasName("ASTCONTROLSLib.eColumnUnitType")]
        public virtual extern eColumnUnitType get_ColumnUnits(int nCol);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(14)]
        public virtual extern void set_ColumnUnits(int nCol, [ComAliasName("ASTCONTROLSLib.eColumnUnitType")] eColumnUnitType p1);

        /// <summary>
        /// DispIds 15, 16 and 17 expose the same cell as double, integer and text; which one fits
        /// depends on the column's data type kept inside the control.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(15)]
        public virtual extern double get_ItemDoubleValue(int nRow, int nCol);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(15)]
        public virtual extern void set_ItemDoubleValue(int nRow, int nCol, double p2);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(16)]
        public virtual extern int get_ItemIntegerValue(int nRow, int nCol);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(16)]
        public virtual extern void set_ItemIntegerValue(int nRow, int nCol, int p2);

        /// <summary>
        /// The text is returned as a BSTR and marshalled to a managed string; the setter takes the
        /// string the same way.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(17)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_ItemTextValue(int nRow, int nCol);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(17)]
        public virtual extern void set_ItemTextValue(int nRow, int nCol, [MarshalAs(UnmanagedType.BStr)] string p2);

        /// <summary>
        /// The focused cell is read as two separate calls, row and then column, so the pair is only
        /// consistent if focus does not move between them.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(18)]
        public virtual extern int GetFocusCellRow();

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(19)]
        public virtual extern int GetFocusCellColumn();

        /// <summary>
        /// The enable flag is passed as a 16-bit integer rather than bool, matching the signature
        /// in the type library; SortItems and SetChecked take their flags the same way.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(20)]
        public virtual extern void EnableCell(int nRow, int nCol, short bEnable);

        /// <summary>
        /// The heading is passed by reference as a BSTR, so the control may write back to the
        /// caller's string; the int result comes straight from the control.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(21)]
        public virtual extern int InsertColumn(
            [MarshalAs(UnmanagedType.BStr)] ref string strHeading,
            int nFormat,
            int nCol,
            [ComAliasName("ASTCONTROLSLib.eColumnType")] eColumnType nType,
            [ComAliasName("ASTCONTROLSLib.eColumnDataType")] eColumnDataType dataType,
            [ComAliasName("ASTCONTROLSLib.eColumnUnitType")] eColumnUnitType unitType);

        /// <summary>
        /// InsertRow follows the same by-reference heading convention as InsertColumn, with the
        /// target row index second.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(22)]
        public virtual extern int InsertRow([MarshalAs(UnmanagedType.BStr)] ref string strHeading, int nRow);

        /// <summary>
        /// The delete methods report their outcome as bool instead of throwing, so callers must
        /// check the result.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(23)]
        public virtual extern bool DeleteColumn(int nCol);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(24)]
        public virtual extern bool DeleteRow(int nRow);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(25)]
        public virtual extern bool DeleteAllItems();

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(26)]
        public virtual extern void AddStringToControl([MarshalAs(UnmanagedType.BStr)] ref string newValue);

        /// <summary>
        /// The sort column comes first and the direction flag second, as a 16-bit integer.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(27)]
        public virtual extern bool SortItems(int nCol, short bAscending);

        /// <summary>
        /// The checked state is a 16-bit integer rather than bool, so values other than zero and
        /// one reach the control unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(28)]
        public virtual extern void SetChecked(int nRow, int nCol, short nChecked);

        /// <summary>
        /// The AutoSize and ExpandToFit methods take no arguments beyond an optional row or column
        /// index and return nothing; layout is recomputed inside the control.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(29)]
        public virtual extern void AutoSizeRow(int nRow);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(30)]
        public virtual extern void AutoSizeColumn(int nCol);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(31)]
        public virtual extern void AutoSizeRows();

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(32)]
        public virtual extern void AutoSizeColumns();

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(33)]
        public virtual extern void AutoSize();

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(34)]
        public virtual extern void ExpandColumnsToFit();

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(35)]
        public virtual extern void ExpandRowsToFit();

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(36)]
        public virtual extern void ExpandToFit();

        /// <summary>
        /// Unlike the short flags above, SetEditable takes a managed bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(37)]
        public virtual extern void SetEditable(bool bEditable);

        /// <summary>
        /// RedrawCell asks the control to repaint one cell, addressed by row then column.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(38)]
        public virtual extern void RedrawCell(int nRow, int nCol);

        /// <summary>
        /// DispId -552 is the standard OLE dispatch identifier for an AboutBox method.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(-552)]
        public virtual extern void AboutBox();
    }

    /// <summary>
    /// Declared the same way as the grid class, this weld control exposes three members selecting
    /// and reading items by integer key.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl)]
    [ComSourceInterfaces("ASTCONTROLSLib._DAstWeldControlEvents\0\0")]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("C90B8331-9DA7-41DD-8D66-1EA945C33621")]
    public class AstWeldControlClass : _DAstWeldControl, AstWeldControl, _DAstWeldControlEvents_Event {

        /// <summary>
        /// SelectItemByKey and getSelectedItemKey pass the same integer key in opposite directions,
        /// so a key read back can be used to restore a selection.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        public virtual extern void SelectItemByKey(int Key);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        public virtual extern int getSelectedItemKey();

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        public virtual extern bool IsCombiWelding();
    }

    /// <summary>
    /// Values from kAnglePage on are single bits 1, 2, 4, 8 and 16, so pages can be combined with
    /// bitwise OR; kAllPages is 255, all eight low bits set, and kNull is 0. The enum has no Flags
    /// attribute, so ToString shows combined values as numbers.
    /// </summary>
    public enum FirstPage {
        kNull,
        kAnglePage,
        kAreaPage,
        /// <summary>
        /// kWeightPage is set explicitly to 4 because implicit numbering would have given 3, which
        /// overlaps kAnglePage and kAreaPage.
        /// </summary>
        kWeightPage = 4,
        kLengthPage = 8,
        kWeightPerDistancePage = 16,
        kAllPages = 255
    }

    /// <summary>
    /// Members number implicitly from zero: kEditBox is 0 and kButton is 5.
    /// </summary>
    public enum ColumnType {
        kEditBox,
        kListBox,
        kComboBox,
        kCheckBox,
        kProfileEdit,
        kButton
    }

    /// <summary>
    /// Numbered 0 to 3, from kUnits to kString.
    /// </summary>
    public enum ColumnDataType {
        kUnits,
        kDouble,
        kInteger,
        kString
    }

    /// <summary>
    /// Numbered 0 to 7 in declaration order; inserting a member would shift every later value.
    /// </summary>
    public enum ColumnUnitType {
        kUnitDistance,
        kUnitAngle,
        kUnitWeight,
        kUnitDistanceGUI,
        kUnitArea,
        kUnitVolume,
        kUnitForce,
        kUnitMoment
    }

    /// <summary>
    /// Starts at 1, so the default value 0 of this enum matches no named member.
    /// </summary>
    public enum GroupingRole {
        kBeam = 1,
        kPlate = 2
    }
    /// <summary>
    /// kGratingStandard is 0 and kGratingVariable is 1; the trailing comma is allowed by C# and
    /// adds nothing.
    /// </summary>
    public enum GratingType {
        kGratingStandard,
        kGratingVariable,
    }

    /// <summary>
    /// Numbered 0 to 2, from kType to kSize.
    /// </summary>
    public enum GratingControls {
        kType,
        kClass,
        kSize
    }

    /// <summary>
    /// FDual with FDispatchable means IUnit can be called through IDispatch or through its vtable;
    /// for the vtable path the runtime maps slots by declaration order, so members must not be
    /// reordered or removed.
    /// </summary>
    [ComImport]
    [Guid("D2834F53-29B6-4EFB-95BE-98E136714A63")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface IUnit {

        /// <summary>
        /// Despite holding a setting, UseRegionalSettings is typed int, not bool; both accessors
        /// repeat DispId 1 so they map to the same property.
        /// </summary>
        [DispId(1)]
        int UseRegionalSettings {
            [DispId(1)]
            get;
            [DispId(1)]
            [param: In]
            set;
        }

        /// <summary>
        /// The three keys come back through out parameters in a single call, and setKeys takes them
        /// in the same order.
        /// </summary>
        [DispId(2)]
        void getKeys(
      out int unitKey,
      out int reprKey,
      out int precKey);

        [DispId(3)]
        void setKeys(
      [In] int unitKey,
      [In] int reprKey,
      [In] int precKey);

        [DispId(4)]
        int getPrecision();

        [DispId(5)]
        void setPrecision(
          [In] int pValue);

        /// <summary>
        /// getMillimeters, getDegrees, getGrams, getKiloNewton and getKiloNewtonMeter take a BSTR
        /// and return a double; the conversion is done by the COM object.
        /// </summary>
        [DispId(6)]
        double getMillimeters(
          [In, MarshalAs(UnmanagedType.BStr)] string pString);

        /// <summary>
        /// pTrimRight is an int flag, and the result returns as a BSTR.
        /// </summary>
        [DispId(7)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string getDisplayString(
          [In] double pValue,
          [In] int pTrimRight);

        [DispId(8)]
        double getFactor();

        [DispId(9)]
        void setFactor(
          [In] double pioValue);

        /// <summary>
        /// isAngle, isDecimal, isFractional and isValidString return int rather than bool, so
        /// callers compare against zero.
        /// </summary>
        [DispId(10)]
        int isAngle();

        [DispId(11)]
        double getDegrees(
          [In, MarshalAs(UnmanagedType.BStr)] string pString);

        [DispId(12)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string getSymbol();

        [DispId(13)]
        int isDecimal();

        [DispId(14)]
        int isFractional();

        [DispId(15)]
        double getGrams(
          [In, MarshalAs(UnmanagedType.BStr)] string pString);

        /// <summary>
        /// The setSystemOf methods take no arguments and return nothing; each selects which
        /// quantity the unit object handles.
        /// </summary>
        [DispId(16)]
        void setSystemOfDistance();

        [DispId(17)]
        void setSystemOfWeight();

        [DispId(18)]
        void setSystemOfAngle();

        [DispId(19)]
        void setSystemOfArea();

        [DispId(20)]
        void setSystemOfVolume();

        [DispId(21)]
        int isValidString([In, MarshalAs(UnmanagedType.BStr)] string pString);

        [DispId(22)]
        void setSystemOfForce();

        [DispId(23)]
        void setSystemOfMoment();

        [DispId(24)]
        void setSystemOfWeightPerDistance();

        [DispId(25)]
        void setSystemOfAreaPerDistance();

        [DispId(26)]
        double getKiloNewton(
          [In, MarshalAs(UnmanagedType.BStr)] string pString);

        [DispId(27)]
        double getKiloNewtonMeter(
          [In, MarshalAs(UnmanagedType.BStr)] string pString);

        /// <summary>
        /// setUseCosmeticDefaults passes its flag as an int, like the other int-typed switches on
        /// this interface.
        /// </summary>
        [DispId(28)]
        void setUseCosmeticDefaults(
          [In] int pValue);

        [DispId(29)]
        void setSystemOfStress();

        [DispId(30)]
        void setSystemOfSectionModulus();

        [DispId(31)]
        void setSystemOfMomentInertia();
    }
}
