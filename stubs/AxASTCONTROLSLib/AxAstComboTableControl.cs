// Stand-in for the host's combo control filled from a database table
// (AxASTCONTROLSLib.AxAstComboTableControl). tableName names a table of the rules database: its first
// column is the key (stringKey), its second the text shown (the key when there is no second column).
// A key or index that the list lacks is kept and shown, so a stored value survives a missing table.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using DSCROOTSCOMLib;

namespace AxASTCONTROLSLib
{
    [DefaultEvent("SelChange")]
    public class AxAstComboTableControl : AxControlBase
    {
        readonly ComboBox m_box = new ComboBox();
        readonly List<string> m_keys = new List<string>();
        string m_tableName;

        /// <summary>Raised when the user picks another entry.</summary>
        public event EventHandler SelChange;

        public AxAstComboTableControl()
        {
            m_box.Dock = DockStyle.Fill;
            m_box.DropDownStyle = ComboBoxStyle.DropDownList;
            OnUserChange(m_box, () => { if (SelChange != null) SelChange(this, EventArgs.Empty); });
            Controls.Add(m_box);
            Size = new Size(150, 21);
        }

        /// <summary>The table whose rows the list offers; setting it reloads the list and keeps the key.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public string tableName
        {
            get { return m_tableName; }
            set { Quietly(() => SetTable(value)); }
        }

        void SetTable(string value)
        {
            string key = stringKey;
            m_tableName = value;
            m_keys.Clear();
            m_box.Items.Clear();
            if (!string.IsNullOrEmpty(value))
                foreach (DataRow row in Query(eDSN.kRulesDatabase, "SELECT * FROM [" + value.Replace("]", "") + "]").Rows)
                    Add(Convert.ToString(row[0]), row.Table.Columns.Count > 1 ? Convert.ToString(row[1]) : null);
            if (key != "")
                SetKey(key);
        }

        /// <summary>Key of the selected row, empty when none is selected.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public string stringKey
        {
            get { return m_box.SelectedIndex < 0 ? "" : m_keys[m_box.SelectedIndex]; }
            set { Quietly(() => SetKey(value)); }
        }

        void SetKey(string value)
        {
            if (string.IsNullOrEmpty(value)) { m_box.SelectedIndex = -1; return; }
            int index = m_keys.IndexOf(value);
            m_box.SelectedIndex = index >= 0 ? index : Add(value, null);
        }

        /// <summary>Position of the selected row, -1 when none is selected.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public int comboIndex
        {
            get { return m_box.SelectedIndex; }
            set
            {
                Quietly(() =>
                {
                    while (value >= m_keys.Count)
                        Add(m_keys.Count.ToString(), null);
                    m_box.SelectedIndex = value < 0 ? -1 : value;
                });
            }
        }

        int Add(string key, string text)
        {
            m_keys.Add(key);
            return m_box.Items.Add(string.IsNullOrEmpty(text) ? key : text);
        }
    }
}
