using System;
using System.Drawing;
using System.Windows.Forms;

namespace TorviTo
{
    /// <summary>
    /// A form to obtain the name of a clone of a document 
    /// </summary>
    /// 
    public partial class frmCloneTemplate : Form
    {
        string m_strTemplateName;
        bool m_bAdvance;

        /// <summary>
        /// Retrieve the clone template document name
        /// </summary>
        /// <returns></returns>
        public string getTemplateName()
        {
            return m_strTemplateName;
        }

        /// <summary>
        /// Constructor 
        /// </summary>
        /// <param name="strTemplateName">clone template document name</param>
        /// <param name="bAdvance">true if the advance location may be selected</param>
        public frmCloneTemplate(string strTemplateName, bool bAdvance)
        {
            InitializeComponent();
            Icon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath);
            // The suggested name also seeds the text box. getTemplateName returns it unchanged if
            // the dialog is cancelled.
            m_strTemplateName = strTemplateName;
            txtValue.Text = m_strTemplateName;
            m_bAdvance = bAdvance;
            LocalizeGui();
        }

        /// <summary>
        /// Localize the GUI
        /// </summary>
        private void LocalizeGui()
        {
            Text = BomDbAccess.getPrompt((int)DialogPromptId.kCloneTemplateText, Text);
            lblSource.Text = BomDbAccess.getPrompt((int)DialogPromptId.kCloneDestSourceText, lblSource.Text);
            radioAdvance.Text = BomDbAccess.getPrompt((int)DialogPromptId.kAdvanceItemText, radioAdvance.Text);
            radioUser.Text = BomDbAccess.getPrompt((int)DialogPromptId.kUserItemText, radioUser.Text);
            radioProject.Text = BomDbAccess.getPrompt((int)DialogPromptId.kProjectItemText, radioProject.Text);
            btnOk.Text = BomDbAccess.getPrompt((int)DialogPromptId.kOkText, btnOk.Text);
            btnCancel.Text = BomDbAccess.getPrompt((int)DialogPromptId.kCancelText, btnCancel.Text);
        }

        /// <summary>
        /// Get the clone template document destination DSN
        /// </summary>
        /// <returns>eReportLocation</returns>
        public eReportLocation getDestinationDSN()
        {
            // Advance is the result only when neither User nor Project is checked. User is checked
            // by default.
            eReportLocation strRL = eReportLocation.kAdvance;
            if (radioUser.Checked)
                strRL = eReportLocation.kUser;
            if (radioProject.Checked)
                strRL = eReportLocation.kProject;
            return strRL;
        }

        /// <summary>
        /// Button "Ok" has been clicked
        /// </summary>
        private void btnOk_Click(object sender, EventArgs e)
        {
            m_strTemplateName = txtValue.Text;
            // The trimmed name is checked against the chosen destination, where -1 means it is
            // free. On a duplicate the dialog stays open so the user can pick another name.
            if (-1 != BomDbAccess.templateNameExists(getDestinationDSN(), m_strTemplateName.Trim()))
            {
                MessageBox.Show("Template name already in use. Please select another name", "Warning");
                return;
            }
            // The name is stored trimmed only after the check passes, so the caller receives the
            // same name that was checked.
            m_strTemplateName = m_strTemplateName.Trim();

            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// Load form
        /// </summary>
        private void frmCloneTemplate_Load(object sender, EventArgs e)
        {
            // The Advance option is offered only when the caller allows it. It is set at load so
            // the flag applies after the designer layout.
            if (m_bAdvance)
            {
                radioAdvance.Enabled = true;
            }
            else
            {
                radioAdvance.Enabled = false;
            }
        }
    }
}
