using System;
using System.Linq;
using System.ComponentModel;
using System.Windows.Forms;

namespace CyvaBex
{
    public partial class SpliceJointParametersDlg : Form
    {
        AstSTEELAUTOMATIONLib.INodeStressAppModule m_pCurSMRule;

        public SpliceJointParametersDlg()
        {
            InitializeComponent();

            // Get the application icon
            this.Icon = System.Drawing.Icon.ExtractAssociatedIcon(System.Reflection.Assembly.GetExecutingAssembly().Location);

            // Obtain captions from the UPS and update the form
            string sTitle = DbUtils.getUPSPrompt(96361);
            Text = sTitle;
        }

        // This method sets the joint window with joint parameters
        public void setJoint(AstSTEELAUTOMATIONLib.INodeStressAppModule pVal, bool bReadOnly)
        {
            m_pCurSMRule = pVal;

            axClearance.Units = (ValsaVel.IUnitsManager)((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).Units;

            object v1 = null;

            #region Load joint value

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "WebBoltsStandard", ref v1) == true)
                axBolts.BoltStandard = (string)v1;
            else
                axBolts.BoltStandard = Utils.getDefaultSTR("C401_Norm");

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "WebBoltsSet", ref v1) == true)
                axBolts.BoltSet = (string)v1;
            else
                axBolts.BoltSet = Utils.getDefaultSTR("C401_Garnitur");

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "WebBoltsMaterial", ref v1) == true)
                axBolts.BoltMaterial = (string)v1;
            else
                axBolts.BoltMaterial = Utils.getDefaultSTR("C401_Material");

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "WebBoltsDiameter", ref v1) == true)
                axBolts.BoltDiameter = (double)v1;
            else
                axBolts.BoltDiameter = Utils.getDefaultDBL("C401_Diameter");

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "TypeOfSplice", ref v1) == true)
                axSpliceType.comboIndex = (int)(v1) - 1;
            else
                axSpliceType.comboIndex = 0;

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "WebPlateConnectionType", ref v1) == true)
                axConnectionType.comboIndex = (int)(v1);
            else
                axConnectionType.comboIndex = 0;

            object v2 = null;
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "GapTo1stBeam", ref v1) == true
                && Utils.getOvrdJointParameter(m_pCurSMRule, "GapTo2ndBeam", ref v2) == true)
                axClearance.DoubleValue = (double)v1 + (double)v2;
            else
                axClearance.DoubleValue = 0;

            #endregion

            #region Check override attributes, enable/disable override value

            axCheckBolts.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "WebBoltsDiameter");
            axCheckSpliceType.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "TypeOfSplice");
            axCheckConnectionType.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "WebPlateConnectionType");
            axCheckClearance.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "GapTo1stBeam");

            foreach (Control cCtrl in this.Controls)
            {
                cCtrl.Enabled = !bReadOnly; 
            }         
                    
            axBolts.Enabled = !bReadOnly;
            axSpliceType.Enabled = !bReadOnly;
            axConnectionType.Enabled = !bReadOnly;
            axClearance.Enabled = !bReadOnly;

            #endregion

        }

        // Dialog box did not set up the attribute YES/NO when SetOvrdJointParam
        #region Override Value event handler and set override attributes

        private void axBolts_BoltDiameterChanged(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "WebBoltsStandard");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "WebBoltsMaterial");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "WebBoltsSet");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "WebBoltsDiameter");

            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "FlangeBoltsStandardTop");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "FlangeBoltsMaterialTop");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "FlangeBoltsSetTop");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "FlangeBoltsDiameterTop");

            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "FlangeBoltsStandardBottom");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "FlangeBoltsMaterialBottom");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "FlangeBoltsSetBottom");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "FlangeBoltsDiameterBottom");

        }

        private void axBolts_BoltMaterialChanged(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "WebBoltsStandard");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "WebBoltsMaterial");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "WebBoltsSet");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "WebBoltsDiameter");

            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "FlangeBoltsStandardTop");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "FlangeBoltsMaterialTop");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "FlangeBoltsSetTop");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "FlangeBoltsDiameterTop");

            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "FlangeBoltsStandardBottom");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "FlangeBoltsMaterialBottom");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "FlangeBoltsSetBottom");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "FlangeBoltsDiameterBottom");
        }

        private void axBolts_BoltSetChanged(object sender, EventArgs e)
        {

            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "WebBoltsStandard");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "WebBoltsMaterial");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "WebBoltsSet");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "WebBoltsDiameter");

            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "FlangeBoltsStandardTop");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "FlangeBoltsMaterialTop");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "FlangeBoltsSetTop");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "FlangeBoltsDiameterTop");

            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "FlangeBoltsStandardBottom");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "FlangeBoltsMaterialBottom");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "FlangeBoltsSetBottom");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "FlangeBoltsDiameterBottom");

        }

        private void axBolts_BoltStandardChanged(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "WebBoltsStandard");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "WebBoltsMaterial");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "WebBoltsSet");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "WebBoltsDiameter");

            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "FlangeBoltsStandardTop");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "FlangeBoltsMaterialTop");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "FlangeBoltsSetTop");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "FlangeBoltsDiameterTop");

            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "FlangeBoltsStandardBottom");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "FlangeBoltsMaterialBottom");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "FlangeBoltsSetBottom");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "FlangeBoltsDiameterBottom");
        }

        private void axSpliceType_SelChanged(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axSpliceType.comboIndex + 1, "TypeOfSplice");
        }

        private void axConnectionType_SelChange(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axConnectionType.comboIndex, "WebPlateConnectionType");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axConnectionType.comboIndex, "FlangePlateConnectionTypeTop");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axConnectionType.comboIndex, "FlangePlateConnectionTypeBottom");
        }

        private void axClearance_ValueChanged(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axClearance.DoubleValue / 2, "GapTo1stBeam");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axClearance.DoubleValue / 2, "GapTo2ndBeam");
        }

        private void axCheckBolts_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "WebBoltsStandard");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "WebBoltsMaterial");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "WebBoltsSet");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "WebBoltsDiameter");

                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "FlangeBoltsStandardTop");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "FlangeBoltsMaterialTop");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "FlangeBoltsSetTop");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "FlangeBoltsDiameterTop");

                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "FlangeBoltsStandardBottom");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "FlangeBoltsMaterialBottom");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "FlangeBoltsSetBottom");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "FlangeBoltsDiameterBottom");

                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("WebBoltsStandard", axCheckBolts.Checked ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("WebBoltsMaterial", axCheckBolts.Checked ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("WebBoltsSet", axCheckBolts.Checked ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("WebBoltsDiameter", axCheckBolts.Checked ? 1 : 0);

                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("FlangeBoltsStandardTop", axCheckBolts.Checked ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("FlangeBoltsMaterialTop", axCheckBolts.Checked ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("FlangeBoltsSetTop", axCheckBolts.Checked ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("FlangeBoltsDiameterTop", axCheckBolts.Checked ? 1 : 0);

                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("FlangeBoltsStandardBottom", axCheckBolts.Checked ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("FlangeBoltsMaterialBottom", axCheckBolts.Checked ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("FlangeBoltsSetBottom", axCheckBolts.Checked ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("FlangeBoltsDiameterBottom", axCheckBolts.Checked ? 1 : 0);
            }
            catch (Exception)
            { }
        }

        private void axCheckSpliceType_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axSpliceType.comboIndex + 1, "TypeOfSplice");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("TypeOfSplice", axCheckSpliceType.Checked ? 1 : 0);
            }
            catch (Exception)
            { }
        }

        private void axCheckConnectionType_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axConnectionType.comboIndex, "WebPlateConnectionType");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axConnectionType.comboIndex, "FlangePlateConnectionTypeTop");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axConnectionType.comboIndex, "FlangePlateConnectionTypeBottom");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("WebPlateConnectionType", axCheckConnectionType.Checked ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("FlangePlateConnectionTypeTop", axCheckConnectionType.Checked ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("FlangePlateConnectionTypeBottom", axCheckConnectionType.Checked ? 1 : 0);
            }
            catch (Exception)
            { }

        }

        private void axCheckClearance_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axClearance.DoubleValue / 2, "GapTo1stBeam");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axClearance.DoubleValue / 2, "GapTo2ndBeam");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("GapTo1stBeam", axCheckClearance.Checked ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("GapTo2ndBeam", axCheckClearance.Checked ? 1 : 0);
            }
            catch (Exception)
            { }

        }


        #endregion

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SpliceJointParametersDlg));
            this.axCheckClearance = new System.Windows.Forms.CheckBox();
            this.axCheckConnectionType = new System.Windows.Forms.CheckBox();
            this.axCheckSpliceType = new System.Windows.Forms.CheckBox();
            this.axCheckBolts = new System.Windows.Forms.CheckBox();
            this.axClearance = new AxASTCONTROLSLib.AxAstUnitControl();
            this.axConnectionType = new AxASTCONTROLSLib.AxAstComboTableControl();
            this.axSpliceType = new AxASTCONTROLSLib.AxAstComboTableControl();
            this.axBolts = new AxASTCONTROLSLib.AxBoltStandards();
            this.button1 = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.axClearance)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axConnectionType)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axSpliceType)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axBolts)).BeginInit();
            this.SuspendLayout();
            // 
            // axCheckClearance
            // 
            resources.ApplyResources(this.axCheckClearance, "axCheckClearance");
            this.axCheckClearance.Name = "axCheckClearance";
            this.axCheckClearance.UseVisualStyleBackColor = true;
            this.axCheckClearance.CheckedChanged += new System.EventHandler(this.axCheckClearance_CheckedChanged);
            // 
            // axCheckConnectionType
            // 
            resources.ApplyResources(this.axCheckConnectionType, "axCheckConnectionType");
            this.axCheckConnectionType.Name = "axCheckConnectionType";
            this.axCheckConnectionType.UseVisualStyleBackColor = true;
            this.axCheckConnectionType.CheckedChanged += new System.EventHandler(this.axCheckConnectionType_CheckedChanged);
            // 
            // axCheckSpliceType
            // 
            resources.ApplyResources(this.axCheckSpliceType, "axCheckSpliceType");
            this.axCheckSpliceType.Name = "axCheckSpliceType";
            this.axCheckSpliceType.UseVisualStyleBackColor = true;
            this.axCheckSpliceType.CheckedChanged += new System.EventHandler(this.axCheckSpliceType_CheckedChanged);
            // 
            // axCheckBolts
            // 
            resources.ApplyResources(this.axCheckBolts, "axCheckBolts");
            this.axCheckBolts.Name = "axCheckBolts";
            this.axCheckBolts.UseVisualStyleBackColor = true;
            this.axCheckBolts.CheckedChanged += new System.EventHandler(this.axCheckBolts_CheckedChanged);
            // 
            // axClearance
            // 
            resources.ApplyResources(this.axClearance, "axClearance");
            this.axClearance.Name = "axClearance";
            this.axClearance.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axClearance.OcxState")));
            this.axClearance.ValueChanged += new System.EventHandler(this.axClearance_ValueChanged);
            // 
            // axConnectionType
            // 
            resources.ApplyResources(this.axConnectionType, "axConnectionType");
            this.axConnectionType.Name = "axConnectionType";
            this.axConnectionType.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axConnectionType.OcxState")));
            this.axConnectionType.SelChange += new System.EventHandler(this.axConnectionType_SelChange);
            // 
            // axSpliceType
            // 
            resources.ApplyResources(this.axSpliceType, "axSpliceType");
            this.axSpliceType.Name = "axSpliceType";
            this.axSpliceType.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axSpliceType.OcxState")));
            this.axSpliceType.SelChange += new System.EventHandler(this.axSpliceType_SelChanged);
            // 
            // axBolts
            // 
            resources.ApplyResources(this.axBolts, "axBolts");
            this.axBolts.Name = "axBolts";
            this.axBolts.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axBolts.OcxState")));
            this.axBolts.BoltDiameterChanged += new System.EventHandler(this.axBolts_BoltDiameterChanged);
            this.axBolts.BoltStandardChanged += new System.EventHandler(this.axBolts_BoltStandardChanged);
            this.axBolts.BoltMaterialChanged += new System.EventHandler(this.axBolts_BoltMaterialChanged);
            this.axBolts.BoltSetChanged += new System.EventHandler(this.axBolts_BoltSetChanged);
            // 
            // button1
            // 
            resources.ApplyResources(this.button1, "button1");
            this.button1.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.button1.Name = "button1";
            this.button1.TabStop = false;
            this.button1.UseVisualStyleBackColor = true;
            // 
            // SpliceJointParametersDlg
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.axCheckClearance);
            this.Controls.Add(this.axCheckConnectionType);
            this.Controls.Add(this.axCheckSpliceType);
            this.Controls.Add(this.axCheckBolts);
            this.Controls.Add(this.axClearance);
            this.Controls.Add(this.axConnectionType);
            this.Controls.Add(this.axSpliceType);
            this.Controls.Add(this.axBolts);
            this.Controls.Add(this.button1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SpliceJointParametersDlg";
            this.ShowInTaskbar = false;
            ((System.ComponentModel.ISupportInitialize)(this.axClearance)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axConnectionType)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axSpliceType)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axBolts)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.CheckBox axCheckClearance;
        private System.Windows.Forms.CheckBox axCheckConnectionType;
        private System.Windows.Forms.CheckBox axCheckSpliceType;
        private System.Windows.Forms.CheckBox axCheckBolts;
        private AxASTCONTROLSLib.AxAstUnitControl axClearance;
        private AxASTCONTROLSLib.AxAstComboTableControl axConnectionType;
        private AxASTCONTROLSLib.AxAstComboTableControl axSpliceType;
        private AxASTCONTROLSLib.AxBoltStandards axBolts;
        private System.Windows.Forms.Button button1;
    }

}
