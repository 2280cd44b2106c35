/*
 * Wraps an ActiveX grid control so Windows Forms code can host it, forwarding each property and
 * method to the COM object and turning the control's callbacks into .NET events. The AxHost base
 * creates the COM object from the CLSID and then calls the overrides here. AttachInterfaces stores
 * the typed control in ocx. CreateSink connects an AxAstOCXGridEventMulticaster to the control's
 * event interface, and DetachSink later disconnects it. Every forwarding member throws
 * InvalidActiveXStateException while ocx is null. Incoming COM events reach the public events
 * through the internal Raise methods.
 */
namespace AxValsaVel
{
  using System;
  using System.Windows.Forms;
  using System.ComponentModel;
  using System.Drawing;
  using Microsoft.Win32;
  using System.Runtime.InteropServices;

  /// <summary>
  /// DefaultEvent makes a designer double-click create an OnLButtonDblClk handler, and the
  /// ClsidAttribute GUID is the same one passed to the base constructor below.
  /// </summary>
  [DefaultEvent("OnLButtonDblClk")]
  [AxHost.ClsidAttribute("{02633a54-53da-4506-a8c5-c510c181f23c}")]
  [DesignTimeVisible(true)]
  public class AxAstOCXGrid : System.Windows.Forms.AxHost
  {
      /// <summary>
      /// Typed handle to the hosted control: it is null until AttachInterfaces succeeds, which is
      /// why every member checks it first.
      /// </summary>
      private ValsaVel._DAstOCXGrid ocx = null;
      /// <summary>
      /// Kept as a field so the sink object passed to the connection point stays referenced by the
      /// wrapper for as long as the connection exists.
      /// </summary>
      private AxAstOCXGridEventMulticaster eventMulticaster = null;

      /// <summary>
      /// The base class uses this CLSID string to create the COM object when the control is
      /// instantiated, so it must match the ClsidAttribute on the class.
      /// </summary>
      public AxAstOCXGrid() : 
              base("02633a54-53da-4506-a8c5-c510c181f23c")
      {
          // Routes the designer's About command to AboutBox, which throws if the control has not
          // been attached yet.
          SetAboutBoxDelegate(new AboutBoxDelegate(AboutBox));
      }
	
      #region RaiseEvents
      /// <summary>
      /// Called only by the event multicaster with this wrapper as sender. When no handler is
      /// subscribed, the null check turns the event into a no-op instead of a
      /// NullReferenceException.
      /// </summary>
      internal void RaiseOnOnLButtonDblClk(object sender, System.EventArgs e)
      {
          if (OnLButtonDblClk != null)
              OnLButtonDblClk(sender, e);
      }

      /// <summary>
      /// The event object built by the multicaster carries the row and column the control reported,
      /// unchanged.
      /// </summary>
      internal void RaiseOnOnGridCellEdited(object sender,_DAstOCXGridEvents_OnGridCellEditedEvent e)
      {
          if (OnGridCellEdited != null)
              OnGridCellEdited(sender, e);
      }

      /// <summary>
      /// Receives a column index only; no row is supplied with this notification.
      /// </summary>
      internal void RaiseOnOnFillComboItems(object sender,_DAstOCXGridEvents_OnFillComboItemsEvent e)
      {
          if (OnFillComboItems != null)
              OnFillComboItems(sender, e);
      }

      /// <summary>
      /// Same shape as the combo-items event: a single column index built by the multicaster.
      /// </summary>
      internal void RaiseOnOnFillListItems(object sender,_DAstOCXGridEvents_OnFillListItemsEvent e)
      {
          if (OnFillListItems != null)
              OnFillListItems(sender, e);
      }

      /// <summary>
      /// Passes on the row, column and the short check value exactly as the control sent them.
      /// </summary>
      internal void RaiseOnOnCheckBoxClicked(object sender,_DAstOCXGridEvents_OnCheckBoxClickedEvent e)
      {
          if (OnCheckBoxClicked != null)
              OnCheckBoxClicked(sender, e);
      }
      #endregion

      /// <summary>
      /// Live connection between the control's event source and eventMulticaster. It is set by
      /// CreateSink and released by DetachSink.
      /// </summary>
      private ConnectionPointCookie cookie;
      #region Attach/Detach
      /// <summary>
      /// AxHost calls this to subscribe to the control's events. It passes ocx to the connection
      /// point, so it depends on AttachInterfaces having already stored the control. Any exception
      /// is discarded, which leaves the wrapper running but with no events arriving.
      /// </summary>
      protected override void CreateSink()
      {
         try 
         {
           eventMulticaster = new AxAstOCXGridEventMulticaster(this);
           // The event interface type selects which connection point on the control receives the
           // multicaster as its sink.
           cookie = new ConnectionPointCookie(ocx, eventMulticaster, typeof(ValsaVel._DAstOCXGridEvents));
         }
         catch (Exception)
         {
         }
      }

      /// <summary>
      /// If CreateSink never got as far as creating the cookie, the call below throws
      /// NullReferenceException, and the catch absorbs that as well.
      /// </summary>
      protected override void DetachSink()
      {
          try
          {
              cookie.Disconnect();
          }
          catch (Exception)
          {
          }
      }

      /// <summary>
      /// GetOcx returns the underlying COM object, and the cast to the dispatch interface is what
      /// all forwarding members use. If the cast fails, ocx stays null and later calls throw
      /// InvalidActiveXStateException rather than this method failing.
      /// </summary>
      protected override void AttachInterfaces()
      {
         try 
         {
           ocx = (ValsaVel._DAstOCXGrid) this.GetOcx();
         }
         catch (Exception)
         {
         }
      }
		
      #endregion

      #region IAxAstOCXGrid Interface

            /// <summary>
            /// Hidden serialization keeps the forms designer from writing this value into generated
            /// code, so the column count has to be set at run time once the control exists. The
            /// DispId ties the property to the control's dispatch member 1.
            /// </summary>
            [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
            [DispId(1)]
            public virtual int ColumnCount
            {
                get
                {
                    // A null ocx means the control is not attached yet, for example before its
                    // handle is created or after the cast in AttachInterfaces failed. The
                    // exception names the property and whether a get or a set was attempted.
                    if (ocx == null)
                        throw new AxHost.InvalidActiveXStateException("ColumnCount",            
                            AxHost.ActiveXInvokeKind.PropertyGet);
                    return ocx.ColumnCount;
                }
                set
                {
                    if (ocx == null)
                        throw new AxHost.InvalidActiveXStateException("ColumnCount", 
                            AxHost.ActiveXInvokeKind.PropertySet);
                    ocx.ColumnCount = value;
                }
            }

            /// <summary>
            /// Same pattern as ColumnCount on dispatch id 2. The value goes straight to the control
            /// with no range check here, so the control decides what a negative or zero count does.
            /// </summary>
            [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
            [DispId(2)]
            public virtual int RowCount
            {
                get
                {
                    if (ocx == null)
                        throw new AxHost.InvalidActiveXStateException("RowCount",            
                            AxHost.ActiveXInvokeKind.PropertyGet);
                    return ocx.RowCount;
                }
                set
                {
                    if (ocx == null)
                        throw new AxHost.InvalidActiveXStateException("RowCount", 
                            AxHost.ActiveXInvokeKind.PropertySet);
                    ocx.RowCount = value;
                }
            }

            /// <summary>
            /// Forwarded unchanged on dispatch id 3, and not persisted by the designer.
            /// </summary>
            [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
            [DispId(3)]
            public virtual int FixedRowCount
            {
                get
                {
                    if (ocx == null)
                        throw new AxHost.InvalidActiveXStateException("FixedRowCount",            
                            AxHost.ActiveXInvokeKind.PropertyGet);
                    return ocx.FixedRowCount;
                }
                set
                {
                    if (ocx == null)
                        throw new AxHost.InvalidActiveXStateException("FixedRowCount", 
                            AxHost.ActiveXInvokeKind.PropertySet);
                    ocx.FixedRowCount = value;
                }
            }

            /// <summary>
            /// Forwarded unchanged on dispatch id 4, and not persisted by the designer.
            /// </summary>
            [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
            [DispId(4)]
            public virtual int FixedColumnCount
            {
                get
                {
                    if (ocx == null)
                        throw new AxHost.InvalidActiveXStateException("FixedColumnCount",            
                            AxHost.ActiveXInvokeKind.PropertyGet);
                    return ocx.FixedColumnCount;
                }
                set
                {
                    if (ocx == null)
                        throw new AxHost.InvalidActiveXStateException("FixedColumnCount", 
                            AxHost.ActiveXInvokeKind.PropertySet);
                    ocx.FixedColumnCount = value;
                }
            }

            /// <summary>
            /// Browsable(false) also hides this COM interface object from the property grid. The
            /// getter returns whatever interface object the control hands back, and the setter
            /// passes the caller's object straight to the control.
            /// </summary>
            [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
            [DispId(5)]
            [Browsable(false)]
            public virtual ValsaVel.IUnitsManager Units
            {
                get
                {
                    if (ocx == null)
                        throw new AxHost.InvalidActiveXStateException("Units",            
                            AxHost.ActiveXInvokeKind.PropertyGet);
                    return ocx.Units;
                }
                set
                {
                    if (ocx == null)
                        throw new AxHost.InvalidActiveXStateException("Units", 
                            AxHost.ActiveXInvokeKind.PropertySet);
                    ocx.Units = value;
                }
            }

            /// <summary>
            /// Boolean flag on dispatch id 6, forwarded as is.
            /// </summary>
            [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
            [DispId(6)]
            public virtual bool HeaderSort
            {
                get
                {
                    if (ocx == null)
                        throw new AxHost.InvalidActiveXStateException("HeaderSort",            
                            AxHost.ActiveXInvokeKind.PropertyGet);
                    return ocx.HeaderSort;
                }
                set
                {
                    if (ocx == null)
                        throw new AxHost.InvalidActiveXStateException("HeaderSort", 
                            AxHost.ActiveXInvokeKind.PropertySet);
                    ocx.HeaderSort = value;
                }
            }

            /// <summary>
            /// Boolean flag on dispatch id 7, forwarded as is.
            /// </summary>
            [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
            [DispId(7)]
            public virtual bool ListMode
            {
                get
                {
                    if (ocx == null)
                        throw new AxHost.InvalidActiveXStateException("ListMode",            
                            AxHost.ActiveXInvokeKind.PropertyGet);
                    return ocx.ListMode;
                }
                set
                {
                    if (ocx == null)
                        throw new AxHost.InvalidActiveXStateException("ListMode", 
                            AxHost.ActiveXInvokeKind.PropertySet);
                    ocx.ListMode = value;
                }
            }

            /// <summary>
            /// Carries no grid data: handlers receive a fresh EventArgs and must query the control,
            /// for example GetFocusCellRow, to find out where the click happened.
            /// </summary>
            public event System.EventHandler OnLButtonDblClk;

            /// <summary>
            /// Handlers get the edited row and column and can read the new contents with
            /// get_ItemTextValue or the typed getters.
            /// </summary>
            public event _DAstOCXGridEvents_OnGridCellEditedEventHandler OnGridCellEdited;

            /// <summary>
            /// Handlers receive only the column index. Adding items back to the control goes
            /// through separate calls such as AddStringToControl.
            /// </summary>
            public event _DAstOCXGridEvents_OnFillComboItemsEventHandler OnFillComboItems;

            /// <summary>
            /// Like OnFillComboItems, this event supplies only the column index.
            /// </summary>
            public event _DAstOCXGridEvents_OnFillListItemsEventHandler OnFillListItems;

            /// <summary>
            /// Handlers receive row, column and the short check value from the control.
            /// </summary>
            public event _DAstOCXGridEvents_OnCheckBoxClickedEventHandler OnCheckBoxClicked;

            /// <summary>
            /// The control exposes cell text as a property indexed by row and column. C# has no
            /// named indexed properties, so it appears here as a get_/set_ method pair.
            /// </summary>
            public virtual System.String get_ItemTextValue(int nRow, int nCol)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("get_ItemTextValue",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 System.String retVal =  ocx.get_ItemTextValue(nRow, nCol);
                 return retVal;
            }
            /// <summary>
            /// param0 is the new text for the cell at nRow, nCol. It is passed to the control
            /// without validation.
            /// </summary>
            public virtual void set_ItemTextValue(int nRow, int nCol, System.String param0)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("set_ItemTextValue",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.set_ItemTextValue(nRow, nCol, param0);
            }

            /// <summary>
            /// Row and column of the focused cell come from two separate calls. A caller that needs
            /// both makes two round trips to the control.
            /// </summary>
            public virtual int GetFocusCellRow()
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("GetFocusCellRow",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 int retVal =  ocx.GetFocusCellRow();
                 return retVal;
            }

            public virtual int GetFocusCellColumn()
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("GetFocusCellColumn",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 int retVal =  ocx.GetFocusCellColumn();
                 return retVal;
            }

            /// <summary>
            /// The enable flag is a short rather than a bool and is passed through unchanged.
            /// </summary>
            public virtual void EnableCell(int nRow, int nCol, short bEnable)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("EnableCell",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.EnableCell(nRow, nCol, bEnable);
            }

            /// <summary>
            /// strHeading is passed by ref, so whatever the control leaves in that argument is
            /// visible in the caller's variable after the call. The int result is the control's
            /// return value, not computed here.
            /// </summary>
            public virtual int InsertColumn(ref System.String strHeading, int nFormat, 
                int nCol, ValsaVel.eColumnType nType, 
                ValsaVel.eColumnDataType dataType, 
                ValsaVel.eColumnUnitType unitType)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("InsertColumn",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 int retVal =  ocx.InsertColumn(ref strHeading, nFormat, nCol, 
                    nType, dataType, unitType);
                 return retVal;
            }

            /// <summary>
            /// Like InsertColumn, the heading goes by ref, and the control's int result is returned
            /// unchanged.
            /// </summary>
            public virtual int InsertRow(ref System.String strHeading, int nRow)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("InsertRow",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 int retVal =  ocx.InsertRow(ref strHeading, nRow);
                 return retVal;
            }

            /// <summary>
            /// The bool result is whatever the control reports; this wrapper adds no bounds check
            /// on nCol.
            /// </summary>
            public virtual bool DeleteColumn(int nCol)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("DeleteColumn",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 bool retVal =  ocx.DeleteColumn(nCol);
                 return retVal;
            }

            /// <summary>
            /// Returns the control's bool result for the row deletion unchanged.
            /// </summary>
            public virtual bool DeleteRow(int nRow)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("DeleteRow",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 bool retVal =  ocx.DeleteRow(nRow);
                 return retVal;
            }

            /// <summary>
            /// Returns the control's result directly; nothing is cached in this wrapper that would
            /// need clearing.
            /// </summary>
            public virtual bool DeleteAllItems()
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("DeleteAllItems",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 bool retVal =  ocx.DeleteAllItems();
                 return retVal;
            }

            /// <summary>
            /// newValue is passed by ref. It is typically used from a fill-items event handler,
            /// whose event supplies only a column index.
            /// </summary>
            public virtual void AddStringToControl(ref System.String newValue)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("AddStringToControl",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.AddStringToControl(ref newValue);
            }

            /// <summary>
            /// The sort direction is a short flag passed unchanged, and the bool result comes from
            /// the control.
            /// </summary>
            public virtual bool SortItems(int nCol, short bAscending)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("SortItems",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 bool retVal =  ocx.SortItems(nCol, bAscending);
                 return retVal;
            }

            /// <summary>
            /// Check state goes through as a short, matching the nCheck value that
            /// OnCheckBoxClicked delivers.
            /// </summary>
            public virtual void SetChecked(int nRow, int nCol, short nChecked)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("SetChecked",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.SetChecked(nRow, nCol, nChecked);
            }

            /// <summary>
            /// Sizing is done entirely by the control; this method only forwards the row index.
            /// </summary>
            public virtual void AutoSizeRow(int nRow)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("AutoSizeRow",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.AutoSizeRow(nRow);
            }

            public virtual void AutoSizeColumn(int nCol)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("AutoSizeColumn",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.AutoSizeColumn(nCol);
            }

            /// <summary>
            /// Forwards with no arguments; covers all rows, unlike AutoSizeRow, which takes a
            /// single index.
            /// </summary>
            public virtual void AutoSizeRows()
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("AutoSizeRows",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.AutoSizeRows();
            }

            public virtual void AutoSizeColumns()
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("AutoSizeColumns",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.AutoSizeColumns();
            }

            /// <summary>
            /// Forwards with no arguments to the control's method of the same name.
            /// </summary>
            public virtual void AutoSize()
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("AutoSize",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.AutoSize();
            }

            /// <summary>
            /// The fit operations take no arguments and leave all layout work to the control.
            /// </summary>
            public virtual void ExpandColumnsToFit()
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("ExpandColumnsToFit",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.ExpandColumnsToFit();
            }

            public virtual void ExpandRowsToFit()
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("ExpandRowsToFit",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.ExpandRowsToFit();
            }

            public virtual void ExpandToFit()
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("ExpandToFit",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.ExpandToFit();
            }

            /// <summary>
            /// Unlike EnableCell, this takes a bool, and it applies to the whole control rather
            /// than to one cell.
            /// </summary>
            public virtual void SetEditable(bool bEditable)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("SetEditable",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.SetEditable(bEditable);
            }

            /// <summary>
            /// Forwards the cell coordinates for a repaint of that cell only.
            /// </summary>
            public virtual void RedrawCell(int nRow, int nCol)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("RedrawCell",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.RedrawCell(nRow, nCol);
            }

            /// <summary>
            /// Also reached from the designer through the delegate set in the constructor.
            /// </summary>
            public virtual void AboutBox()
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("AboutBox",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.AboutBox();
            }

            /// <summary>
            /// Row height is an indexed COM property exposed as a get_/set_ pair, with param0 as
            /// the new value in the setter.
            /// </summary>
            public virtual int get_RowHeight(int nRow)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("get_RowHeight",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 int retVal =  ocx.get_RowHeight(nRow);
                 return retVal;
            }
            public virtual void set_RowHeight(int nRow, int param0)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("set_RowHeight",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.set_RowHeight(nRow, param0);
            }

            /// <summary>
            /// Column width follows the same get_/set_ pair layout as row height.
            /// </summary>
            public virtual int get_ColumnWidth(int nColumn)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("get_ColumnWidth",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 int retVal =  ocx.get_ColumnWidth(nColumn);
                 return retVal;
            }
            public virtual void set_ColumnWidth(int nColumn, int param0)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("set_ColumnWidth",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.set_ColumnWidth(nColumn, param0);
            }

            /// <summary>
            /// The control returns an OLE color as a uint, and GetColorFromOleColor converts it. In
            /// the 0x00BBGGRR layout, 0x000000FF becomes a Color with red 255 and green and blue 0.
            /// </summary>
            public virtual System.Drawing.Color get_CellBkColor(int nRow, int nCol)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("get_CellBkColor",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 uint retVal =  ocx.get_CellBkColor(nRow, nCol);
                 return (System.Drawing.Color) AxHost.GetColorFromOleColor(retVal);
            }
            /// <summary>
            /// Unlike the getter, this takes the raw OLE color uint, so callers must convert a
            /// Color to OLE form themselves before calling.
            /// </summary>
            public virtual void set_CellBkColor(int nRow, int nCol, uint param0)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("set_CellBkColor",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.set_CellBkColor(nRow, nCol, param0);
            }

            /// <summary>
            /// Foreground color is converted the same way as the background getter, from an OLE
            /// uint to a Color.
            /// </summary>
            public virtual System.Drawing.Color get_CellFgColor(int nRow, int nCol)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("get_CellFgColor",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 uint retVal =  ocx.get_CellFgColor(nRow, nCol);
                 return (System.Drawing.Color) AxHost.GetColorFromOleColor(retVal);
            }
            /// <summary>
            /// Takes a raw OLE color uint, like set_CellBkColor.
            /// </summary>
            public virtual void set_CellFgColor(int nRow, int nCol, uint param0)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("set_CellFgColor",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.set_CellFgColor(nRow, nCol, param0);
            }

            /// <summary>
            /// Column type, data type and units are enums from the control's type library, passed
            /// through both ways without conversion.
            /// </summary>
            public virtual ValsaVel.eColumnType get_ColumnType(int nCol)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("get_ColumnType",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ValsaVel.eColumnType retVal =  ocx.get_ColumnType(nCol);
                 return retVal;
            }
            public virtual void set_ColumnType(int nCol, ValsaVel.eColumnType param0)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("set_ColumnType",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.set_ColumnType(nCol, param0);
            }

            public virtual ValsaVel.eColumnDataType get_DataTypeForColumn(int nCol)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("get_DataTypeForColumn",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ValsaVel.eColumnDataType retVal =  ocx.get_DataTypeForColumn(nCol);
                 return retVal;
            }
            public virtual void set_DataTypeForColumn(int nCol, ValsaVel.eColumnDataType param0)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("set_DataTypeForColumn",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.set_DataTypeForColumn(nCol, param0);
            }

            public virtual ValsaVel.eColumnUnitType get_ColumnUnits(int nCol)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("get_ColumnUnits",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ValsaVel.eColumnUnitType retVal =  ocx.get_ColumnUnits(nCol);
                 return retVal;
            }
            public virtual void set_ColumnUnits(int nCol, ValsaVel.eColumnUnitType param0)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("set_ColumnUnits",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.set_ColumnUnits(nCol, param0);
            }

            /// <summary>
            /// Numeric cell access comes in double and int variants. This wrapper does no
            /// conversion between them or from the cell text, so that is left to the control.
            /// </summary>
            public virtual double get_ItemDoubleValue(int nRow, int nCol)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("get_ItemDoubleValue",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 double retVal = (double) ocx.get_ItemDoubleValue(nRow, nCol);
                 return retVal;
            }
            public virtual void set_ItemDoubleValue(int nRow, int nCol, double param0)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("set_ItemDoubleValue",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.set_ItemDoubleValue(nRow, nCol, param0);
            }

            /// <summary>
            /// Integer variant of the cell value accessors, forwarded unchanged in both directions.
            /// </summary>
            public virtual int get_ItemIntegerValue(int nRow, int nCol)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("get_ItemIntegerValue",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 int retVal =  ocx.get_ItemIntegerValue(nRow, nCol);
                 return retVal;
            }
            public virtual void set_ItemIntegerValue(int nRow, int nCol, int param0)
            {
                if (ocx == null)
                    throw new AxHost.InvalidActiveXStateException("set_ItemIntegerValue",
                        AxHost.ActiveXInvokeKind.MethodInvoke);
                 ocx.set_ItemIntegerValue(nRow, nCol, param0);
            }
      #endregion



  }
}
