#pragma warning disable 1591

namespace AxValsaVel
{
    using System;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    using System.Windows.Forms.Design;
    using System.Windows.Forms.ComponentModel.Com2Interop;
    using System.ComponentModel.Design.Serialization;
    using System.Security.Permissions;
    using System.Runtime.Versioning;
    using Microsoft.Win32;

    /// <summary>
    /// Every handler receives the grid wrapper as sender plus an event object holding the values
    /// the control reported.
    /// </summary>
    public delegate void _DAstOCXGridEvents_OnGridCellEditedEventHandler(object sender, _DAstOCXGridEvents_OnGridCellEditedEvent e);

    public delegate void _DAstOCXGridEvents_OnFillComboItemsEventHandler(object sender, _DAstOCXGridEvents_OnFillComboItemsEvent e);

    public delegate void _DAstOCXGridEvents_OnFillListItemsEventHandler(object sender, _DAstOCXGridEvents_OnFillListItemsEvent e);

    public delegate void _DAstOCXGridEvents_OnCheckBoxClickedEventHandler(object sender, _DAstOCXGridEvents_OnCheckBoxClickedEvent e);

    /// <summary>
    /// The event classes hold plain public fields copied from the sink call. Nothing reads them
    /// back after the handlers run, so changing a field in a handler does not reach the control.
    /// </summary>
    public class _DAstOCXGridEvents_OnFillComboItemsEvent
    {
        public int nCol;

        public _DAstOCXGridEvents_OnFillComboItemsEvent(int nCol)
        {
            this.nCol = nCol;
        }
    }

    public class _DAstOCXGridEvents_OnFillListItemsEvent
    {
        public int nCol;

        public _DAstOCXGridEvents_OnFillListItemsEvent(int nCol)
        {
            this.nCol = nCol;
        }
    }

    public class _DAstOCXGridEvents_OnGridCellEditedEvent
    {
        public int nRow;

        public int nCol;

        public _DAstOCXGridEvents_OnGridCellEditedEvent(int nRow, int nCol)
        {
            this.nRow = nRow;
            this.nCol = nCol;
        }
    }

    public class _DAstOCXGridEvents_OnCheckBoxClickedEvent
    {
        public int nRow;

        public int nCol;

        public short nCheck;

        public _DAstOCXGridEvents_OnCheckBoxClickedEvent(int nRow, int nCol, short nCheck)
        {
            this.nRow = nRow;
            this.nCol = nCol;
            this.nCheck = nCheck;
        }
    }

    /// <summary>
    /// ClassInterfaceType.None means COM sees this class only through the _DAstOCXGridEvents
    /// interface it implements, which is what the connection point expects.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class AxAstOCXGridEventMulticaster : ValsaVel._DAstOCXGridEvents
    {
        /// <summary>
        /// The wrapper that owns this sink; every event is relayed to it and uses it as sender.
        /// </summary>
        private AxAstOCXGrid parent;

        public AxAstOCXGridEventMulticaster(AxAstOCXGrid parent)
        {
            this.parent = parent;
        }

        /// <summary>
        /// A new EventArgs is created per call because this event carries no data.
        /// </summary>
        public virtual void OnLButtonDblClk()
        {
            System.EventArgs e = new System.EventArgs();
            this.parent.RaiseOnOnLButtonDblClk(parent, e);
        }

        public virtual void OnGridCellEdited(int nRow, int nCol)
        {
            _DAstOCXGridEvents_OnGridCellEditedEvent e = new _DAstOCXGridEvents_OnGridCellEditedEvent(nRow, nCol);
            this.parent.RaiseOnOnGridCellEdited(parent, e);
        }

        public virtual void OnFillComboItems(int nCol)
        {
            _DAstOCXGridEvents_OnFillComboItemsEvent e = new _DAstOCXGridEvents_OnFillComboItemsEvent(nCol);
            this.parent.RaiseOnOnFillComboItems(parent, e);
        }

        public virtual void OnFillListItems(int nCol)
        {
            _DAstOCXGridEvents_OnFillListItemsEvent e = new _DAstOCXGridEvents_OnFillListItemsEvent(nCol);
            this.parent.RaiseOnOnFillListItems(parent, e);
        }

        /// <summary>
        /// The short check value is copied into the event object unchanged, with no conversion to
        /// bool.
        /// </summary>
        public virtual void OnCheckBoxClicked(int nRow, int nCol, short nCheck)
        {
            _DAstOCXGridEvents_OnCheckBoxClickedEvent e = new _DAstOCXGridEvents_OnCheckBoxClickedEvent(nRow, nCol, nCheck);
            this.parent.RaiseOnOnCheckBoxClicked(parent, e);
        }
    }
}
#pragma warning restore 1591
