using System;
using System.Windows.Forms;

namespace TorviTo
{
    /// <summary>
    /// A form to obtain the new name of a template
    /// </summary>
    public class frmRenameTemplate : Form
    {
        private eReportLocation m_Location;
        private string m_strRunName;
        private TextBox txtValue;
        private Label lblName;
        private Button btnOk;
        private Button btnCancel;

        /// <summary>
        /// The new template name, trimmed; the old name while the dialog was not confirmed
        /// </summary>
        public string RunName
        {
            get { return m_strRunName; }
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="_Location">location of the template, where the new name must be free</param>
        /// <param name="strRunName">current template name</param>
        public frmRenameTemplate(eReportLocation _Location, string strRunName)
        {
            InitializeComponent();
            m_Location = _Location;
            m_strRunName = strRunName;
            txtValue.Text = strRunName;

            Text = BomDbAccess.getPrompt(27135, "Rename template");
            lblName.Text = BomDbAccess.getPrompt(27130, "Name");
            btnOk.Text = BomDbAccess.getPrompt(27005, "&OK");
            btnCancel.Text = BomDbAccess.getPrompt(27006, "&Cancel");
        }

        /// <summary>
        /// Button "Ok" has been clicked: the new name must not be used by another template of the location
        /// </summary>
        private void btnOk_Click(object sender, EventArgs e)
        {
            string strName = txtValue.Text.Trim();
            if (strName.Length == 0)
                return;
            if (strName != m_strRunName && -1 != BomDbAccess.templateNameExists(m_Location, strName))
            {
                MessageBox.Show("Template name already in use. Please select another name", "Warning");
                return;
            }
            m_strRunName = strName;
            DialogResult = DialogResult.OK;
            Close();
        }

        private void InitializeComponent()
        {
            this.lblName = new Label();
            this.txtValue = new TextBox();
            this.btnOk = new Button();
            this.btnCancel = new Button();
            this.SuspendLayout();
            this.lblName.Location = new System.Drawing.Point(12, 15);
            this.lblName.Size = new System.Drawing.Size(60, 20);
            this.txtValue.Location = new System.Drawing.Point(80, 12);
            this.txtValue.Size = new System.Drawing.Size(250, 20);
            this.btnOk.Location = new System.Drawing.Point(174, 48);
            this.btnOk.Size = new System.Drawing.Size(75, 23);
            this.btnOk.Click += new EventHandler(this.btnOk_Click);
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(255, 48);
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.AcceptButton = this.btnOk;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(344, 84);
            this.Controls.AddRange(new Control[] { this.lblName, this.txtValue, this.btnOk, this.btnCancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
