/*
 * Dialog for editing a joint rule's parameter overrides through ActiveX controls. setJoint must
 * run first: it stores the rule, fills each control from an existing override or a default, sets
 * the check boxes from the override attributes, and disables input when read-only. After that,
 * each control's change event writes its current value back to the joint with SetOvrdJointParam.
 * Each check box writes the value together with a 1/0 attribute flag through
 * SetOvrdJointParamAttr. Paired parameters (Side1/Side2, Sec1/Sec2) share one control, so the
 * handlers always write the same value to both names.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ValsaVel;
using AstSTEELAUTOMATIONLib;
namespace CyvaBex
{
    public class DoubleSideClipAngleParametersDlg : Form
    {
        /// <summary>
        /// Rule whose Joint every handler casts to IStressModuleJoint; it stays null until setJoint
        /// assigns it, so no handler may run before that.
        /// </summary>
        private AstSTEELAUTOMATIONLib.INodeStressAppModule m_pCurSMRule;

        public DoubleSideClipAngleParametersDlg()
        {
            // InitializeComponent runs first so that the Icon and Text assigned below replace the
            // designer's values.
            InitializeComponent();
            // Get the Icon for this dialog from this module's file
            Icon = System.Drawing.Icon.ExtractAssociatedIcon(Assembly.GetExecutingAssembly().Location);
            // The title comes from the prompt lookup rather than the designer's fixed Text string.
            string sProtrude = DbUtils.getUPSPrompt(96354);
            Text = sProtrude;
        }

        // public methods //
        public void setJoint(INodeStressAppModule pVal, bool bReadOnly)
        {
            // Stored before anything else because every following line and every event handler
            // reads the rule through this field.
            m_pCurSMRule = pVal;

            // The clearance control gets the joint's units manager here, before its DoubleValue is
            // assigned further down.
            axClearance.Units = (ValsaVel.IUnitsManager)((IStressModuleJoint)m_pCurSMRule.Joint).Units;
            // One object slot is reused for every lookup; the casts expect string, double or int
            // exactly, so a stored value of another boxed type throws InvalidCastException.
            object var = null;
            // For each bolt property, an existing override wins; otherwise the default string or
            // double is fetched under its C401 key.
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsStandard", ref var)) axBolts.BoltStandard = (string)var;
            else axBolts.BoltStandard = Utils.getDefaultSTR("C401_Norm");
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsSet", ref var)) axBolts.BoltSet = (string)var;
            else axBolts.BoltSet = Utils.getDefaultSTR("C401_Garnitur");
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsMaterial", ref var)) axBolts.BoltMaterial = (string)var;
            else axBolts.BoltMaterial = Utils.getDefaultSTR("C401_Material");
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsDiameter", ref var)) axBolts.BoltDiameter = (double)var;
            else axBolts.BoltDiameter = Utils.getDefaultDBL("C401_Diameter");
            // With no override for a side, the combo is set to index 0.
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "LongLegSideSide1", ref var))
                axLongLegSide.comboIndex = (int)var;
            else
                axLongLegSide.comboIndex = 0;
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "LongLegSideSide2", ref var))
                axLongLegSide.comboIndex = (int)var;
            else
                axLongLegSide.comboIndex = 0;
            // The handlers store the index as the 0/1 flags WeldAtMain and WeldAtSec1/2.
            axConnectionType.comboIndex = (Utils.getOvrdJointParameter(m_pCurSMRule, "WeldAtMain", ref var) ? (int)var : 0)
                + 2 * (Utils.getOvrdJointParameter(m_pCurSMRule, "WeldAtSec1", ref var) ? (int)var : 0);
            // Stagger follows the same pattern: the override index if present, else 0.
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "StaggerSec1", ref var))
                axBoltStagger.comboIndex = (int)var;
            else
                axBoltStagger.comboIndex = 0;
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "StaggerSec2", ref var))
                axBoltStagger.comboIndex = (int)var;
            else
                axBoltStagger.comboIndex = 0;
            // Clearance falls back to 0 when the cut-back override is absent.
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "CutBackSide1", ref var))
                axClearance.DoubleValue = (Double)var;
            else
                axClearance.DoubleValue = 0;
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "CutBackSide2", ref var))
                axClearance.DoubleValue = (Double)var;
            else
                axClearance.DoubleValue = 0;

            // sync. the check boxes with the overrides //
            axCheckBolts.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "BoltsDiameter");
            // Assigning Checked raises CheckedChanged when the state actually changes, so these
            // lines can run the check-box handlers, which write the control values and attribute
            // back to the joint; this is why the controls are filled before this point.
            axCheckLongLegSide.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "LongLegSideSide1");
            axCheckLongLegSide.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "LongLegSideSide2");
            axCheckConnectionType.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "WeldAtMain");
            axCheckConnectionType.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "WeldAtSec1");
            axCheckConnectionType.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "WeldAtSec2");
            axCheckBoltStagger.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "StaggerSec1");
            axCheckBoltStagger.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "StaggerSec2");
            axCheckClearance.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "CutBackSide1");
            axCheckClearance.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "CutBackSide2");
            // if readonly disable all cotrols //
            foreach (Control c in this.Controls)
            {
                // Controls holds every top-level control including the Cancel button, so read-only
                // mode disables that too.
                c.Enabled = !bReadOnly;
            }
            axBolts.Enabled = !bReadOnly;
            axLongLegSide.Enabled = !bReadOnly;
            axConnectionType.Enabled = !bReadOnly;
            axBoltStagger.Enabled = !bReadOnly;
            axClearance.Enabled = !bReadOnly;
        }

        /// <summary>
        /// Any bolt event rewrites all four bolt parameters from the control, so standard,
        /// material, set and diameter are always stored together whichever one changed.
        /// </summary>
        private void axBolts_BoltDiameterChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
        }

        /// <summary>
        /// Same four writes as the diameter handler.
        /// </summary>
        private void axBolts_BoltMaterialChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
        }

        /// <summary>
        /// Same four writes as the diameter handler.
        /// </summary>
        private void axBolts_BoltSetChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
        }

        /// <summary>
        /// Same four writes as the diameter handler.
        /// </summary>
        private void axBolts_BoltStandardChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
        }

        /// <summary>
        /// One combo drives both sides, so both names receive the same index.
        /// </summary>
        private void axLongLegSide_SelChange(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axLongLegSide.comboIndex, "LongLegSideSide1");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axLongLegSide.comboIndex, "LongLegSideSide2");
        }

        /// <summary>
        /// Decodes the combo index into flags, the inverse of the sum used in setJoint: index 1
        /// gives WeldAtMain 1 and both secondaries 0, index 2 gives WeldAtMain 0 and both
        /// secondaries 1, index 3 gives all 1, index 0 gives all 0.
        /// </summary>
        private void axConnectionType_SelChange(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam((axConnectionType.comboIndex == 0 || axConnectionType.comboIndex == 2) ? 0 : 1, "WeldAtMain");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam((axConnectionType.comboIndex == 0 || axConnectionType.comboIndex == 1) ? 0 : 1, "WeldAtSec1");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam((axConnectionType.comboIndex == 0 || axConnectionType.comboIndex == 1) ? 0 : 1, "WeldAtSec2");
        }

        /// <summary>
        /// Both secondaries receive the same stagger index.
        /// </summary>
        private void axBoltStagger_SelChange(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBoltStagger.comboIndex, "StaggerSec1");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBoltStagger.comboIndex, "StaggerSec2");
        }

        /// <summary>
        /// The same clearance value is written for both sides.
        /// </summary>
        private void axClearance_ValueChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam((Double)axClearance.DoubleValue, "CutBackSide1");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam((Double)axClearance.DoubleValue, "CutBackSide2");
        }

        /// <summary>
        /// Writes the current bolt values first, then sets the attribute for all four names to 1
        /// when checked and 0 when unchecked.
        /// </summary>
        private void axCheckBolts_CheckedChanged(object sender, EventArgs e)
        {
            // Any exception is swallowed, so a failing call leaves the earlier writes in place and
            // skips the rest without telling the user.
            try
            {
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsDiameter", axCheckBolts.Checked ? 1 : 0);
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsStandard", axCheckBolts.Checked ? 1 : 0);
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsMaterial", axCheckBolts.Checked ? 1 : 0);
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsSet", axCheckBolts.Checked ? 1 : 0);
            }
            catch (Exception err) { }
        }

        private void axCheckLongLegSide_CheckedChanged(object sender, EventArgs e)
        {
            // Stores the shared index for both sides, then flags both with the check-box state;
            // errors are swallowed as in the bolt handler.
            try
            {
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axLongLegSide.comboIndex, "LongLegSideSide1");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axLongLegSide.comboIndex, "LongLegSideSide2");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("LongLegSideSide1", axCheckLongLegSide.Checked ? 1 : 0);
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("LongLegSideSide2", axCheckLongLegSide.Checked ? 1 : 0);
            }
            catch (Exception err) { }
        }

        /// <summary>
        /// Applies the same index-to-flag mapping as the selection handler, but with explicit
        /// branches, then sets all three attributes.
        /// </summary>
        private void axCheckConnectionType_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                // Index 0 means no welds; the final else covers index 3 and any other value by
                // setting all three flags to 1.
                if (axConnectionType.comboIndex == 0)
                {
                    ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(0, "WeldAtMain");
                    ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(0, "WeldAtSec1");
                    ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(0, "WeldAtSec2");
                }
                else if (axConnectionType.comboIndex == 1)
                {
                    ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(1, "WeldAtMain");
                    ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(0, "WeldAtSec1");
                    ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(0, "WeldAtSec2");
                }
                else if (axConnectionType.comboIndex == 2)
                {
                    ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(0, "WeldAtMain");
                    ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(1, "WeldAtSec1");
                    ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(1, "WeldAtSec2");
                }
                else
                {
                    ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(1, "WeldAtMain");
                    ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(1, "WeldAtSec1");
                    ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(1, "WeldAtSec2");
                }
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("WeldAtMain", axCheckConnectionType.Checked ? 1 : 0);
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("WeldAtSec1", axCheckConnectionType.Checked ? 1 : 0);
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("WeldAtSec2", axCheckConnectionType.Checked ? 1 : 0);
            }
            catch (Exception err) { }
        }

        /// <summary>
        /// Both secondaries get the same index and the same attribute.
        /// </summary>
        private void axCheckBoltStagger_CheckedChanged(object sender, EventArgs e)
        {
            // Errors from the joint calls are swallowed, so a partial write is possible.
            try
            {
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBoltStagger.comboIndex, "StaggerSec1");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBoltStagger.comboIndex, "StaggerSec2");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("StaggerSec1", axCheckBoltStagger.Checked ? 1 : 0);
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("StaggerSec2", axCheckBoltStagger.Checked ? 1 : 0);
            }
            catch (Exception err) { }
        }

        private void axCheckClearance_CheckedChanged(object sender, EventArgs e)
        {
            // Both cut-back values are written before either attribute is set; a failure stops the
            // sequence silently.
            try
            {
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam((Double)axClearance.DoubleValue, "CutBackSide1");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam((Double)axClearance.DoubleValue, "CutBackSide2");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("CutBackSide1", axCheckClearance.Checked ? 1 : 0);
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("CutBackSide2", axCheckClearance.Checked ? 1 : 0);
            }
            catch (Exception err) { }
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Managed components are released only on an explicit Dispose, not from finalization.
            if (disposing)
            {
                if ((components != null))
                {
                    components.Dispose();
                }
            }
            // The base form is always disposed, whatever the disposing flag.
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates the controls, loads each ActiveX control's saved state from the form resources,
        /// and subscribes every change handler above. Each ActiveX control is wrapped in
        /// BeginInit/EndInit so its state is applied as a whole.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DoubleSideClipAngleParametersDlg));
            this.axCheckClearance = new System.Windows.Forms.CheckBox();
            this.axCheckBoltStagger = new System.Windows.Forms.CheckBox();
            this.axCheckConnectionType = new System.Windows.Forms.CheckBox();
            this.axCheckLongLegSide = new System.Windows.Forms.CheckBox();
            this.axClearance = new AxASTCONTROLSLib.AxAstUnitControl();
            this.axBoltStagger = new AxASTCONTROLSLib.AxAstComboTableControl();
            this.axConnectionType = new AxASTCONTROLSLib.AxAstComboTableControl();
            this.axLongLegSide = new AxASTCONTROLSLib.AxAstComboTableControl();
            this.axCheckBolts = new System.Windows.Forms.CheckBox();
            this.axBolts = new AxASTCONTROLSLib.AxBoltStandards();
            this.button1 = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.axClearance)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axBoltStagger)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axConnectionType)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axLongLegSide)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axBolts)).BeginInit();
            this.SuspendLayout();
            // 
            // axCheckClearance
            // 
            this.axCheckClearance.AutoSize = true;
            this.axCheckClearance.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.axCheckClearance.Location = new System.Drawing.Point(316, 157);
            this.axCheckClearance.Name = "axCheckClearance";
            this.axCheckClearance.Size = new System.Drawing.Size(15, 14);
            this.axCheckClearance.TabIndex = 27;
            this.axCheckClearance.UseVisualStyleBackColor = true;
            this.axCheckClearance.CheckedChanged += new System.EventHandler(this.axCheckClearance_CheckedChanged);
            // 
            // axCheckBoltStagger
            // 
            this.axCheckBoltStagger.AutoSize = true;
            this.axCheckBoltStagger.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.axCheckBoltStagger.Location = new System.Drawing.Point(316, 135);
            this.axCheckBoltStagger.Name = "axCheckBoltStagger";
            this.axCheckBoltStagger.Size = new System.Drawing.Size(15, 14);
            this.axCheckBoltStagger.TabIndex = 26;
            this.axCheckBoltStagger.UseVisualStyleBackColor = true;
            this.axCheckBoltStagger.CheckedChanged += new System.EventHandler(this.axCheckBoltStagger_CheckedChanged);
            // 
            // axCheckConnectionType
            // 
            this.axCheckConnectionType.AutoSize = true;
            this.axCheckConnectionType.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.axCheckConnectionType.Location = new System.Drawing.Point(316, 115);
            this.axCheckConnectionType.Name = "axCheckConnectionType";
            this.axCheckConnectionType.Size = new System.Drawing.Size(15, 14);
            this.axCheckConnectionType.TabIndex = 25;
            this.axCheckConnectionType.UseVisualStyleBackColor = true;
            this.axCheckConnectionType.CheckedChanged += new System.EventHandler(this.axCheckConnectionType_CheckedChanged);
            // 
            // axCheckLongLegSide
            // 
            this.axCheckLongLegSide.AutoSize = true;
            this.axCheckLongLegSide.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.axCheckLongLegSide.Location = new System.Drawing.Point(316, 95);
            this.axCheckLongLegSide.Name = "axCheckLongLegSide";
            this.axCheckLongLegSide.Size = new System.Drawing.Size(15, 14);
            this.axCheckLongLegSide.TabIndex = 24;
            this.axCheckLongLegSide.UseVisualStyleBackColor = true;
            this.axCheckLongLegSide.CheckedChanged += new System.EventHandler(this.axCheckLongLegSide_CheckedChanged);
            // 
            // axClearance
            // 
            this.axClearance.Location = new System.Drawing.Point(12, 149);
            this.axClearance.Name = "axClearance";
            this.axClearance.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axClearance.OcxState")));
            this.axClearance.Size = new System.Drawing.Size(300, 22);
            this.axClearance.TabIndex = 23;
            this.axClearance.ValueChanged += new System.EventHandler(this.axClearance_ValueChanged);
            // 
            // axBoltStagger
            // 
            this.axBoltStagger.Location = new System.Drawing.Point(12, 128);
            this.axBoltStagger.Name = "axBoltStagger";
            this.axBoltStagger.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axBoltStagger.OcxState")));
            this.axBoltStagger.Size = new System.Drawing.Size(300, 21);
            this.axBoltStagger.TabIndex = 22;
            this.axBoltStagger.SelChange += new System.EventHandler(this.axBoltStagger_SelChange);
            // 
            // axConnectionType
            // 
            this.axConnectionType.Location = new System.Drawing.Point(12, 108);
            this.axConnectionType.Name = "axConnectionType";
            this.axConnectionType.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axConnectionType.OcxState")));
            this.axConnectionType.Size = new System.Drawing.Size(300, 21);
            this.axConnectionType.TabIndex = 21;
            this.axConnectionType.SelChange += new System.EventHandler(this.axConnectionType_SelChange);
            // 
            // axLongLegSide
            // 
            this.axLongLegSide.Location = new System.Drawing.Point(12, 88);
            this.axLongLegSide.Name = "axLongLegSide";
            this.axLongLegSide.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axLongLegSide.OcxState")));
            this.axLongLegSide.Size = new System.Drawing.Size(300, 21);
            this.axLongLegSide.TabIndex = 20;
            this.axLongLegSide.SelChange += new System.EventHandler(this.axLongLegSide_SelChange);
            // 
            // axCheckBolts
            // 
            this.axCheckBolts.AutoSize = true;
            this.axCheckBolts.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.axCheckBolts.Location = new System.Drawing.Point(316, 12);
            this.axCheckBolts.Name = "axCheckBolts";
            this.axCheckBolts.Size = new System.Drawing.Size(15, 14);
            this.axCheckBolts.TabIndex = 18;
            this.axCheckBolts.UseVisualStyleBackColor = true;
            this.axCheckBolts.CheckedChanged += new System.EventHandler(this.axCheckBolts_CheckedChanged);
            // 
            // axBolts
            // 
            this.axBolts.Location = new System.Drawing.Point(12, 12);
            this.axBolts.Name = "axBolts";
            this.axBolts.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axBolts.OcxState")));
            this.axBolts.Size = new System.Drawing.Size(300, 77);
            this.axBolts.TabIndex = 16;
            this.axBolts.BoltDiameterChanged += new System.EventHandler(this.axBolts_BoltDiameterChanged);
            this.axBolts.BoltStandardChanged += new System.EventHandler(this.axBolts_BoltStandardChanged);
            this.axBolts.BoltMaterialChanged += new System.EventHandler(this.axBolts_BoltMaterialChanged);
            this.axBolts.BoltSetChanged += new System.EventHandler(this.axBolts_BoltSetChanged);
            // 
            // button1
            // 
            this.button1.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.button1.Location = new System.Drawing.Point(180, 26);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(64, 19);
            this.button1.TabIndex = 28;
            this.button1.TabStop = false;
            this.button1.Text = "Cancel";
            this.button1.UseVisualStyleBackColor = true;
            // 
            // DoubleSideClipAngleParametersDlg
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.button1;
            this.ClientSize = new System.Drawing.Size(340, 222);
            this.Controls.Add(this.axCheckClearance);
            this.Controls.Add(this.axCheckBoltStagger);
            this.Controls.Add(this.axCheckConnectionType);
            this.Controls.Add(this.axCheckLongLegSide);
            this.Controls.Add(this.axClearance);
            this.Controls.Add(this.axBoltStagger);
            this.Controls.Add(this.axConnectionType);
            this.Controls.Add(this.axLongLegSide);
            this.Controls.Add(this.axCheckBolts);
            this.Controls.Add(this.axBolts);
            this.Controls.Add(this.button1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DoubleSideClipAngleParametersDlg";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Double Side Clip Angle Settings";
            ((System.ComponentModel.ISupportInitialize)(this.axClearance)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axBoltStagger)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axConnectionType)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axLongLegSide)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axBolts)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.CheckBox axCheckClearance;
        private System.Windows.Forms.CheckBox axCheckBoltStagger;
        private System.Windows.Forms.CheckBox axCheckConnectionType;
        private System.Windows.Forms.CheckBox axCheckLongLegSide;
        /// <summary>
        /// Unit-aware numeric input whose DoubleValue is the clearance written to both cut-back
        /// sides.
        /// </summary>
        private AxASTCONTROLSLib.AxAstUnitControl axClearance;
        private AxASTCONTROLSLib.AxAstComboTableControl axBoltStagger;
        /// <summary>
        /// Combo whose index encodes the weld flags as WeldAtMain plus twice the secondary flag.
        /// </summary>
        private AxASTCONTROLSLib.AxAstComboTableControl axConnectionType;
        private AxASTCONTROLSLib.AxAstComboTableControl axLongLegSide;
        private System.Windows.Forms.CheckBox axCheckBolts;
        private AxASTCONTROLSLib.AxBoltStandards axBolts;
        /// <summary>
        /// Cancel button registered as the form's CancelButton, so Escape closes the dialog with
        /// DialogResult.Cancel.
        /// </summary>
        private System.Windows.Forms.Button button1;
        #endregion
    }
}
