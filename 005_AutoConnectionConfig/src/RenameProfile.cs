/*
 * Shows a small fixed dialog whose OK button stays enabled only while the typed name is non-blank
 * and unused by any other key. Changing the text re-runs the check. The caller reads ProfileName
 * after the dialog closes with OK.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace AutoConnectionConfig
{
    /// <summary>
    /// Dialog asking for the name of a profile or a category; a name that another entry already has
    /// is refused.
    /// </summary>
    public class RenameProfile : Form
    {
        private Dictionary<int, string> m_dicNames;
        private int m_nKey;
        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.TextBox txtName;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.Button btnCancel;

        public string ProfileName
        {
            get { return this.txtName.Text; }
        }

        /// <summary>
        /// _dicNames holds the names in use by key; _nKey is the key of the entry renamed, -1 for a
        /// new entry.
        /// </summary>
        public RenameProfile(Dictionary<int, string> _dicNames, int _nKey)
        {
            this.InitializeComponent();
            // The dictionary must be assigned before txtName.Text is set below, because setting
            // the text fires TextChanged. That handler would otherwise run ValidateText over a
            // null dictionary.
            m_dicNames = _dicNames;
            m_nKey = _nKey;
            string name;
            if (m_dicNames.TryGetValue(m_nKey, out name))
                txtName.Text = name;
            Localize();
            // Runs even when no name was prefilled, so a new entry (-1 usually not found) opens
            // with OK disabled.
            ValidateText();
        }

        private void Localize()
        {
            this.Text = dbReaderUtility.get_GUIPRP(35105);
            lblName.Text = dbReaderUtility.get_GUIPRP(35114);
            btnOk.Text = dbReaderUtility.get_GUIPRP(35102);
            btnCancel.Text = dbReaderUtility.get_GUIPRP(35103);
        }

        /// <summary>
        /// OK is disabled while the name is empty or belongs to another entry.
        /// </summary>
        private void ValidateText()
        {
            bool found = false;
            foreach (KeyValuePair<int, string> item in m_dicNames)
            {
                // The comparison is exact, case-sensitive and untrimmed, so "Abc " does not clash
                // with "Abc". The entry's own key is skipped, so keeping the current name is
                // allowed.
                if (item.Key != m_nKey && item.Value == txtName.Text)
                    found = true;
            }
            // The trim only applies to the emptiness test, so whitespace-only text keeps OK
            // disabled.
            this.btnOk.Enabled = !found && txtName.Text.Trim().Length > 0;
        }

        private void txtName_TextChanged(object sender, EventArgs e)
        {
            ValidateText();
        }

        private void InitializeComponent()
        {
            this.lblName = new System.Windows.Forms.Label();
            this.txtName = new System.Windows.Forms.TextBox();
            this.btnOk = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lblName
            // 
            this.lblName.Location = new System.Drawing.Point(12, 15);
            this.lblName.Name = "lblName";
            this.lblName.Size = new System.Drawing.Size(80, 20);
            // 
            // txtName
            // 
            this.txtName.Location = new System.Drawing.Point(96, 12);
            this.txtName.MaxLength = 64;
            this.txtName.Name = "txtName";
            this.txtName.Size = new System.Drawing.Size(236, 20);
            this.txtName.TabIndex = 0;
            this.txtName.TextChanged += new System.EventHandler(this.txtName_TextChanged);
            // 
            // btnOk
            // 
            this.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOk.Location = new System.Drawing.Point(176, 48);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(75, 25);
            this.btnOk.TabIndex = 1;
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(257, 48);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 25);
            this.btnCancel.TabIndex = 2;
            // 
            // RenameProfile
            // 
            this.AcceptButton = this.btnOk;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(344, 85);
            this.Controls.Add(this.lblName);
            this.Controls.Add(this.txtName);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.btnCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "RenameProfile";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
