namespace AutoConnectionConfig
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    public class JointsDefaultSettings : UserControl
    {
        private dsAdvance m_currentDb;
        private int m_nKey;
        private eTreeLevel m_Level;
        private System.Collections.Generic.Dictionary<string, string> m_dicRules;
        private System.Collections.Generic.Dictionary<string, string> m_dicHRLRules;
        private System.Collections.Generic.List<string> m_RulesNotSetList;
        private System.Collections.Generic.Dictionary<int, string> m_dicCurCommentList;
        private bool m_bReadOnly;
        private string m_strRuleInternalName;
        private string strCommentNotSet;
        private System.ComponentModel.IContainer components = null;
        private ToolStripButton addBtn;
        private ToolStripButton delBtn;
        private ToolStrip toolStrip1;
        private DataGridView dataGridView1;
        private DataGridViewTextBoxColumn Key;
        private DataGridViewComboBoxColumn InputSet;
        private DataGridViewComboBoxColumn InputSetConditions;
        private DataGridViewComboBoxColumn Rule;
        private DataGridViewComboBoxColumn Column1;

        /// <summary>
        /// Create the UserControl.
        /// </summary>
        public JointsDefaultSettings()
        {
            InitializeComponent();
            m_currentDb = null;
            m_nKey = 0;
            m_bReadOnly = false;
            m_dicRules = dbReaderUtility.Rules;
            m_dicHRLRules = dbReaderUtility.HRLRules;
            m_Level = eTreeLevel.kRoot;
            m_RulesNotSetList = new System.Collections.Generic.List<string>();
            Localize();
        }

        private void Localize()
        {
            dataGridView1.Columns[1].HeaderText = dbReaderUtility.get_GUIPRP(35131);
            dataGridView1.Columns[2].HeaderText = dbReaderUtility.get_GUIPRP(35132);
            dataGridView1.Columns[3].HeaderText = dbReaderUtility.get_GUIPRP(35133);
            dataGridView1.Columns[4].HeaderText = dbReaderUtility.get_GUIPRP(35135);
            strCommentNotSet = dbReaderUtility.get_GUIPRP(35141);
            addBtn.ToolTipText = dbReaderUtility.get_GUIPRP(35142);
            delBtn.ToolTipText = dbReaderUtility.get_GUIPRP(35143);
        }

        public void setData(ref dsAdvance currentDb, int _Key, eTreeLevel _Level)
        {
            m_currentDb = currentDb;
            m_bReadOnly = m_currentDb.ReadOnly;
            m_nKey = _Key;
            m_Level = _Level;
            m_strRuleInternalName = "";
        }

        public void setData(ref dsAdvance currentDb, int _Key, eTreeLevel _Level, String _ruleInternalName)
        {
            m_currentDb = currentDb;
            m_bReadOnly = m_currentDb.ReadOnly;
            m_nKey = _Key;
            m_Level = _Level;
            m_strRuleInternalName = _ruleInternalName;
        }


        void Category_VisibleChanged(object sender, EventArgs e)
        {
            if (!Visible)
            {
                m_currentDb = null;
                dataGridView1.Rows.Clear();
            }
            if (m_currentDb == null)
                return;

            toolStrip1.Enabled = !(m_bReadOnly);
            // fill the Grid

            dataGridView1.SuspendLayout();
            for (int i = 1; i < 5; ++i)
                dataGridView1.Columns[i].ReadOnly = m_bReadOnly;
            dataGridView1.Columns[1].Visible = (m_Level == eTreeLevel.kConfiguration);
            dataGridView1.Columns[2].Visible = (m_Level == eTreeLevel.kConfiguration);
            dataGridView1.Columns[3].Visible = (m_Level != eTreeLevel.kConfiguration);

            fillGrid();
            dataGridView1.ResumeLayout();
        }


        private void fillGrid()
        {
            dataGridView1.Rows.Clear();
            InitializeRuleNotSetList();
            // prepare the lists
            //InputSets List
            DataGridViewComboBoxColumn cb = (DataGridViewComboBoxColumn)dataGridView1.Columns[1];
            cb.Items.Clear();
            if (m_Level == eTreeLevel.kConfiguration)
            {
                foreach (dsAdvance.AutoConnectionInputSetRow row in m_currentDb.AutoConnectionInputSet.Rows)
                {
                    cb.Items.Add(row.RunName);
                }
                cb.Sorted = true;
            }
            // InputSetConds List
            cb = (DataGridViewComboBoxColumn)dataGridView1.Columns[2];
            cb.Items.Clear();
            if (m_Level == eTreeLevel.kConfiguration)
            {
                foreach (dsAdvance.AutoConnectionInputObjectCondSetRow row in m_currentDb.AutoConnectionInputObjectCondSet.Rows)
                {
                    cb.Items.Add(row.RunName);
                }
                cb.Sorted = true;
            }
            // Rules List
            cb = (DataGridViewComboBoxColumn)dataGridView1.Columns[3];
            cb.Items.Clear();
            if (m_Level != eTreeLevel.kConfiguration)
            {
                foreach (System.Collections.Generic.KeyValuePair<string, string> oRule in m_dicRules)
                {
                    cb.Items.Add(oRule.Value);
                }
                foreach (System.Collections.Generic.KeyValuePair<string, string> oRule in m_dicHRLRules)
                {
                    cb.Items.Add(oRule.Value);
                }
                cb.Sorted = true;
            }
            // Comment List
            cb = (DataGridViewComboBoxColumn)dataGridView1.Columns[4];
            cb.Items.Clear();
            cb.Items.Add(strCommentNotSet);

            // fill data
            switch (m_Level)
            {
                case eTreeLevel.kGeneral:
                    {
                        foreach (dsAdvance.AutoConnectionRuleSettingsGeneralRow row in m_currentDb.AutoConnectionRuleSettingsGeneral.Rows)
                        {
                            if (row.RowState != System.Data.DataRowState.Deleted)
                            {
                                m_RulesNotSetList.Remove(row.RuleInternalName);
                                System.Collections.Generic.Dictionary<int, string> dicCommentList;
                                dbReaderUtility.getRuleCommentList(row.RuleInternalName, out dicCommentList);
                                string strComment = strCommentNotSet;
                                if (dicCommentList.ContainsKey(row.RuleParamKey))
                                    dicCommentList.TryGetValue(row.RuleParamKey, out strComment);
                                if (!(cb.Items.Contains(strComment)))
                                    cb.Items.Add(strComment);
                                int i = dataGridView1.Rows.Add();
                                dataGridView1.Rows[i].Cells[0].Value = row.Key;
                                dataGridView1.Rows[i].Cells[3].Value = dbReaderUtility.getJointRunName(row.RuleInternalName);
                                dataGridView1.Rows[i].Cells[4].Value = strComment;
                            }
                        }
                    }
                    break;
                case eTreeLevel.kProfile:
                    {
                        foreach (dsAdvance.AutoConnectionRuleSettingsProfilesRow row in m_currentDb.AutoConnectionRuleSettingsProfiles.Rows)
                        {
                            if (row.RowState != System.Data.DataRowState.Deleted && row.Profile == m_nKey)
                            {
                                m_RulesNotSetList.Remove(row.RuleInternalName);
                                System.Collections.Generic.Dictionary<int, string> dicCommentList;
                                dbReaderUtility.getRuleCommentList(row.RuleInternalName, out dicCommentList);
                                string strComment = strCommentNotSet;
                                if (dicCommentList.ContainsKey(row.RuleParamKey))
                                    dicCommentList.TryGetValue(row.RuleParamKey, out strComment);
                                if (!(cb.Items.Contains(strComment)))
                                    cb.Items.Add(strComment);
                                int i = dataGridView1.Rows.Add();
                                dataGridView1.Rows[i].Cells[0].Value = row.Key;
                                dataGridView1.Rows[i].Cells[3].Value = dbReaderUtility.getJointRunName(row.RuleInternalName);
                                dataGridView1.Rows[i].Cells[4].Value = strComment;
                            }
                        }
                    }
                    break;
                case eTreeLevel.kCategory:
                    {
                        foreach (dsAdvance.AutoConnectionRuleSettingsCategoriesRow row in m_currentDb.AutoConnectionRuleSettingsCategories.Rows)
                        {
                            if (row.RowState != System.Data.DataRowState.Deleted && row.Category == m_nKey)
                            {
                                m_RulesNotSetList.Remove(row.RuleInternalName);
                                System.Collections.Generic.Dictionary<int, string> dicCommentList;
                                dbReaderUtility.getRuleCommentList(row.RuleInternalName, out dicCommentList);
                                string strComment = strCommentNotSet;
                                if (dicCommentList.ContainsKey(row.RuleParamKey))
                                    dicCommentList.TryGetValue(row.RuleParamKey, out strComment);
                                if (!(cb.Items.Contains(strComment)))
                                    cb.Items.Add(strComment);
                                int i = dataGridView1.Rows.Add();
                                dataGridView1.Rows[i].Cells[0].Value = row.Key;
                                dataGridView1.Rows[i].Cells[3].Value = dbReaderUtility.getJointRunName(row.RuleInternalName);
                                dataGridView1.Rows[i].Cells[4].Value = strComment;
                            }
                        }
                    }
                    break;
                case eTreeLevel.kConfiguration:
                    {
                        foreach (dsAdvance.AutoConnectionRuleSettingsConfigurationsRow row in m_currentDb.AutoConnectionRuleSettingsConfigurations.Rows)
                        {
                            if (row.RowState != System.Data.DataRowState.Deleted && row.RuleInternalName == m_strRuleInternalName && row.Category == m_nKey)
                            {
                                System.Collections.Generic.Dictionary<int, string> dicCommentList;
                                dbReaderUtility.getRuleCommentList(row.RuleInternalName, out dicCommentList);
                                string strComment = strCommentNotSet;
                                if (dicCommentList.ContainsKey(row.RuleParamKey))
                                    dicCommentList.TryGetValue(row.RuleParamKey, out strComment);
                                if (!(cb.Items.Contains(strComment)))
                                    cb.Items.Add(strComment);
                                string strRunName = "";
                                string strInputCond = "";
                                dsAdvance.AutoConnectionInputSetRow inputSetRow = m_currentDb.AutoConnectionInputSet.FindByKey(row.InputSet);
                                if (inputSetRow != null)
                                {
                                    strRunName = inputSetRow.RunName;
                                }
                                dsAdvance.AutoConnectionInputObjectCondSetRow inputObjCondSetRow = m_currentDb.AutoConnectionInputObjectCondSet.FindByKey(row.InputSetConds);
                                if (inputObjCondSetRow != null)
                                {
                                    strInputCond = inputObjCondSetRow.RunName;
                                }

                				dataGridView1.Rows.Add(row.Key, strRunName, strInputCond, dbReaderUtility.getJointRunName(row.RuleInternalName), strComment);
                            }
                        }
                    }
                    break;
                default:
                    break;
            }
            enableToolStripBtns();
        }

        void delBtn_Click(object sender, EventArgs e)
        {
            if (dataGridView1.SelectedRows.Count == 0)
                return;
            dataGridView1.SuspendLayout();
            foreach (DataGridViewRow row in dataGridView1.SelectedRows)
            {
                int key = (int)row.Cells[0].Value;
                System.Data.DataRow dr = null;
                switch (m_Level)
                {
                    case eTreeLevel.kGeneral: dr = m_currentDb.AutoConnectionRuleSettingsGeneral.FindByKey(key);
                        break;
                    case eTreeLevel.kProfile: dr = m_currentDb.AutoConnectionRuleSettingsProfiles.FindByKey(key);
                        break;
                    case eTreeLevel.kCategory: dr = m_currentDb.AutoConnectionRuleSettingsCategories.FindByKey(key);
                        break;
                    case eTreeLevel.kConfiguration: dr = m_currentDb.AutoConnectionRuleSettingsConfigurations.FindByKey(key);
                        break;
                    default:
                        break;
                }
                if (dr != null)
                    dr.Delete();
                //re-insert the rule in the RuleNotSetList
                String strRule = getRuleInternalName((String)row.Cells[3].Value);
                m_RulesNotSetList.Add(strRule);
                dataGridView1.Rows.Remove(row);
            }
            setChanged();
            dataGridView1.ClearSelection();
            dataGridView1.ResumeLayout();
        }

        void addBtn_Click(object sender, EventArgs e)
        {
            if (m_RulesNotSetList.Count == 0)
                return;
            dataGridView1.SuspendLayout();
            //Adding to the DataSet
            String strInputSetRunname = "";
            String strInputCondRunName = "";
            String strRule = m_strRuleInternalName;
            String strComment = strCommentNotSet;
            String RuleVendor = dbReaderUtility.ODBCOwnerKey;
            int key = -1;
            if (m_Level != eTreeLevel.kConfiguration)
            {
                strRule = m_RulesNotSetList[0];
                m_RulesNotSetList.Remove(strRule);
            }
            switch (m_Level)
            {
                case eTreeLevel.kGeneral:
                    m_currentDb.AutoConnectionRuleSettingsGeneral.getNextAvailableKey(out key);
                    m_currentDb.AutoConnectionRuleSettingsGeneral.AddAutoConnectionRuleSettingsGeneralRow(key, strRule, -1, RuleVendor);
                    break;
                case eTreeLevel.kProfile:
                    m_currentDb.AutoConnectionRuleSettingsProfiles.getNextAvailableKey(out key);
                    m_currentDb.AutoConnectionRuleSettingsProfiles.AddAutoConnectionRuleSettingsProfilesRow(key, m_nKey, strRule, -1, RuleVendor);
                    break;
                case eTreeLevel.kCategory:
                    m_currentDb.AutoConnectionRuleSettingsCategories.getNextAvailableKey(out key);
                    m_currentDb.AutoConnectionRuleSettingsCategories.AddAutoConnectionRuleSettingsCategoriesRow(key, m_nKey, strRule, -1, RuleVendor);
                    break;
                case eTreeLevel.kConfiguration:
                    if (m_currentDb.AutoConnectionInputSet.Rows.Count == 0 || m_currentDb.AutoConnectionInputObjectCondSet.Rows.Count == 0)
                    {
                        dataGridView1.ResumeLayout();
                        return;
                    }
                    int inputKey = ((dsAdvance.AutoConnectionInputSetRow)m_currentDb.AutoConnectionInputSet.Rows[0]).Key;
                    strInputSetRunname = ((dsAdvance.AutoConnectionInputSetRow)m_currentDb.AutoConnectionInputSet.Rows[0]).RunName;
                    int InputCondKey = ((dsAdvance.AutoConnectionInputObjectCondSetRow)m_currentDb.AutoConnectionInputObjectCondSet.Rows[0]).Key;
                    strInputCondRunName = ((dsAdvance.AutoConnectionInputObjectCondSetRow)m_currentDb.AutoConnectionInputObjectCondSet.Rows[0]).RunName;
                    m_currentDb.AutoConnectionRuleSettingsConfigurations.getNextAvailableKey(out key);
                    m_currentDb.AutoConnectionRuleSettingsConfigurations.AddAutoConnectionRuleSettingsConfigurationsRow(key, m_strRuleInternalName, -1, RuleVendor, m_nKey,inputKey, InputCondKey);
                    break;
                default:
                    break;
            }
            //dataGridView1
            dataGridView1.Rows.Add(key, strInputSetRunname, strInputCondRunName, getRuleRunName(strRule), strComment);
            enableToolStripBtns();
            setChanged();
            dataGridView1.ResumeLayout();
        }

        private void enableToolStripBtns()
        {
            addBtn.Enabled = m_RulesNotSetList.Count > 0;
            if (dataGridView1.CurrentRow == null || m_bReadOnly)
                return;
            int nSelected = dataGridView1.SelectedRows.Count;
            delBtn.Enabled = (nSelected > 0);
        }

        public void setChanged()
        {
            MainForm parent = (MainForm)this.ParentForm;
            if (parent != null)
                parent.setChanged();
        }

        private void dataGridView1_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            if (e.Control.GetType() != typeof(DataGridViewComboBoxEditingControl) || dataGridView1.CurrentRow.Cells[3].Value == null)
                return;
            DataGridViewComboBoxEditingControl cbGrid = (DataGridViewComboBoxEditingControl)e.Control;
            // Handle the Formating of the list based on the column
            if (dataGridView1.CurrentCell.ColumnIndex == 4)
            {
                // Create a list of the comments related to the Rule
                String strRuleRunName = (String)dataGridView1.CurrentRow.Cells[3].Value;
                String strRule = getRuleInternalName(strRuleRunName);
                dbReaderUtility.getRuleCommentList(strRule, out m_dicCurCommentList);
                cbGrid.Items.Clear();
                foreach (System.Collections.Generic.KeyValuePair<int, string> oCommentRow in m_dicCurCommentList)
                {
                    cbGrid.Items.Add(oCommentRow.Value);
                }
                cbGrid.Items.Add(strCommentNotSet);
                cbGrid.SelectedItem = dataGridView1.CurrentCell.Value;
            }
            else if (dataGridView1.CurrentCell.ColumnIndex == 3)
            {
                // Create a list of the Rule remaining in m_RulesNotSetList
                cbGrid.Items.Clear();
                foreach (String strRuleInternal in m_RulesNotSetList)
                {
                    cbGrid.Items.Add(getRuleRunName(strRuleInternal));
                }
                //add the actual value
                cbGrid.Items.Add(dataGridView1.CurrentCell.Value);
                cbGrid.SelectedItem = dataGridView1.CurrentCell.Value;
            }
            cbGrid.SelectedIndexChanged += new System.EventHandler(this.ComboBox_SelectedIndexChanged);
        }

        private string getRuleInternalName(String _strRuleRunName)
        {
            String strRuleInternal = "-";
            if (m_dicRules.ContainsValue(_strRuleRunName))    //searh if _strRule is a defined Rule valte
            {
                foreach (System.Collections.Generic.KeyValuePair<string, string> oRow in m_dicRules)
                {

                    if (!string.IsNullOrEmpty(oRow.Value) && String.Compare(oRow.Value, _strRuleRunName, StringComparison.InvariantCultureIgnoreCase) == 0)
                    {
                        strRuleInternal = oRow.Key;
                        break;
                    }
                }

            }
            else if (m_dicHRLRules.ContainsValue(_strRuleRunName)) // searh in the HRL rules
            {
                foreach (System.Collections.Generic.KeyValuePair<string, string> oRow in m_dicHRLRules)
                {

                    if (!string.IsNullOrEmpty(oRow.Value) && String.Compare(oRow.Value, _strRuleRunName, StringComparison.InvariantCultureIgnoreCase) == 0)
                    {
                        strRuleInternal = oRow.Key;
                        break;
                    }
                }
            }
            return strRuleInternal;
        }

        private string getRuleRunName(String _strRuleInternalName)
        {
            String strRuleRunName = "-";
            if (m_dicHRLRules.ContainsKey(_strRuleInternalName))
            {
                m_dicHRLRules.TryGetValue(_strRuleInternalName, out strRuleRunName);
            }
            else if (m_dicRules.ContainsKey(_strRuleInternalName))
            {
                m_dicRules.TryGetValue(_strRuleInternalName, out strRuleRunName);
            }
            return strRuleRunName;
        }

        private void ComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            DataGridViewComboBoxEditingControl cb = (DataGridViewComboBoxEditingControl)sender;
            if (cb.SelectedItem == null || dataGridView1.CurrentCell == null)
                return;
            String sel = cb.SelectedItem.ToString();
            String sel2 = (String)dataGridView1.CurrentCell.Value;
            if (String.Compare(sel2, sel, StringComparison.InvariantCultureIgnoreCase) == 0)
                return;
            int key = (int)dataGridView1.CurrentRow.Cells[0].Value;
            switch (dataGridView1.CurrentCell.ColumnIndex)
            {
                case 1:         //INPUTSET
                    {
                        if (m_Level == eTreeLevel.kConfiguration)
                        {
                            int nNewInputSetKey = -1;
                            foreach (dsAdvance.AutoConnectionInputSetRow row in m_currentDb.AutoConnectionInputSet.Rows)
                            {
                                if (row.RunName == sel)
                                {
                                    nNewInputSetKey = row.Key;
                                    break;
                                }
                            }
                            dsAdvance.AutoConnectionRuleSettingsConfigurationsRow row1 = (dsAdvance.AutoConnectionRuleSettingsConfigurationsRow)m_currentDb.AutoConnectionRuleSettingsConfigurations.FindByKey(key);
                            if (row1 == null)
                                return;
                            if (nNewInputSetKey == -1 || row1.InputSet == nNewInputSetKey)
                            {
                                return;
                            }
                            row1.InputSet = nNewInputSetKey;
                            setChanged();
                            return;
                        }
                    }
                    break;
                case 2:         //INPUTSET CONDITIONS
                    {
                        if (m_Level == eTreeLevel.kConfiguration)
                        {
                            int nNewInputSetCondKey = -1;
                            foreach (dsAdvance.AutoConnectionInputObjectCondSetRow row in m_currentDb.AutoConnectionInputObjectCondSet.Rows)
                            {
                                if (row.RunName == sel)
                                {
                                    nNewInputSetCondKey = row.Key;
                                    break;
                                }
                            }
                            dsAdvance.AutoConnectionRuleSettingsConfigurationsRow row1 = (dsAdvance.AutoConnectionRuleSettingsConfigurationsRow)m_currentDb.AutoConnectionRuleSettingsConfigurations.FindByKey(key);
                            if (row1 == null)
                                return;
                            if (nNewInputSetCondKey == -1 || row1.InputSetConds == nNewInputSetCondKey)
                                return;
                            row1.InputSetConds = nNewInputSetCondKey;
                            setChanged();
                            return;
                        }
                    }
                    break;
                case 3:         //RULE
                    {
                        String strInternalRuleName = getRuleInternalName(sel);
                        switch (m_Level)
                        {
                            case eTreeLevel.kGeneral:
                                {
                                    dsAdvance.AutoConnectionRuleSettingsGeneralRow row = (dsAdvance.AutoConnectionRuleSettingsGeneralRow)m_currentDb.AutoConnectionRuleSettingsGeneral.FindByKey(key);
                                    if (row != null)
                                    {
                                        bool bSetChanged = false;
                                        if (row.IsRuleInternalNameNull())
                                            bSetChanged = true;
                                        else if (row.RuleInternalName != strInternalRuleName)
                                            bSetChanged = true;
                                        if (bSetChanged)
                                        {
                                            m_RulesNotSetList.Remove(strInternalRuleName);
                                            m_RulesNotSetList.Add(row.RuleInternalName);
                                            row.RuleInternalName = strInternalRuleName;
                                            row.RuleParamKey = -1;
                                            dataGridView1.CurrentRow.Cells[4].Value = strCommentNotSet;
                                            setChanged();
                                        }
                                        return;
                                    }
                                }
                                break;
                            case eTreeLevel.kProfile:
                                {
                                    dsAdvance.AutoConnectionRuleSettingsProfilesRow row = (dsAdvance.AutoConnectionRuleSettingsProfilesRow)m_currentDb.AutoConnectionRuleSettingsProfiles.FindByKey(key);
                                    if (row != null)
                                    {
                                        bool bSetChanged = false;
                                        if (row.IsRuleInternalNameNull())
                                            bSetChanged = true;
                                        else if (row.RuleInternalName != strInternalRuleName)
                                            bSetChanged = true;
                                        if (bSetChanged)
                                        {
                                            m_RulesNotSetList.Remove(strInternalRuleName);
                                            m_RulesNotSetList.Add(row.RuleInternalName);
                                            row.RuleInternalName = strInternalRuleName;
                                            row.RuleParamKey = -1;
                                            dataGridView1.CurrentRow.Cells[4].Value = strCommentNotSet;
                                            setChanged();
                                        }
                                        return;
                                    }
                                }
                                break;
                            case eTreeLevel.kCategory:
                                {
                                    dsAdvance.AutoConnectionRuleSettingsCategoriesRow row = (dsAdvance.AutoConnectionRuleSettingsCategoriesRow)m_currentDb.AutoConnectionRuleSettingsCategories.FindByKey(key);
                                    if (row != null)
                                    {
                                        bool bSetChanged = false;
                                        if (row.IsRuleParamKeyNull())
                                            bSetChanged = true;
                                        else if (row.RuleInternalName != strInternalRuleName)
                                            bSetChanged = true;
                                        if (bSetChanged)
                                        {
                                            m_RulesNotSetList.Remove(strInternalRuleName);
                                            m_RulesNotSetList.Add(row.RuleInternalName);
                                            row.RuleInternalName = strInternalRuleName;
                                            row.RuleParamKey = -1;
                                            dataGridView1.CurrentRow.Cells[4].Value = strCommentNotSet;
                                            setChanged();
                                            return;
                                        }
                                    }
                                }
                                break;
                            case eTreeLevel.kConfiguration:
                                break;
                        }
                    }
                    break;
                case 4:         // Comment
                    {
                        int nCommentKey = getCommentKey(sel);
                        switch (m_Level)
                        {
                            case eTreeLevel.kGeneral:
                                {
                                    dsAdvance.AutoConnectionRuleSettingsGeneralRow row = (dsAdvance.AutoConnectionRuleSettingsGeneralRow)m_currentDb.AutoConnectionRuleSettingsGeneral.FindByKey(key);
                                    if (row != null)
                                    {
                                        bool bSetChanged = false;
                                        if (row.IsRuleParamKeyNull())
                                            bSetChanged = true;
                                        else if (row.RuleParamKey != nCommentKey)
                                            bSetChanged = true;
                                        if (bSetChanged)
                                        {
                                            row.RuleParamKey = nCommentKey;
                                            setChanged();
                                        }
                                        return;
                                    }
                                }
                                break;
                            case eTreeLevel.kProfile:
                                {
                                    dsAdvance.AutoConnectionRuleSettingsProfilesRow row = (dsAdvance.AutoConnectionRuleSettingsProfilesRow)m_currentDb.AutoConnectionRuleSettingsProfiles.FindByKey(key);
                                    if (row != null)
                                    {
                                        bool bSetChanged = false;
                                        if (row.IsRuleParamKeyNull())
                                            bSetChanged = true;
                                        else if (row.RuleParamKey != nCommentKey)
                                            bSetChanged = true;
                                        if (bSetChanged)
                                        {
                                            row.RuleParamKey = nCommentKey;
                                            setChanged();
                                        }
                                        return;
                                    }
                                }
                                break;
                            case eTreeLevel.kCategory:
                                {
                                    dsAdvance.AutoConnectionRuleSettingsCategoriesRow row = (dsAdvance.AutoConnectionRuleSettingsCategoriesRow)m_currentDb.AutoConnectionRuleSettingsCategories.FindByKey(key);
                                    if (row != null)
                                    {
                                        bool bSetChanged = false;
                                        if (row.IsRuleParamKeyNull())
                                            bSetChanged = true;
                                        else if (row.RuleParamKey != nCommentKey)
                                            bSetChanged = true;
                                        if (bSetChanged)
                                        {
                                            row.RuleParamKey = nCommentKey;
                                            setChanged();
                                        }
                                        return;
                                    }
                                }
                                break;
                            case eTreeLevel.kConfiguration:
                                dsAdvance.AutoConnectionRuleSettingsConfigurationsRow row1 = (dsAdvance.AutoConnectionRuleSettingsConfigurationsRow)m_currentDb.AutoConnectionRuleSettingsConfigurations.FindByKey(key);
                                if (row1 != null)
                                {
                                    bool bSetChanged = false;
                                    if (row1.IsRuleParamKeyNull())
                                        bSetChanged = true;
                                    else if (row1.RuleParamKey != nCommentKey)
                                        bSetChanged = true;
                                    if (bSetChanged)
                                    {
                                        row1.RuleParamKey = nCommentKey;
                                        setChanged();
                                    }
                                }
                                break;
                            default:
                                break;
                        }

                    }
                    break;
                default:
                    break;
            }
        }

        private int getCommentKey(String _comment)
        {
            int nRet = -1;
            if (!string.IsNullOrEmpty(_comment) && m_dicCurCommentList.ContainsValue(_comment))
            {
                foreach (System.Collections.Generic.KeyValuePair<int, string> oRow in m_dicCurCommentList)
                {
                    if (!string.IsNullOrEmpty(oRow.Value) && oRow.Value == _comment)
                    {
                        nRet = oRow.Key;
                        break;
                    }
                }

            }
            return nRet;
        }

        private void dataGridView1_SelectionChanged(object sender, EventArgs e)
        {
            enableToolStripBtns();
        }

        private void dataGridView1_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            if (e.Context == (DataGridViewDataErrorContexts.Formatting | DataGridViewDataErrorContexts.Display)
                && e.ColumnIndex == 4)
            {
                DataGridViewComboBoxColumn cb = (DataGridViewComboBoxColumn)dataGridView1.Columns[e.ColumnIndex];
                if (cb == null)
                    return;
                System.Windows.Forms.DataGridViewCell cl = dataGridView1[e.ColumnIndex, e.RowIndex];
                cb.Items.Add(cl.Value);
            }
        }
        /// <summary>
        ///  in order to Populate the List ListNotSetRules with all rules 
        /// </summary>
        private void InitializeRuleNotSetList()
        {
            m_RulesNotSetList.Clear();
            //fill the list
            m_RulesNotSetList.AddRange(m_dicRules.Keys);
            m_RulesNotSetList.AddRange(m_dicHRLRules.Keys);
        }

        public int InputSetColumnWidth
        {
            get
            {
                return dataGridView1.Columns[1].Width;
            }
            set
            {
                dataGridView1.Columns[1].Width = value;
            }
        }

        public int InputCondsColumnWidth
        {
            get
            {
                return dataGridView1.Columns[2].Width;
            }
            set
            {
                dataGridView1.Columns[2].Width = value;
            }
        }

        public int RuleColumnWidth
        {
            get
            {
                return dataGridView1.Columns[3].Width;
            }
            set
            {
                dataGridView1.Columns[3].Width = value;
            }
        }

        public int DefaultSettingsColumnWidth
        {
            get
            {
                return dataGridView1.Columns[4].Width;
            }
            set
            {
                dataGridView1.Columns[4].Width = value;
            }
        }

        public void Log(string logMessage, System.IO.TextWriter w)
        {
            w.Write("\r\nLog Entry : ");
            w.WriteLine("{0} {1}", DateTime.Now.ToLongTimeString(),
                DateTime.Now.ToLongDateString());
            w.WriteLine("  :");
            w.WriteLine("  :{0}", logMessage);
            w.WriteLine("-------------------------------");
            w.Flush();
        }

        public void Write(string logMessage)
        {
            String path = "C:\\\\log.txt";
            using (System.IO.StreamWriter w = System.IO.File.AppendText(path))
            {
                Log(logMessage, w);
                w.Close();
            }
        }

        #region Designer Info
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(JointsDefaultSettings));
            this.addBtn = new System.Windows.Forms.ToolStripButton();
            this.delBtn = new System.Windows.Forms.ToolStripButton();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.dataGridView1 = new System.Windows.Forms.DataGridView();
            this.Key = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.InputSet = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.InputSetConditions = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.Rule = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.Column1 = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.toolStrip1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).BeginInit();
            this.SuspendLayout();
            // 
            // addBtn
            // 
            this.addBtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.addBtn, "addBtn");
            this.addBtn.Name = "addBtn";
            this.addBtn.Click += new System.EventHandler(this.addBtn_Click);
            // 
            // delBtn
            // 
            this.delBtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.delBtn, "delBtn");
            this.delBtn.Name = "delBtn";
            this.delBtn.Click += new System.EventHandler(this.delBtn_Click);
            // 
            // toolStrip1
            // 
            resources.ApplyResources(this.toolStrip1, "toolStrip1");
            this.toolStrip1.CanOverflow = false;
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.addBtn,
            this.delBtn});
            this.toolStrip1.Name = "toolStrip1";
            // 
            // dataGridView1
            // 
            this.dataGridView1.AllowUserToAddRows = false;
            this.dataGridView1.AllowUserToDeleteRows = false;
            this.dataGridView1.AllowUserToResizeRows = false;
            resources.ApplyResources(this.dataGridView1, "dataGridView1");
            this.dataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView1.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Key,
            this.InputSet,
            this.InputSetConditions,
            this.Rule,
            this.Column1});
            this.dataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dataGridView1.Name = "dataGridView1";
            this.dataGridView1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.dataGridView1.DataError += new System.Windows.Forms.DataGridViewDataErrorEventHandler(this.dataGridView1_DataError);
            this.dataGridView1.EditingControlShowing += new System.Windows.Forms.DataGridViewEditingControlShowingEventHandler(this.dataGridView1_EditingControlShowing);
            this.dataGridView1.SelectionChanged += new System.EventHandler(this.dataGridView1_SelectionChanged);
            // 
            // Key
            // 
            resources.ApplyResources(this.Key, "Key");
            this.Key.Name = "Key";
            this.Key.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // InputSet
            // 
            resources.ApplyResources(this.InputSet, "InputSet");
            this.InputSet.Name = "InputSet";
            this.InputSet.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // InputSetConditions
            // 
            resources.ApplyResources(this.InputSetConditions, "InputSetConditions");
            this.InputSetConditions.Name = "InputSetConditions";
            this.InputSetConditions.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // Rule
            // 
            resources.ApplyResources(this.Rule, "Rule");
            this.Rule.Name = "Rule";
            this.Rule.ReadOnly = true;
            this.Rule.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // Column1
            // 
            resources.ApplyResources(this.Column1, "Column1");
            this.Column1.Name = "Column1";
            this.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            // 
            // JointsDefaultSettings
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.dataGridView1);
            this.Controls.Add(this.toolStrip1);
            this.Name = "JointsDefaultSettings";
            this.VisibleChanged += new System.EventHandler(this.Category_VisibleChanged);
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        #endregion

    }
}
