/*
 * Lists a None entry followed by the XSL files found in the XSLT folder, preselects the template's
 * current file and returns the confirmed choice as a bare file name. Index 0 always stands for no
 * file, so both the preselection and the result treat only an index above 0 as a real file.
 */
using System;
using System.IO;
using System.Windows.Forms;

namespace TorviTo
{
    /// <summary>
    /// A form to choose the XSL file that transforms the model extract before a report run. The
    /// files are those of the XSLT folder (RegistryUtility.XSLTPath); the first entry means none.
    /// </summary>
    public class frmSelectXSLFile : Form
    {
        private string m_strXSLFileName;
        private ListBox lstFiles;
        private Button btnOk;
        private Button btnCancel;

        /// <summary>
        /// The chosen file name, relative to the XSLT folder; empty for none
        /// </summary>
        public string XSLFileName
        {
            get { return m_strXSLFileName; }
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="strXSLFileName">current XSL file name of the template</param>
        /// <param name="bEditable">false shows the choice read-only</param>
        public frmSelectXSLFile(string strXSLFileName, bool bEditable)
        {
            InitializeComponent();
            m_strXSLFileName = strXSLFileName ?? "";

            Text = BomDbAccess.getPrompt(27138, "Select XSL-file");
            btnOk.Text = BomDbAccess.getPrompt(27005, "&OK");
            btnCancel.Text = BomDbAccess.getPrompt(27006, "&Cancel");

            lstFiles.Items.Add(BomDbAccess.getPrompt(27139, "None"));
            string strPath = RegistryUtility.XSLTPath;
            if (Directory.Exists(strPath))
            {
                // The pattern *.xsl* takes both .xsl and .xslt files.
                foreach (string strFile in Directory.GetFiles(strPath, "*.xsl*"))
                    lstFiles.Items.Add(Path.GetFileName(strFile));
            }
            // IndexOf uses exact, case-sensitive equality; a current name that is not in the
            // folder, such as a deleted file, gives -1 and falls back to None.
            int nIndex = m_strXSLFileName.Length > 0 ? lstFiles.Items.IndexOf(m_strXSLFileName) : 0;
            lstFiles.SelectedIndex = nIndex < 0 ? 0 : nIndex;
            // When read-only, OK is disabled, so only Cancel closes the dialog and XSLFileName
            // keeps the value passed in.
            lstFiles.Enabled = bEditable;
            btnOk.Enabled = bEditable;
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            m_strXSLFileName = lstFiles.SelectedIndex > 0 ? lstFiles.SelectedItem.ToString() : "";
            DialogResult = DialogResult.OK;
            Close();
        }

        private void InitializeComponent()
        {
            this.lstFiles = new ListBox();
            this.btnOk = new Button();
            this.btnCancel = new Button();
            this.SuspendLayout();
            this.lstFiles.Location = new System.Drawing.Point(12, 12);
            this.lstFiles.Size = new System.Drawing.Size(300, 160);
            this.lstFiles.DoubleClick += new EventHandler(this.btnOk_Click);
            this.btnOk.Location = new System.Drawing.Point(156, 182);
            this.btnOk.Size = new System.Drawing.Size(75, 23);
            this.btnOk.Click += new EventHandler(this.btnOk_Click);
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(237, 182);
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.AcceptButton = this.btnOk;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(324, 217);
            this.Controls.AddRange(new Control[] { this.lstFiles, this.btnOk, this.btnCancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.ResumeLayout(false);
        }
    }
}
