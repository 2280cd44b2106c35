// Stand-in for the host's grid control (AxASTCONTROLSLib.AxAstOCXGrid): a table of text cells whose first
// FixedRowCount rows and FixedColumnCount columns are headers. Every cell is edited as text; numbers are
// held and shown as given (no units manager is handed to the grid). OnGridCellEdited is raised when the
// user has edited a cell.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using ValsaVel;

namespace AxASTCONTROLSLib
{
    public delegate void _DAstOCXGridEvents_OnGridCellEditedEventHandler(object sender, _DAstOCXGridEvents_OnGridCellEditedEvent e);

    /// <summary>Row and column of the edited cell.</summary>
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

    [DefaultEvent("OnGridCellEdited")]
    public class AxAstOCXGrid : AxControlBase
    {
        readonly DataGridView m_grid = new DataGridView();
        int m_fixedRows, m_fixedColumns;

        public event _DAstOCXGridEvents_OnGridCellEditedEventHandler OnGridCellEdited;

        public AxAstOCXGrid()
        {
            m_grid.Dock = DockStyle.Fill;
            m_grid.ColumnHeadersVisible = false;
            m_grid.RowHeadersVisible = false;
            m_grid.AllowUserToAddRows = false;
            m_grid.AllowUserToDeleteRows = false;
            m_grid.AllowUserToResizeRows = false;
            m_grid.SelectionMode = DataGridViewSelectionMode.CellSelect;
            m_grid.MultiSelect = false;
            m_grid.CellEndEdit += (s, e) =>
            {
                if (OnGridCellEdited != null)
                    OnGridCellEdited(this, new _DAstOCXGridEvents_OnGridCellEditedEvent(e.RowIndex, e.ColumnIndex));
            };
            Controls.Add(m_grid);
            Size = new Size(300, 150);
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public int RowCount
        {
            get { return m_grid.RowCount; }
            set { m_grid.RowCount = Math.Max(0, value); Restyle(); }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public int ColumnCount
        {
            get { return m_grid.ColumnCount; }
            set
            {
                while (m_grid.ColumnCount < value)
                    m_grid.Columns.Add(new DataGridViewTextBoxColumn { SortMode = DataGridViewColumnSortMode.NotSortable });
                while (m_grid.ColumnCount > Math.Max(0, value))
                    m_grid.Columns.RemoveAt(m_grid.ColumnCount - 1);
                Restyle();
            }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public int FixedRowCount
        {
            get { return m_fixedRows; }
            set { m_fixedRows = value; Restyle(); }
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public int FixedColumnCount
        {
            get { return m_fixedColumns; }
            set { m_fixedColumns = value; Restyle(); }
        }

        public string get_ItemTextValue(int nRow, int nCol)
        {
            return Convert.ToString(Cell(nRow, nCol).Value);
        }

        public void set_ItemTextValue(int nRow, int nCol, string param0)
        {
            Cell(nRow, nCol).Value = param0;
        }

        /// <summary>The cell's number; text that is no number gives 0.</summary>
        public double get_ItemDoubleValue(int nRow, int nCol)
        {
            double value;
            string text = get_ItemTextValue(nRow, nCol);
            if (double.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, out value)
                || double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out value))
                return value;
            return 0.0;
        }

        public void set_ItemDoubleValue(int nRow, int nCol, double param0)
        {
            set_ItemTextValue(nRow, nCol, Math.Round(param0, 6).ToString("0.######", CultureInfo.CurrentCulture));
        }

        /// <summary>Makes a cell editable (bEnable nonzero) or read-only and greyed.</summary>
        public void EnableCell(int nRow, int nCol, short bEnable)
        {
            DataGridViewCell cell = Cell(nRow, nCol);
            cell.Tag = bEnable == 0 ? (object)true : null;
            StyleCell(cell);
        }

        public void set_ColumnWidth(int nColumn, int param0)
        {
            m_grid.Columns[nColumn].AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet;
            m_grid.Columns[nColumn].Width = param0;
        }

        /// <summary>Every cell is edited as text, whatever the column's type.</summary>
        public void set_ColumnType(int nCol, eColumnType param0)
        {
        }

        /// <summary>Text columns are aligned left, numbers right.</summary>
        public void set_DataTypeForColumn(int nCol, eColumnDataType param0)
        {
            m_grid.Columns[nCol].DefaultCellStyle.Alignment = param0 == eColumnDataType.kString
                ? DataGridViewContentAlignment.MiddleLeft : DataGridViewContentAlignment.MiddleRight;
        }

        /// <summary>Numbers are held and shown as given: no units manager is handed to the grid.</summary>
        public void set_ColumnUnits(int nCol, eColumnUnitType param0)
        {
        }

        public int GetFocusCellRow()
        {
            return m_grid.CurrentCell == null ? -1 : m_grid.CurrentCell.RowIndex;
        }

        public int GetFocusCellColumn()
        {
            return m_grid.CurrentCell == null ? -1 : m_grid.CurrentCell.ColumnIndex;
        }

        /// <summary>Inserts a row after row nRow (appends when nRow is negative or past the end), with
        /// strHeading in its first cell, and returns its index.</summary>
        public int InsertRow(ref string strHeading, int nRow)
        {
            int index = nRow < 0 || nRow >= m_grid.RowCount ? m_grid.RowCount : nRow + 1;
            m_grid.Rows.Insert(index, 1);
            if (m_grid.ColumnCount > 0)
                Cell(index, 0).Value = strHeading;
            Restyle();
            return index;
        }

        public bool DeleteRow(int nRow)
        {
            if (nRow < 0 || nRow >= m_grid.RowCount)
                return false;
            m_grid.Rows.RemoveAt(nRow);
            return true;
        }

        /// <summary>Removes every row and column.</summary>
        public bool DeleteAllItems()
        {
            m_grid.Rows.Clear();
            m_grid.Columns.Clear();
            return true;
        }

        public void ExpandColumnsToFit()
        {
            foreach (DataGridViewColumn column in m_grid.Columns)
                column.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
        }

        DataGridViewCell Cell(int nRow, int nCol)
        {
            return m_grid.Rows[nRow].Cells[nCol];
        }

        // Header rows and columns are grey and read-only, as are cells switched off with EnableCell.
        void Restyle()
        {
            foreach (DataGridViewRow row in m_grid.Rows)
                foreach (DataGridViewCell cell in row.Cells)
                    StyleCell(cell);
        }

        void StyleCell(DataGridViewCell cell)
        {
            bool header = cell.RowIndex < m_fixedRows || cell.ColumnIndex < m_fixedColumns;
            cell.ReadOnly = header || cell.Tag != null;
            cell.Style.BackColor = header ? SystemColors.Control : cell.Tag != null ? SystemColors.ControlLight : SystemColors.Window;
            cell.Style.ForeColor = cell.Tag != null ? SystemColors.GrayText : SystemColors.WindowText;
        }
    }
}
