/*
 * Lets the user view and edit the AutoConnectionConfig rows for one category key in a grid. Column
 * 0 holds the row key, columns 1 to 4 are combo boxes for input set, input set filter, rule and
 * object order, and column 5 is a custom button cell. setData must be called before the control is
 * shown, because Category_VisibleChanged fills the grid from the dataset through fillGrid, while
 * hiding drops the dataset and clears the grid. Toolstrip buttons, combo selections and the button
 * cell write back into dataset rows and report each change to the parent MainForm via setChanged.
 * The filter checkbox switches the grid to a sorted, filtered view and then back to key order.
 */
using System;
using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;
using System.Collections.Generic;

namespace AutoConnectionConfig
{
    public partial class Category : UserControl
    {
        /// <summary>
        /// Dataset given by setData. It is set to null whenever the control is hidden, and
        /// Category_VisibleChanged fills nothing while it is null.
        /// </summary>
        private dsAdvance m_currentDb;
        /// <summary>
        /// Only config rows whose Category equals this key are listed, and addBtn_Click gives new
        /// rows this key.
        /// </summary>
        private int m_CategoryKey;
        /// <summary>
        /// Both rule dictionaries map internal rule name (key) to display name (value). The grid
        /// shows values, and ComboBox_SelectedIndexChanged maps them back to keys. A rule found in
        /// m_dicRules enables the button cell, while a rule from m_dicHRLRules leaves it disabled.
        /// </summary>
        private Dictionary<string, string> m_dicRules;
        private Dictionary<string, string> m_dicHRLRules;
        /// <summary>
        /// Copied from the dataset in setData. It disables the toolstrip, locks the combo columns
        /// and stops parameter pages from writing results back.
        /// </summary>
        private bool m_bReadOnly;
        /// <summary>
        /// Localized text placed first in comboBoxView. comboBoxView_SelectedIndexChanged treats
        /// index 0 as "show every row".
        /// </summary>
        private string strAll;

        /// <summary>
        /// The rule dictionaries are taken from dbReaderUtility once, here. Localize runs before
        /// column 5 is replaced, so the header it sets there can be read back below.
        /// </summary>
        public Category()
        {
            InitializeComponent();
            m_currentDb = null;
            m_CategoryKey = 0;
            m_bReadOnly = false;
            m_dicRules = dbReaderUtility.Rules;
            m_dicHRLRules = dbReaderUtility.HRLRules;
            Localize();

            // Replace last column with custom button column
            String buttonHeader = dataGridView1.Columns[5].HeaderText;
            // The designer's text column at index 5 is removed and a
            // DataGridViewCustomButtonColumn is appended, so it lands at index 5 again. fillGrid,
            // the move handlers and dataGridView1_CellContentClick cast cells at index 5 to
            // DataGridViewCustomButtonCell and depend on this.
            dataGridView1.Columns.RemoveAt(5);
            DataGridViewCustomButtonColumn cbc = new DataGridViewCustomButtonColumn();
            cbc.Name = buttonHeader;
            dataGridView1.Columns.Add(cbc);                       
        }
        /// <summary>
        /// Fills labels, button texts, tooltips and the headers of columns 1 to 5 from
        /// dbReaderUtility.get_GUIPRP. Columns are addressed by position, so it must match the
        /// designer's column order. Column 0 keeps its header from resources.
        /// </summary>
        private void Localize()
        {
            lblSortBy.Text = dbReaderUtility.get_GUIPRP(GUIPRP.AutoConnectionConfig_OneCategory_SortBy);
            lblView.Text = dbReaderUtility.get_GUIPRP(GUIPRP.AutoConnectionConfig_OneCategory_View);
            checkBoxUseFilter.Text = dbReaderUtility.get_GUIPRP(GUIPRP.AutoConnectionConfig_OneCategory_UseFilter);
            groupBox1.Text = dbReaderUtility.get_GUIPRP(GUIPRP.AutoConnectionConfig_Filter);
            String tmp = dbReaderUtility.get_GUIPRP(GUIPRP.AutoConnectionConfig_Category_Add);
            addBtn.Text = tmp;
            addBtn.ToolTipText = tmp;
            tmp = dbReaderUtility.get_GUIPRP(GUIPRP.AutoConnectionConfig_Category_Delete);
            delBtn.Text = tmp;
            delBtn.ToolTipText = tmp;
            tmp = dbReaderUtility.get_GUIPRP(GUIPRP.AutoConnectionConfig_Category_MoveUp);
            upBtn.Text = tmp;
            upBtn.ToolTipText = tmp;
            tmp = dbReaderUtility.get_GUIPRP(GUIPRP.AutoConnectionConfig_Category_MoveDown);
            downBtn.Text = tmp;
            downBtn.ToolTipText = tmp;
            dataGridView1.Columns[1].HeaderText = dbReaderUtility.get_GUIPRP(GUIPRP.AutoConnectionConfig_Category_InputSet);
            dataGridView1.Columns[2].HeaderText = dbReaderUtility.get_GUIPRP(GUIPRP.AutoConnectionConfig_Category_InputSetFilter);
            dataGridView1.Columns[3].HeaderText = dbReaderUtility.get_GUIPRP(GUIPRP.AutoConnectionConfig_Category_Rule);
            dataGridView1.Columns[4].HeaderText = dbReaderUtility.get_GUIPRP(GUIPRP.AutoConnectionConfig_Category_ObjectOrder);
            dataGridView1.Columns[5].HeaderText = dbReaderUtility.get_GUIPRP(GUIPRP.AutoConnectionConfig_Category_DefaultSettings);
            // Kept for use as the first entry of comboBoxView when the sort column changes.
            strAll = dbReaderUtility.get_GUIPRP(GUIPRP.All);
        }
        /// <summary>
        /// Only stores the dataset, key and read-only flag. The grid is built later, when the
        /// control becomes visible, so a call made while it is already visible does not refresh the
        /// grid.
        /// </summary>
        public void setData(ref dsAdvance currentDb, int nCategoryKey)
        {
            m_currentDb = currentDb;
            m_CategoryKey = nCategoryKey;
            m_bReadOnly = m_currentDb.ReadOnly;
        }
        /// <summary>
        /// Hiding clears the dataset reference and the rows. A later showing therefore fills the
        /// grid only if setData was called again in between; otherwise it returns early and leaves
        /// the grid empty.
        /// </summary>
        private void Category_VisibleChanged(object sender, EventArgs e)
        {
            if (this.Visible == false)
            {
                m_currentDb = null;
                dataGridView1.Rows.Clear();
            }

            if (m_currentDb == null)
                return;

            // Read-only mode disables all four toolstrip buttons at once and locks the combo
            // columns below. The key column and the button column are left as they are.
            toolStrip1.Enabled = !m_bReadOnly;
            for (int i = 1; i < 5; i++) // all combos
            {
                dataGridView1.Columns[i].ReadOnly = m_bReadOnly;
            }
            // If the box was checked, unchecking it here fires checkBoxUseFilter_CheckedChanged.
            // That resets sort modes and read-only flags before the grid is refilled, so every
            // showing starts unfiltered.
            checkBoxUseFilter.Checked = false;
            comboBoxSortBy.Enabled = false;
            comboBoxView.Enabled = false;
            fillGrid();
        }
        /// <summary>
        /// Rebuilds the four combo item lists first and then the rows, so every value written into
        /// a combo cell is already one of that column's items. All items and cell values are
        /// display names (RunName or rule display name), never keys.
        /// </summary>
        private void fillGrid()
        {
            int nrow;
            string strRuleName;
            bool bParameterized;
            dataGridView1.Rows.Clear();
            DataGridViewComboBoxColumn comboBox0 = (DataGridViewComboBoxColumn)dataGridView1.Columns[1];
            comboBox0.Items.Clear();
            // Only the RunName is listed. ComboBox_SelectedIndexChanged finds the key again by the
            // first row with that RunName, so rows with duplicate names cannot be told apart.
            foreach (dsAdvance.AutoConnectionInputSetRow inputSet in m_currentDb.AutoConnectionInputSet.Rows)
            {
                comboBox0.Items.Add(inputSet.RunName);
            }
            // Sorting only orders the dropdown alphabetically. Selection is matched by text, so
            // the order does not affect lookups.
            comboBox0.Sorted = true;

            DataGridViewComboBoxColumn comboBox1 = (DataGridViewComboBoxColumn)dataGridView1.Columns[2];
            comboBox1.Items.Clear();
            foreach (dsAdvance.AutoConnectionInputObjectCondSetRow inputConds in m_currentDb.AutoConnectionInputObjectCondSet.Rows)
            {
                comboBox1.Items.Add(inputConds.RunName);
            }
            comboBox1.Sorted = true;

            DataGridViewComboBoxColumn comboBox2 = (DataGridViewComboBoxColumn)dataGridView1.Columns[3];
            comboBox2.Items.Clear();
            // Display names from both dictionaries share one list. If a name appears in both,
            // ComboBox_SelectedIndexChanged resolves it through m_dicRules first.
            foreach(KeyValuePair<string, string> pair in m_dicRules)
            {
                comboBox2.Items.Add(pair.Value);
            }
            foreach (KeyValuePair<string, string> pair in m_dicHRLRules)
            {
                comboBox2.Items.Add(pair.Value);
            }
            comboBox2.Sorted = true;

            DataGridViewComboBoxColumn comboBox3 = (DataGridViewComboBoxColumn)dataGridView1.Columns[4];
            comboBox3.Items.Clear();
            foreach (dsAdvance.AutoConnectionObjectsOrderForJointsRow order in m_currentDb.AutoConnectionObjectsOrderForJoints.Rows)
            {
                comboBox3.Items.Add(order.RunName);
            }
            comboBox3.Sorted = true;

            // Rows marked Deleted are skipped because reading their fields would throw. Grid rows
            // follow the table's row order, which the move handlers keep aligned with key order.
            foreach (dsAdvance.AutoConnectionConfigRow row in m_currentDb.AutoConnectionConfig.Rows)
            {
                if (row.RowState != System.Data.DataRowState.Deleted && row.Category == m_CategoryKey)
                {
                    // The key cell holds an int. The move, delete and click handlers read it back
                    // with an (int) cast.
                    nrow = dataGridView1.Rows.Add();
                    dataGridView1.Rows[nrow].Cells[0].Value = row.Key;
                    // When no input set has that key, the cell stays null and the combo shows
                    // empty. The same applies to the filter and order cells below.
                    if (m_currentDb.AutoConnectionInputSet.FindByKey(row.InputSet) != null)
                        dataGridView1.Rows[nrow].Cells[1].Value = m_currentDb.AutoConnectionInputSet.FindByKey(row.InputSet).RunName;
                    if (m_currentDb.AutoConnectionInputObjectCondSet.FindByKey(row.InputSetConds) != null)
                        dataGridView1.Rows[nrow].Cells[2].Value = m_currentDb.AutoConnectionInputObjectCondSet.FindByKey(row.InputSetConds).RunName;
                    // The button starts as disabled. Only a rule found in m_dicRules enables it.
                    // For example, an HRL rule shows its display name with the button off, and an
                    // unknown internal name leaves both the cell empty and the button off.
                    bParameterized = true;
                    if (m_dicRules.TryGetValue(row.RuleInternalName, out strRuleName))
                    {
                        bParameterized = false;
                        dataGridView1.Rows[nrow].Cells[3].Value = strRuleName;
                    }
                    else if (m_dicHRLRules.TryGetValue(row.RuleInternalName, out strRuleName))
                    {
                        dataGridView1.Rows[nrow].Cells[3].Value = strRuleName;
                    }
                    if (m_currentDb.AutoConnectionObjectsOrderForJoints.FindByKey(row.ObjectsOrderForJoints) != null)
                        dataGridView1.Rows[nrow].Cells[4].Value = m_currentDb.AutoConnectionObjectsOrderForJoints.FindByKey(row.ObjectsOrderForJoints).RunName;
                    ((DataGridViewCustomButtonCell)dataGridView1.Rows[nrow].Cells[5]).Enabled = (!bParameterized);
                }
            }
            // Runs once after the refill. It returns early while there is no current row, which
            // happens when no row matched.
            enableToolStripBtns();
        }
        /// <summary>
        /// Swaps the current row with the one below it by exchanging the contents of the two table
        /// rows while each keeps its own key; the rules' parameter rows go with the contents. Row
        /// order therefore follows key order, and the reload in fillGrid and the key sort in
        /// checkBoxUseFilter_CheckedChanged both rely on that.
        /// </summary>
        private void downBtn_Click(object sender, EventArgs e)
        {
            if (dataGridView1.CurrentRow == null)
                return;
            // The row below. Its index is read directly from dataGridView1.Rows, so the button
            // must only be used when a row exists there.
            int nIndex = dataGridView1.CurrentRow.Index + 1;
            int nKey0 = (int)dataGridView1.CurrentRow.Cells[0].Value;
            int nKey1 = (int)dataGridView1.Rows[nIndex].Cells[0].Value;
            dsAdvance.AutoConnectionConfigRow row0 = m_currentDb.AutoConnectionConfig.FindByKey(nKey0);
            dsAdvance.AutoConnectionConfigRow row1 = m_currentDb.AutoConnectionConfig.FindByKey(nKey1);
            if (row0 == null || row1 == null)
                return;

            dataGridView1.SuspendLayout();
            // ItemArray returns a new array of the row's values, and column 0 is the key. Example:
            // current key 5 and key 7 below. Row 5 receives row 7's values with its key reset to
            // 5, and row 7 receives row 5's values with key 7.
            object[] newRow0 = row0.ItemArray;
            newRow0[0] = nKey1;
            object[] newRow1 = row1.ItemArray;
            newRow1[0] = nKey0;
            row0.ItemArray = newRow1;
            row1.ItemArray = newRow0;
            // Swapping parameter rows is needed because they are matched by ConfigKey, which
            // stayed with each table row while the contents moved.
            swapParamConfigKeys(nKey0, nKey1);

            // Cells 1 to 4 and the button's state are exchanged in the grid; the key cell stays,
            // matching the table, where keys stay put and content moves.
            for (int i = 1; i < 5; i++)
            {
                object tmp = dataGridView1.CurrentRow.Cells[i].Value;
                dataGridView1.CurrentRow.Cells[i].Value = dataGridView1.Rows[nIndex].Cells[i].Value;
                dataGridView1.Rows[nIndex].Cells[i].Value = tmp;
            }
            // The button's Enabled flag depends on the rule, which just moved, so the flag moves
            // too.
            DataGridViewCustomButtonCell button0 = (DataGridViewCustomButtonCell)dataGridView1.CurrentRow.Cells[5];
            DataGridViewCustomButtonCell button1 = (DataGridViewCustomButtonCell)dataGridView1.Rows[nIndex].Cells[5];
            bool bEnabled = button0.Enabled;
            button0.Enabled = button1.Enabled;
            button1.Enabled = bEnabled;

            // Selection follows the moved contents so repeated clicks keep moving the same entry.
            // Setting CurrentCell raises CurrentCellChanged, which re-evaluates the toolstrip
            // buttons for the new position.
            dataGridView1.ClearSelection();
            dataGridView1.Rows[nIndex].Selected = true;
            dataGridView1.CurrentCell = dataGridView1.Rows[nIndex].Cells[1];
            setChanged();
            dataGridView1.ResumeLayout();
        }
        /// <summary>
        /// Same steps as downBtn_Click, but with the row above (index - 1). Example: the current
        /// row at index 3 with key 12 and the row above with key 9 trade contents, and the
        /// selection moves to index 2. enableToolStripBtns turns this button on only when the
        /// single selected row is not the first.
        /// </summary>
        private void upBtn_Click(object sender, EventArgs e)
        {
            if (dataGridView1.CurrentRow == null)
                return;
            int nIndex = dataGridView1.CurrentRow.Index - 1;
            int nKey0 = (int)dataGridView1.CurrentRow.Cells[0].Value;
            int nKey1 = (int)dataGridView1.Rows[nIndex].Cells[0].Value;
            dsAdvance.AutoConnectionConfigRow row0 = m_currentDb.AutoConnectionConfig.FindByKey(nKey0);
            dsAdvance.AutoConnectionConfigRow row1 = m_currentDb.AutoConnectionConfig.FindByKey(nKey1);
            if (row0 == null || row1 == null)
                return;

            dataGridView1.SuspendLayout();
            object[] newRow0 = row0.ItemArray;
            newRow0[0] = nKey1;
            object[] newRow1 = row1.ItemArray;
            newRow1[0] = nKey0;
            row0.ItemArray = newRow1;
            row1.ItemArray = newRow0;
            swapParamConfigKeys(nKey0, nKey1);

            for (int i = 1; i < 5; i++)
            {
                object tmp = dataGridView1.CurrentRow.Cells[i].Value;
                dataGridView1.CurrentRow.Cells[i].Value = dataGridView1.Rows[nIndex].Cells[i].Value;
                dataGridView1.Rows[nIndex].Cells[i].Value = tmp;
            }
            DataGridViewCustomButtonCell button0 = (DataGridViewCustomButtonCell)dataGridView1.CurrentRow.Cells[5];
            DataGridViewCustomButtonCell button1 = (DataGridViewCustomButtonCell)dataGridView1.Rows[nIndex].Cells[5];
            bool bEnabled = button0.Enabled;
            button0.Enabled = button1.Enabled;
            button1.Enabled = bEnabled;

            dataGridView1.ClearSelection();
            dataGridView1.Rows[nIndex].Selected = true;
            dataGridView1.CurrentCell = dataGridView1.Rows[nIndex].Cells[1];
            setChanged();
            dataGridView1.ResumeLayout();
        }
        /// <summary>
        /// The parameter rows are keyed by config key, so after a move they are moved to the key
        /// that now holds their rule.
        /// </summary>
        private void swapParamConfigKeys(int nKey0, int nKey1)
        {
            // Every table of the parameter-items type in the dataset is scanned, so parameters are
            // moved no matter which rule's table holds them.
            foreach (System.Data.DataTable table in m_currentDb.Tables)
            {
                if (!(table is dsAdvance.AutoConnectionParamSetItemsDataTable))
                    continue;
                foreach (dsAdvance.AutoConnectionParamSetItemsRow param in table.Rows)
                {
                    if (param.RowState == System.Data.DataRowState.Deleted)
                        continue;
                    // The else-if keeps a row just changed from nKey0 to nKey1 from being switched
                    // straight back. Example: keys 5 and 7 turn a ConfigKey of 5 into 7 and a
                    // ConfigKey of 7 into 5.
                    if (param.ConfigKey == nKey0)
                        param.ConfigKey = nKey1;
                    else if (param.ConfigKey == nKey1)
                        param.ConfigKey = nKey0;
                }
            }
        }
        /// <summary>
        /// Deletes every selected row, with its rule's parameter rows, from both the table and the
        /// grid. Delete marks the row as Deleted, and fillGrid and the parameter loop skip such rows.
        /// </summary>
        private void delBtn_Click(object sender, EventArgs e)
        {
            // Without a selection there is nothing to delete and setChanged is not called.
            if (dataGridView1.SelectedRows.Count == 0)
                return;

            dataGridView1.SuspendLayout();
            int nKey;
            dsAdvance.AutoConnectionConfigRow object_row;
            foreach (DataGridViewRow row in dataGridView1.SelectedRows)
            {
                nKey = (int)(row.Cells[0].Value);
                object_row = m_currentDb.AutoConnectionConfig.FindByKey(nKey);
                if (object_row != null)
                {
                    // Dependent parameter data is collected and removed before the row is deleted,
                    // while RuleInternalName can still be read. After Delete the row's fields are
                    // no longer accessible.
                    ParamSetDeepCopy paramSet = new ParamSetDeepCopy(object_row.RuleInternalName, nKey);
                    paramSet.loadDepends(ref m_currentDb);
                    paramSet.deleteDependsNotUsedByOther(ref m_currentDb);
                    object_row.Delete();
                }
                // The grid row is removed even when no table row had its key.
                dataGridView1.Rows.Remove(row);
            }
            setChanged();
            dataGridView1.ClearSelection();
            dataGridView1.ResumeLayout();
        }
        /// <summary>
        /// Appends a new config row with default choices. It needs at least one row in each of the
        /// input set, input filter and object-order tables, and a category row for m_CategoryKey.
        /// Otherwise the Rows[0] or FindByKey accesses throw.
        /// </summary>
        private void addBtn_Click(object sender, EventArgs e)
        {
            dataGridView1.SuspendLayout();
            int nKey;
            // getNextAvailableKey supplies the new row's key. That key is written to both the
            // table row and the grid's key cell.
            m_currentDb.AutoConnectionConfig.getNextAvailableKey(out nKey);
            string strObject1 = "-";
            string strObject2 = m_currentDb.AutoConnectionCategories.FindByKey(m_CategoryKey).RunName;
            int nInputsKey = ((dsAdvance.AutoConnectionInputSetRow)m_currentDb.AutoConnectionInputSet.Rows[0]).Key;
            string strInputsName = ((dsAdvance.AutoConnectionInputSetRow)m_currentDb.AutoConnectionInputSet.Rows[0]).RunName;
            int nInputCondsKey = ((dsAdvance.AutoConnectionInputObjectCondSetRow)m_currentDb.AutoConnectionInputObjectCondSet.Rows[0]).Key;
            string strInputCondsName = ((dsAdvance.AutoConnectionInputObjectCondSetRow)m_currentDb.AutoConnectionInputObjectCondSet.Rows[0]).RunName;
            int nOrderKey = ((dsAdvance.AutoConnectionObjectsOrderForJointsRow)m_currentDb.AutoConnectionObjectsOrderForJoints.Rows[0]).Key;
            string strOrderName = ((dsAdvance.AutoConnectionObjectsOrderForJointsRow)m_currentDb.AutoConnectionObjectsOrderForJoints.Rows[0]).RunName;
            // The rule defaults to the first pair enumerated from m_dicRules. If that dictionary
            // is empty, the internal name stays "-" and the grid cell gets an empty display name,
            // which is not in the combo list.
            string strRuleInternalName = "-";
            string strRuleDisplayName = "";
            foreach (KeyValuePair<string, string> pair in m_dicRules)
            {
                strRuleInternalName = pair.Key;
                strRuleDisplayName = pair.Value;
                break;
            }
            // Owner key passed to the new row, taken from dbReaderUtility.
            string strOwnerODBC = dbReaderUtility.ODBCOwnerKey;
            m_currentDb.AutoConnectionConfig.AddAutoConnectionConfigRow(
                nKey, strObject1,
                m_CategoryKey, nInputsKey, nInputCondsKey,
                strRuleInternalName,  nOrderKey, strOwnerODBC);

            // The new grid row goes at the end. Its cells hold the same display names that
            // fillGrid would produce for the new table row.
            int nrow = dataGridView1.Rows.Add();
            dataGridView1.Rows[nrow].Cells[0].Value = nKey;              // Line key
            dataGridView1.Rows[nrow].Cells[1].Value = strInputsName;     // Input objects
            dataGridView1.Rows[nrow].Cells[2].Value = strInputCondsName; // Input objects filter
            dataGridView1.Rows[nrow].Cells[3].Value = strRuleDisplayName;            // Rule name
            dataGridView1.Rows[nrow].Cells[4].Value = strOrderName;      // Order of input objects

            dataGridView1.ClearSelection();
            dataGridView1.Rows[nrow].Selected = true;
            // Setting CurrentCell already re-runs enableToolStripBtns through CurrentCellChanged.
            // The explicit call below repeats it after the row is fully set up.
            dataGridView1.CurrentCell = dataGridView1.Rows[nrow].Cells[1];
            enableToolStripBtns();
            setChanged();
            dataGridView1.ResumeLayout();
        }
        /// <summary>
        /// Sets toolstrip button states from the current row and selection. Without a current row,
        /// or in read-only mode, the buttons keep their earlier state; in read-only mode the whole
        /// toolstrip is disabled by Category_VisibleChanged anyway.
        /// </summary>
        private void enableToolStripBtns()
        {
            if (dataGridView1.CurrentRow == null || m_bReadOnly)
                return;
            int nIndex = dataGridView1.CurrentRow.Index;
            // Delete needs only some selection. Move needs exactly one selected row, and that row
            // must be the current row.
            int nCount = dataGridView1.SelectedRows.Count;
            upBtn.Enabled = false;
            downBtn.Enabled = false;
            delBtn.Enabled = false;
            if (nCount > 0)
                delBtn.Enabled = true;

            // With the filter on, grid order follows the sort column rather than key order, and
            // rows may be hidden. Add and both move buttons stay off in that state, and only
            // delete can be enabled.
            addBtn.Enabled = !checkBoxUseFilter.Checked;
            if (checkBoxUseFilter.Checked)
                return;

            // One and only one row is selected.
            if (nCount == 1 && dataGridView1.SelectedRows.Contains(dataGridView1.CurrentRow))
            {
                // The first row can go down unless it is the only one.
                if (nIndex == 0)
                    downBtn.Enabled = dataGridView1.Rows.Count > 1;
                else if (nIndex == dataGridView1.Rows.Count - 1)            
                    upBtn.Enabled = true;
                else
                {
                    // Example: with three rows and the single selected row at index 1, both moves
                    // are allowed. At index 2 only up is allowed, and a single row at index 0
                    // allows neither.
                    upBtn.Enabled = true;
                    downBtn.Enabled = true;
                }
            }
        }
        /// <summary>
        /// Opens the rule's parameter pages. It sends this config row's stored parameters to a
        /// filer, shows the pages through KernelEvents, then writes the filer's contents back into
        /// the parameter table.
        /// </summary>
        private void dataGridView1_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            // The click must be on the enabled button of the current row. Header clicks (RowIndex
            // -1) and clicks on other columns are ignored.
            if (e.ColumnIndex != 5 || e.RowIndex == -1 || 
                e.RowIndex != dataGridView1.CurrentRow.Index ||
                !((DataGridViewCustomButtonCell)dataGridView1.CurrentRow.Cells[5]).Enabled)
                return; // Get out of here if click is not on proper cell

            // The parent form is expected to be a MainForm. Without KernelEvents no pages can be
            // shown, and the click does nothing.
            MainForm f = (MainForm)this.ParentForm;
            if (f.KernelEvents == null)
                return;
            int nKey = (int)dataGridView1.CurrentRow.Cells[0].Value;
            dsAdvance.AutoConnectionConfigDataTable tbl = m_currentDb.AutoConnectionConfig;
            String strRuleInternalName;
            if (nKey > -1)
            {
                dsAdvance.AutoConnectionConfigRow rule = tbl.FindByKey(nKey);
                if (rule != null)
                {
                    strRuleInternalName = rule.RuleInternalName;

                    if (m_dicHRLRules.ContainsKey(strRuleInternalName))
                        return;         // No 'official' parameters are allowed for HRL based rule
                    
                    // Each rule has its own parameter table. When the dataset has none for this
                    // rule, nothing is shown.
                    dsAdvance.AutoConnectionParamSetItemsDataTable temp = m_currentDb.getRuleParamSetItemsTable(strRuleInternalName);
                    if (temp != null)
                    {
                        IFiler filer = ((IAstDotNetExchangeUtilities)f.KernelEvents).GetFiler();
                        int nParamType;
                        // Only non-deleted parameter rows of this config key are written. Each
                        // value is stored as text and converted by ParamType: 1 is int, 2 is
                        // double and 3 is string.
                        foreach (dsAdvance.AutoConnectionParamSetItemsRow param in temp.Rows)
                        {
                            if (param.RowState == System.Data.DataRowState.Deleted || 
                                param.ConfigKey != nKey)
                                continue;
                            // Marks that an item was written. Only such items get the Override
                            // attribute, so unknown ParamType codes are skipped entirely.
                            nParamType = 0;
                            switch (param.ParamType)
                            {
                                case 1: // Int
                                    // Parse here and ToString on read-back both use the current
                                    // culture, so a value written back below parses again under
                                    // the same culture.
                                    int nValue = Int32.Parse(param.Value);
                                    filer.writeItem(nValue, param.NameOnFiler);
                                    nParamType = 1;
                                    break;
                                case 2: // Double
                                    double dValue = Double.Parse(param.Value);
                                    filer.writeItem(dValue, param.NameOnFiler);
                                    nParamType = 1;
                                    break;
                                case 3: // String
                                    String sValue = param.Value;
                                    filer.writeItem(sValue, param.NameOnFiler);
                                    nParamType = 1;
                                    break;
                            }
                            if (nParamType == 1)
                                filer.setItemAttr(param.Override, param.NameOnFiler);
                        }
                        // A SystemException from showing the pages is swallowed. The read-back
                        // below then runs on whatever the filer now holds.
                        try
                        {
                            ((IAstDotNetExchangeUtilities)f.KernelEvents).OnShowAutoConnectionSituationPages(filer, strRuleInternalName, m_bReadOnly);
                        }
                        catch (System.SystemException)
                        {
                            // If somebody presses 'cancel' in a AutoConnection UI dialog, it might end up here.
                        }
                        if (filer == null)
                        {
                            return;
                        }
                        else
                        {
                            bool bChanged = false;
                            // In read-only mode the pages are shown, but nothing they return is
                            // written back and setChanged is not called.
                            if (!m_bReadOnly)
                            {
                                int nRuleParamType, nRuleParamKey;
                                object name, value;
                                string strParamName, strParamValue;
                                int nNotMidnight;
                                int nIntValue;
                                double dblValue;
                                dsAdvance.AutoConnectionParamSetItemsRow param;
                                int nOverride;
                                // Filer data is read in pairs: name at even index, value at odd
                                // index. Example: Length 6 reads the pairs (0,1), (2,3) and (4,5).
                                // Pairs whose name is not a string are skipped.
                                for (int i = 0; i < filer.Length(); i = i + 2)
                                {
                                    name = filer.getData(i);
                                    value = filer.getData(i + 1);
                                    if (name.GetType().ToString() != "System.String")
                                        continue; // Midnight. 
                                    strParamName = (String)name;

                                    // The readVersion result is stored only when a new parameter
                                    // row is created. Existing rows do not take it.
                                    nNotMidnight = filer.readVersion();
                                    nOverride = filer.getItemAttr(strParamName);
                                    // Type codes mirror the ones written above: Int32 becomes 1,
                                    // Double becomes 2, and any other value is cast to String and
                                    // becomes 3. Values are stored as text.
                                    if (value.GetType().ToString() != "System.Int32")
                                        if (value.GetType().ToString() != "System.Double")
                                        { nRuleParamType = 3; strParamValue = (String)value; }
                                        else
                                        { nRuleParamType = 2; dblValue = (Double)value; strParamValue = dblValue.ToString(); }
                                    else
                                    { nRuleParamType = 1; nIntValue = (int)value; strParamValue = nIntValue.ToString(); }

                                    // Looks up an existing parameter row by this config key and
                                    // the name. A missing row is created with the next free key
                                    // and counts as a change.
                                    param = (dsAdvance.AutoConnectionParamSetItemsRow)temp.getRow(nKey, strParamName);
                                    if (param == null)
                                    {
                                        temp.getNextAvailableKey(out nRuleParamKey);
                                        temp.AddAutoConnectionParamSetItemsRow(nRuleParamKey, nKey, nNotMidnight, strParamName, nRuleParamType, strParamValue, nOverride);
                                        bChanged = true;
                                    }
                                    else // parameter exists in database also
                                    {
                                        // An existing row is overwritten field by field. It counts
                                        // as a change only when its RowState is Modified
                                        // afterwards.
                                        param.ParamType = nRuleParamType;
                                        param.Override = nOverride;
                                        param.Value = strParamValue;
                                        if (param.RowState == System.Data.DataRowState.Modified)
                                            bChanged = true;
                                    }

                                }
                            }
                            if (bChanged)
                                setChanged();
                        }
                    }
                }
            }
        }//dataGridView1_cellContentClick

        /// <summary>
        /// Hooks the grid's editing control so a new dropdown choice is written to the dataset as
        /// soon as it is picked, through ComboBox_SelectedIndexChanged. The control is cast to
        /// ComboBox.
        /// </summary>
        private void dataGridView1_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            ComboBox comboBox = (ComboBox)e.Control;
            comboBox.SelectedIndexChanged += new EventHandler(ComboBox_SelectedIndexChanged); 
        }
        /// <summary>
        /// Maps the selected display text back to a key or internal name for the current cell's
        /// column and stores it in the config row. It returns without setChanged when the text has
        /// no match or the value is unchanged.
        /// </summary>
        private void ComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (((ComboBox)sender).SelectedItem == null || dataGridView1.CurrentCell == null)
                return;
            int nKey = (int)dataGridView1.CurrentRow.Cells[0].Value;
            string strNewItem = ((ComboBox)sender).SelectedItem.ToString();
            dsAdvance.AutoConnectionConfigRow config_row = m_currentDb.AutoConnectionConfig.FindByKey(nKey);
            if (config_row == null)
                return;
            int nObjectSetKey;
            int nObjectFilterKey;
            int nOrderKey;
            string strRuleInternalName;
            bool bParameterized;
            // Columns 1 to 4 match the four combo columns. A match is the first row or dictionary
            // entry whose name equals the text.
            int nColumn = dataGridView1.CurrentCell.ColumnIndex;
            switch (nColumn)
            {
                case 1:
                    nObjectSetKey = -1;
                    foreach (dsAdvance.AutoConnectionInputSetRow row in m_currentDb.AutoConnectionInputSet.Rows)
                    {
                        if (row.RunName == strNewItem)
                        {
                            nObjectSetKey = row.Key;
                            break;
                        }
                    }
                    if (nObjectSetKey == -1 || config_row.InputSet == nObjectSetKey)
                        return;
                    config_row.InputSet = nObjectSetKey;
                    break;

                case 2:
                    nObjectFilterKey = -1;
                    foreach (dsAdvance.AutoConnectionInputObjectCondSetRow row in m_currentDb.AutoConnectionInputObjectCondSet.Rows)
                    {
                        if (row.RunName == strNewItem)
                        {
                            nObjectFilterKey = row.Key;
                            break;
                        }
                    }
                    if (nObjectFilterKey == -1 || config_row.InputSetConds == nObjectFilterKey)
                        return;
                    config_row.InputSetConds = nObjectFilterKey;
                    break;

                case 3:
                    strRuleInternalName = "";
                    bParameterized = true;
                    // m_dicRules is searched before m_dicHRLRules. A rule found there enables the
                    // button cell, while an HRL rule leaves bParameterized true and disables it.
                    if (m_dicRules.ContainsValue(strNewItem))
                    {
                        foreach (KeyValuePair<string, string> pair in m_dicRules)
                        {
                            if (pair.Value == strNewItem)
                            {
                                bParameterized = false;
                                strRuleInternalName = pair.Key;
                                break;
                            }
                        }
                    }
                    else if (m_dicHRLRules.ContainsValue(strNewItem))
                    {
                        foreach (KeyValuePair<string, string> pair in m_dicHRLRules)
                        {
                            if (pair.Value == strNewItem)
                            {
                                strRuleInternalName = pair.Key;
                                break;
                            }
                        }
                    }
                    // An empty name means the text was in neither dictionary. The comparison
                    // ignores case, so a rule differing only in case is treated as unchanged.
                    if (strRuleInternalName.Length == 0 || string.Compare(strRuleInternalName, config_row.RuleInternalName, StringComparison.InvariantCultureIgnoreCase) == 0)
                        return;
                    config_row.RuleInternalName = strRuleInternalName;
                    ((DataGridViewCustomButtonCell)dataGridView1.CurrentRow.Cells[5]).Enabled = (!bParameterized);
                    break;

                case 4:
                    nOrderKey = -1;
                    foreach (dsAdvance.AutoConnectionObjectsOrderForJointsRow row in m_currentDb.AutoConnectionObjectsOrderForJoints.Rows)
                    {
                        if (row.RunName == strNewItem)
                        {
                            nOrderKey = row.Key;
                            break;
                        }
                    }
                    if (nOrderKey == -1 || config_row.ObjectsOrderForJoints == nOrderKey)
                        return;
                    config_row.ObjectsOrderForJoints = nOrderKey;
                    break;
            }
            // Reached after a write in any of the four cases, and also for a column outside 1 to
            // 4, where nothing is written.
            setChanged();
        }
        private void dataGridView1_CurrentCellChanged(object sender, EventArgs e)
        {
            enableToolStripBtns();
        }
        /// <summary>
        /// Forwards the change to the hosting MainForm. It does nothing while the control has no
        /// parent form.
        /// </summary>
        public void setChanged()
        {
            MainForm f = (MainForm)this.ParentForm;
            if (f != null)
                f.setChanged();
        }
        #region properties for column widths        
        /// <summary>
        /// Width accessors for layout code outside this control, addressing columns 1 to 5 by
        /// position. Index 5 is the button column added in the constructor.
        /// </summary>
        public int InputSetColumnWidth
        {
            get { return dataGridView1.Columns[1].Width; }
            set {dataGridView1.Columns[1].Width = value; }
        }
        public int InputCondsColumnWidth
        {
            get { return dataGridView1.Columns[2].Width; }
            set { dataGridView1.Columns[2].Width = value; }
        }
        public int RuleColumnWidth
        {
            get { return dataGridView1.Columns[3].Width; }
            set { dataGridView1.Columns[3].Width = value; }
        }
        public int ObjectOrderColumnWidth
        {
            get { return dataGridView1.Columns[4].Width; }
            set { dataGridView1.Columns[4].Width = value; }
        }
        public int DefaultSettingsColumnWidth
        {
            get { return dataGridView1.Columns[5].Width; }
            set { dataGridView1.Columns[5].Width = value; }
        }
        #endregion
        /// <summary>
        /// Checking fills comboBoxSortBy with the headers of columns 1 to 4, so list index i maps
        /// to column i + 1. Setting SelectedIndex to 0 after Clear changes it from -1, which fires
        /// comboBoxSortBy_SelectedIndexChanged to sort and build the view list.
        /// </summary>
        private void checkBoxUseFilter_CheckedChanged(object sender, EventArgs e)
        {
            dataGridView1.SuspendLayout();
            bool bUse = checkBoxUseFilter.Checked;
            comboBoxSortBy.Enabled = bUse;
            comboBoxView.Enabled = bUse;

            if (bUse)
            {
                comboBoxSortBy.Items.Clear();
                for (int i = 1; i < 5; i++)
                    comboBoxSortBy.Items.Add(dataGridView1.Columns[i].HeaderText);
                comboBoxSortBy.SelectedIndex = 0;
            }
            else
            {
                // Unchecking restores sort modes and read-only flags, re-sorts on the int key
                // column to bring back key order for the move buttons, and shows every row.
                for (int i = 1; i < 5; i++)
                {
                    dataGridView1.Columns[i].SortMode = DataGridViewColumnSortMode.NotSortable;
                    dataGridView1.Columns[i].ReadOnly = m_bReadOnly;
                }
                dataGridView1.Sort(dataGridView1.Columns[0], System.ComponentModel.ListSortDirection.Ascending);
                foreach (DataGridViewRow row in dataGridView1.Rows)
                    row.Visible = true;
            }
            dataGridView1.ResumeLayout();
        }

        /// <summary>
        /// Index 0 (strAll) shows every row. Any other entry shows only rows whose cell in the
        /// sort-by column has that text. Example: with sort-by list index 2, Cells[3] (rule) is
        /// compared. Rows with a null cell stay hidden for every entry except index 0.
        /// </summary>
        private void comboBoxView_SelectedIndexChanged(object sender, EventArgs e)
        {
            dataGridView1.SuspendLayout();
            int nSortByIndex = comboBoxSortBy.SelectedIndex;
            foreach (DataGridViewRow row in dataGridView1.Rows)
            {
                if (comboBoxView.SelectedIndex == 0) // all rows
                    row.Visible = true;
                else
                {
                    Object value = row.Cells[nSortByIndex + 1].Value;
                    if (value != null && value.ToString() == (string)comboBoxView.SelectedItem)
                        row.Visible = true;
                    else
                        row.Visible = false;
                }
            }
            dataGridView1.ResumeLayout();
        }

        /// <summary>
        /// Unless the control is read-only, all combo columns become editable except the sort-by
        /// column. The value that drives the sort and the view list therefore cannot change while
        /// the view is shown.
        /// </summary>
        private void comboBoxSortBy_SelectedIndexChanged(object sender, EventArgs e)
        {
            dataGridView1.SuspendLayout();
            if (!m_bReadOnly)
            {
                for (int i = 1; i < 5; i++) // columns not editable unless
                    dataGridView1.Columns[i].ReadOnly = false;
                dataGridView1.Columns[comboBoxSortBy.SelectedIndex + 1].ReadOnly = true; // not here
            }
            for (int i = 1; i < 5; i++)
                dataGridView1.Columns[i].SortMode = DataGridViewColumnSortMode.NotSortable;
            // Only the sort-by column is sortable, and the grid is sorted on it ascending.
            dataGridView1.Columns[comboBoxSortBy.SelectedIndex + 1].SortMode = DataGridViewColumnSortMode.Automatic;
            dataGridView1.Sort(dataGridView1.Columns[comboBoxSortBy.SelectedIndex + 1], System.ComponentModel.ListSortDirection.Ascending);

            // Rebuilds the view list as strAll followed by each distinct cell text of the sort
            // column, in sorted row order, with null cells listed as "".
            comboBoxView.Items.Clear();
            comboBoxView.Items.Add(strAll);
            DataGridViewComboBoxColumn tmp = (DataGridViewComboBoxColumn)dataGridView1.Columns[comboBoxSortBy.SelectedIndex + 1];
            String str;
            foreach (DataGridViewRow row in dataGridView1.Rows)
            {
                str = (String)row.Cells[comboBoxSortBy.SelectedIndex + 1].Value;
                if (str == null)
                    str = "";
                if (!comboBoxView.Items.Contains(str))
                    comboBoxView.Items.Add(str);
            }
            // The list was just cleared, so setting index 0 fires
            // comboBoxView_SelectedIndexChanged, which shows all rows.
            comboBoxView.SelectedIndex = 0;
            dataGridView1.ResumeLayout();
        }

        /// <summary>
        /// Any selection change re-evaluates the toolstrip buttons.
        /// </summary>
        private void dataGridView1_SelectionChanged(object sender, EventArgs e)
        {
            enableToolStripBtns();
        }
 
        private void dataGridView1_ColumnStateChanged(object sender, DataGridViewColumnStateChangedEventArgs e)
        {
            // In Windows Forms it is not supported that selected grid column is not read only.
            // To overcome this, read only colors are set for grid cells
            if (e.StateChanged != DataGridViewElementStates.ReadOnly)
                return;
            // Fires when the ReadOnly flag changes in Category_VisibleChanged or the filter
            // handlers. Locked columns get gray selection colors, and unlocking replaces
            // DefaultCellStyle with a fresh default style, dropping any other style set on the
            // column.
            if (e.Column.ReadOnly == true)
            {
                e.Column.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.Gray;
                e.Column.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.LightGray;
            }
            else
            {
                e.Column.DefaultCellStyle = new DataGridViewCellStyle();
            }

         }
    }// class Category
}
