/*
 * Shows a modal dialog that edits one joint override, the gap stored under "GapBetMems", together
 * with its on/off attribute. setJoint must run before ShowDialog: it keeps the module, gives the
 * unit control the joint's units, and loads the current value and attribute. After that, each edit
 * in either control is written straight to the joint. There is no OK step, and closing with the
 * cancel button keeps whatever was already written.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using AstSTEELAUTOMATIONLib;
using System.Windows.Forms;
namespace CyvaBex
{
    public class FitterJointParametersDlg : System.Windows.Forms.Form
    {
        /// <summary>
        /// Module whose Joint every handler reads and writes; it is null until setJoint runs.
        /// </summary>
        private AstSTEELAUTOMATIONLib.INodeStressAppModule m_pCurSMRule;
        private System.Windows.Forms.CheckBox axCheckGap;
        private System.Windows.Forms.Button button1;
        private AxASTCONTROLSLib.AxAstUnitControl axGap;
        private System.ComponentModel.IContainer components;

        public FitterJointParametersDlg()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
			this.Icon = System.Drawing.Icon.ExtractAssociatedIcon(System.Reflection.Assembly.GetExecutingAssembly().Location);
            //Get propname from upm
            string strPropName;
            // The title comes from a prompt lookup rather than from the form's resources.
            strPropName = DbUtils.getUPSPrompt(96356);
            this.Text = strPropName;
        }

        public void setJoint(AstSTEELAUTOMATIONLib.INodeStressAppModule pVal, bool bReadOnly)
        {
            // Assigned first because loading the checkbox below can raise CheckedChanged, whose
            // handler uses this module.
            m_pCurSMRule = pVal;
            axGap.Units = (ValsaVel.IUnitsManager)((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).Units;
            object val = null;
            // When no override is stored, the field starts at 0.0.
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "GapBetMems", ref val))
                axGap.DoubleValue = (double)val;
            else
                axGap.DoubleValue = 0.0;
            // Changing Checked raises CheckedChanged, which writes the current gap and the
            // attribute back to the joint, so axGap must already hold its loaded value here.
            axCheckGap.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "GapBetMems");

            // In read-only mode every control on the form is disabled, the cancel button included.
            foreach (System.Windows.Forms.Control ctl in this.Controls)
            {
                ctl.Enabled = !bReadOnly;
            }
            axGap.Enabled = !bReadOnly;

        }
        /// <summary>
        /// Every value change is written at once; nothing is held back until the dialog closes.
        /// </summary>
        private void axGap_ValueChanged(object sender, System.EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axGap.DoubleValue, "GapBetMems");
        }

        /// <summary>
        /// Writes the value first and then the attribute as 1 or 0. Exceptions are swallowed, so if
        /// the second call fails the value may be saved without the attribute, and the user sees no
        /// error.
        /// </summary>
        private void axCheckGap_CheckedChanged(object sender, System.EventArgs e)
        {
            //serves as OK button also
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axGap.DoubleValue, "GapBetMems");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("GapBetMems", axCheckGap.Checked == true ? 1 : 0); //Saves joint settings
            }
            catch (Exception)
            {
                return;
            }
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Child components are released only on an explicit Dispose, not from the finalizer.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FitterJointParametersDlg));
            this.axCheckGap = new System.Windows.Forms.CheckBox();
            this.button1 = new System.Windows.Forms.Button();
            this.axGap = new AxASTCONTROLSLib.AxAstUnitControl();
            ((System.ComponentModel.ISupportInitialize)(this.axGap)).BeginInit();
            this.SuspendLayout();
            // 
            // axCheckGap
            // 
            resources.ApplyResources(this.axCheckGap, "axCheckGap");
            this.axCheckGap.Name = "axCheckGap";
            this.axCheckGap.UseVisualStyleBackColor = true;
            this.axCheckGap.CheckedChanged += new System.EventHandler(this.axCheckGap_CheckedChanged);
            // 
            // button1
            // 
            this.button1.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.button1, "button1");
            this.button1.Name = "button1";
            this.button1.TabStop = false;
            this.button1.UseVisualStyleBackColor = true;
            // 
            // axGap
            // 
            resources.ApplyResources(this.axGap, "axGap");
            this.axGap.Name = "axGap";
            this.axGap.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axGap.OcxState")));
            this.axGap.ValueChanged += new System.EventHandler(this.axGap_ValueChanged);
            // 
            // FitterJointParametersDlg
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.button1;
            this.Controls.Add(this.axGap);
            this.Controls.Add(this.button1);
            this.Controls.Add(this.axCheckGap);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FitterJointParametersDlg";
            this.ShowInTaskbar = false;
            ((System.ComponentModel.ISupportInitialize)(this.axGap)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }
}
