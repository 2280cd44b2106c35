using System;
using System.Drawing;
using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;

namespace EC3JointDesign
{
    /// <summary>
    /// The settings page of the EC3 design modules: the bolt thread condition (shear plane through the
    /// threaded or the unthreaded part of the bolt) and the format of the detailed report. Both are
    /// stored as module data of the joint ("BoltThreadCondition", "ReportFormat") as indices of the lists.
    /// </summary>
    public class SettingsDlg : UserControl
    {
        /// <summary>
        /// The module whose joint holds the settings shown here; set by setJoint.
        /// </summary>
        INodeStressAppModule m_pCurSMRule;

        public SettingsDlg()
        {
            InitializeComponent();
            this.Visible = false;

            // The joint stores the selected index: the order of the items fixes what each stored number means
            // (eBoltThreadCondition, and 0 = RTF, 1 = HTML as the modules read it).
            cbBoltThreadCond.Items.Add(eBoltThreadCondition.Threaded.ToString());
            cbBoltThreadCond.Items.Add(eBoltThreadCondition.Unthreaded.ToString());
            cbReportFormat.Items.Add("RTF");
            cbReportFormat.Items.Add("HTML");
        }

        /// <summary>
        /// Called to initialize a newly created dialog
        /// </summary>
        public void setJoint(INodeStressAppModule pVal)
        {
            m_pCurSMRule = pVal;
            StressModuleJoint joint = m_pCurSMRule.Joint;

            // The handlers write the selection back, so a value that was never stored is stored now.
            cbBoltThreadCond.SelectedIndex = (int)Utils.getJointNSAModuleSpecificData(joint, m_pCurSMRule, "BoltThreadCondition", 0);
            cbReportFormat.SelectedIndex = (int)Utils.getJointNSAModuleSpecificData(joint, m_pCurSMRule, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));

            lblBoltThreadCondition.Text = DbUtils.getUPSPrompt(41172);
            lblReportFormat.Text = DbUtils.getUPSPrompt(88150);
        }

        private void cbBoltThreadCond_SelectedIndexChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, cbBoltThreadCond.SelectedIndex, "BoltThreadCondition");
        }

        private void cbReportFormat_SelectedIndexChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, cbReportFormat.SelectedIndex, "ReportFormat");
        }

        private void InitializeComponent()
        {
            this.lblBoltThreadCondition = new Label();
            this.cbBoltThreadCond = new ComboBox();
            this.lblReportFormat = new Label();
            this.cbReportFormat = new ComboBox();
            this.SuspendLayout();

            this.lblBoltThreadCondition.Location = new Point(12, 15);
            this.lblBoltThreadCondition.Size = new Size(160, 20);
            this.cbBoltThreadCond.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cbBoltThreadCond.Location = new Point(180, 12);
            this.cbBoltThreadCond.Size = new Size(140, 21);
            this.cbBoltThreadCond.Name = "cbBoltThreadCond";
            this.cbBoltThreadCond.SelectedIndexChanged += new EventHandler(this.cbBoltThreadCond_SelectedIndexChanged);

            this.lblReportFormat.Location = new Point(12, 45);
            this.lblReportFormat.Size = new Size(160, 20);
            this.cbReportFormat.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cbReportFormat.Location = new Point(180, 42);
            this.cbReportFormat.Size = new Size(140, 21);
            this.cbReportFormat.Name = "cbReportFormat";
            this.cbReportFormat.SelectedIndexChanged += new EventHandler(this.cbReportFormat_SelectedIndexChanged);

            this.BackColor = SystemColors.ControlLightLight;
            this.Controls.Add(this.lblBoltThreadCondition);
            this.Controls.Add(this.cbBoltThreadCond);
            this.Controls.Add(this.lblReportFormat);
            this.Controls.Add(this.cbReportFormat);
            this.Name = "SettingsDlg";
            this.Size = new Size(340, 80);
            this.ResumeLayout(false);
        }

        private Label lblBoltThreadCondition;
        private ComboBox cbBoltThreadCond;
        private Label lblReportFormat;
        private ComboBox cbReportFormat;
    }
}
