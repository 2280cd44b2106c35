/*
 * Edits the override parameters of a through-plate joint. setJoint loads the bolt set, the plate
 * side and plate type indices, and two cut-back lengths into the controls, taking each from the
 * joint's overrides or a fallback. Each control's change event then writes its value straight back
 * with SetOvrdJointParam. Each of the five checkboxes pairs with one group: toggling it rewrites
 * that group's current value and sets the override attribute of its keys to 1 or 0. Every handler
 * uses the joint reference stored by setJoint, and nothing reverts writes on Cancel.
 */
using System;
using System.Windows.Forms;
using System.Reflection;

namespace CyvaBex
{
    /// <summary>
    /// Dialog for a through-plate joint's bolt set, plate side, plate type and the cut backs on
    /// both secondary beams, written straight into the joint's override parameters.
    /// </summary>
    public class ThroughPlateParametersDlg : Form
    {
        private System.ComponentModel.IContainer components = null;
        private AstSTEELAUTOMATIONLib.INodeStressAppModule m_pCurSMRule;
        private AxASTCONTROLSLib.AxBoltStandards axBolts;
        private AxASTCONTROLSLib.AxAstComboTableControl axPlateSide;
        private AxASTCONTROLSLib.AxAstComboTableControl axPlateShape;
        private AxASTCONTROLSLib.AxAstUnitControl axCutBack1;
        private AxASTCONTROLSLib.AxAstUnitControl axCutBack2;
        private System.Windows.Forms.CheckBox axCheckBolts;
        private System.Windows.Forms.CheckBox axCheckPlateSide;
        private System.Windows.Forms.CheckBox axCheckPlateShape;
        private System.Windows.Forms.CheckBox axCheckCutBack1;
        private System.Windows.Forms.CheckBox axCheckCutBack2;
        private System.Windows.Forms.Button button1;

        public ThroughPlateParametersDlg()
        {
            InitializeComponent();
            Icon = System.Drawing.Icon.ExtractAssociatedIcon(Assembly.GetExecutingAssembly().Location);
            string sTitle = DbUtils.getUPSPrompt(96362);
            Text = sTitle;
        }

        /// <summary>
        /// Casts the module's Joint afresh on every access, and throws NullReferenceException if
        /// read before setJoint has stored a module.
        /// </summary>
        private AstSTEELAUTOMATIONLib.IStressModuleJoint Joint
        {
            get { return (AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint; }
        }

        public void setJoint(AstSTEELAUTOMATIONLib.INodeStressAppModule pVal, bool bReadOnly)
        {
            // Stored first: setting a control value below may raise a change event that uses it.
            m_pCurSMRule = pVal;
            // The two length controls get the joint's units manager before their DoubleValue is
            // assigned below.
            axCutBack1.Units = (ValsaVel.IUnitsManager)Joint.Units;
            axCutBack2.Units = (ValsaVel.IUnitsManager)Joint.Units;
            // One variable is shared by every lookup, and each ternary reads it only after its own
            // lookup returned true. A stored value must box exactly the string, double or int its
            // cast expects, or unboxing throws InvalidCastException.
            object value = null;
            axBolts.BoltStandard = Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsStandard", ref value) ? (string)value : Utils.getDefaultSTR("C401_Norm");
            axBolts.BoltSet = Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsSet", ref value) ? (string)value : Utils.getDefaultSTR("C401_Garnitur");
            axBolts.BoltMaterial = Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsMaterial", ref value) ? (string)value : Utils.getDefaultSTR("C401_Material");
            axBolts.BoltDiameter = Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsDiameter", ref value) ? (double)value : Utils.getDefaultDBL("C401_Diameter");
            // With no override, the side and type combos fall back to index 0 and both cut backs
            // to 10.0.
            axPlateSide.comboIndex = Utils.getOvrdJointParameter(m_pCurSMRule, "ChangeSide", ref value) ? (int)value : 0;
            axPlateShape.comboIndex = Utils.getOvrdJointParameter(m_pCurSMRule, "PlateType", ref value) ? (int)value : 0;
            axCutBack1.DoubleValue = Utils.getOvrdJointParameter(m_pCurSMRule, "CutBack1", ref value) ? (double)value : 10.0;
            axCutBack2.DoubleValue = Utils.getOvrdJointParameter(m_pCurSMRule, "CutBack2", ref value) ? (double)value : 10.0;
            // Setting Checked raises CheckedChanged, which writes the values back, so this comes last.
            axCheckBolts.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "BoltsDiameter");
            // CheckedChanged fires only when the state actually changes, so a flag that already
            // matches the box's current state writes nothing back.
            axCheckPlateSide.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "ChangeSide");
            axCheckPlateShape.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "PlateType");
            axCheckCutBack1.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "CutBack1");
            axCheckCutBack2.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "CutBack2");
            // Covers direct children only: five value controls, five checkboxes and the Cancel
            // button.
            foreach (Control c in Controls)
                c.Enabled = !bReadOnly;
        }

        /// <summary>
        /// A change to any one bolt property writes all four.
        /// </summary>
        private void axBolts_Changed(object sender, EventArgs e)
        {
            Joint.SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
            Joint.SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
            Joint.SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
            Joint.SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
        }
        private void axPlateSide_SelChange(object sender, EventArgs e)
        {
            // Stores the selected index rather than its text, which is the same int that setJoint
            // reads back under ChangeSide.
            Joint.SetOvrdJointParam(axPlateSide.comboIndex, "ChangeSide");
        }
        private void axPlateShape_SelChange(object sender, EventArgs e)
        {
            Joint.SetOvrdJointParam(axPlateShape.comboIndex, "PlateType");
        }
        private void axCutBack1_ValueChanged(object sender, EventArgs e)
        {
            Joint.SetOvrdJointParam((double)axCutBack1.DoubleValue, "CutBack1");
        }
        private void axCutBack2_ValueChanged(object sender, EventArgs e)
        {
            Joint.SetOvrdJointParam((double)axCutBack2.DoubleValue, "CutBack2");
        }

        /// <summary>
        /// The value is written first, then the flag is set to 1 when checked and 0 when not.
        /// </summary>
        private void axCheckBolts_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                // The bolt values are written before the flags; an exception anywhere in the block
                // skips the remaining writes without notice.
                axBolts_Changed(sender, e);
                // setJoint reads the flag back from BoltsDiameter alone, but it is written to all
                // four bolt keys. For example, checking the box sets 1 on BoltsDiameter,
                // BoltsStandard, BoltsMaterial and BoltsSet.
                foreach (string key in new string[] { "BoltsDiameter", "BoltsStandard", "BoltsMaterial", "BoltsSet" })
                    Joint.SetOvrdJointParamAttr(key, axCheckBolts.Checked ? 1 : 0);
            }
            catch (Exception)
            {
            }
        }
        private void axCheckPlateSide_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                axPlateSide_SelChange(sender, e);
                Joint.SetOvrdJointParamAttr("ChangeSide", axCheckPlateSide.Checked ? 1 : 0);
            }
            catch (Exception)
            {
            }
        }
        private void axCheckPlateShape_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                axPlateShape_SelChange(sender, e);
                Joint.SetOvrdJointParamAttr("PlateType", axCheckPlateShape.Checked ? 1 : 0);
            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// Each cut-back checkbox covers a single key, so CutBack1 and CutBack2 can carry different
        /// flags.
        /// </summary>
        private void axCheckCutBack1_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                axCutBack1_ValueChanged(sender, e);
                Joint.SetOvrdJointParamAttr("CutBack1", axCheckCutBack1.Checked ? 1 : 0);
            }
            catch (Exception)
            {
            }
        }
        private void axCheckCutBack2_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                axCutBack2_ValueChanged(sender, e);
                Joint.SetOvrdJointParamAttr("CutBack2", axCheckCutBack2.Checked ? 1 : 0);
            }
            catch (Exception)
            {
            }
        }

        protected override void Dispose(bool disposing)
        {
            // InitializeComponent never assigns components, so in practice only the base disposal
            // does work.
            if (disposing && (components != null))
                components.Dispose();
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Handlers are attached here, in the constructor, so every event they receive relies on
        /// setJoint having stored the joint. Cancel only closes the dialog, and writes already made
        /// stay in the joint.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ThroughPlateParametersDlg));
            this.axBolts = new AxASTCONTROLSLib.AxBoltStandards();
            this.axPlateSide = new AxASTCONTROLSLib.AxAstComboTableControl();
            this.axPlateShape = new AxASTCONTROLSLib.AxAstComboTableControl();
            this.axCutBack1 = new AxASTCONTROLSLib.AxAstUnitControl();
            this.axCutBack2 = new AxASTCONTROLSLib.AxAstUnitControl();
            this.axCheckBolts = new System.Windows.Forms.CheckBox();
            this.axCheckPlateSide = new System.Windows.Forms.CheckBox();
            this.axCheckPlateShape = new System.Windows.Forms.CheckBox();
            this.axCheckCutBack1 = new System.Windows.Forms.CheckBox();
            this.axCheckCutBack2 = new System.Windows.Forms.CheckBox();
            this.button1 = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.axBolts)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axPlateSide)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axPlateShape)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axCutBack1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axCutBack2)).BeginInit();
            this.SuspendLayout();
            resources.ApplyResources(this.axBolts, "axBolts");
            this.axBolts.Name = "axBolts";
            this.axBolts.BoltDiameterChanged += new System.EventHandler(this.axBolts_Changed);
            this.axBolts.BoltStandardChanged += new System.EventHandler(this.axBolts_Changed);
            this.axBolts.BoltMaterialChanged += new System.EventHandler(this.axBolts_Changed);
            this.axBolts.BoltSetChanged += new System.EventHandler(this.axBolts_Changed);
            resources.ApplyResources(this.axPlateSide, "axPlateSide");
            this.axPlateSide.Name = "axPlateSide";
            this.axPlateSide.SelChange += new System.EventHandler(this.axPlateSide_SelChange);
            resources.ApplyResources(this.axPlateShape, "axPlateShape");
            this.axPlateShape.Name = "axPlateShape";
            this.axPlateShape.SelChange += new System.EventHandler(this.axPlateShape_SelChange);
            resources.ApplyResources(this.axCutBack1, "axCutBack1");
            this.axCutBack1.Name = "axCutBack1";
            this.axCutBack1.ValueChanged += new System.EventHandler(this.axCutBack1_ValueChanged);
            resources.ApplyResources(this.axCutBack2, "axCutBack2");
            this.axCutBack2.Name = "axCutBack2";
            this.axCutBack2.ValueChanged += new System.EventHandler(this.axCutBack2_ValueChanged);
            resources.ApplyResources(this.axCheckBolts, "axCheckBolts");
            this.axCheckBolts.Name = "axCheckBolts";
            this.axCheckBolts.CheckedChanged += new System.EventHandler(this.axCheckBolts_CheckedChanged);
            resources.ApplyResources(this.axCheckPlateSide, "axCheckPlateSide");
            this.axCheckPlateSide.Name = "axCheckPlateSide";
            this.axCheckPlateSide.CheckedChanged += new System.EventHandler(this.axCheckPlateSide_CheckedChanged);
            resources.ApplyResources(this.axCheckPlateShape, "axCheckPlateShape");
            this.axCheckPlateShape.Name = "axCheckPlateShape";
            this.axCheckPlateShape.CheckedChanged += new System.EventHandler(this.axCheckPlateShape_CheckedChanged);
            resources.ApplyResources(this.axCheckCutBack1, "axCheckCutBack1");
            this.axCheckCutBack1.Name = "axCheckCutBack1";
            this.axCheckCutBack1.CheckedChanged += new System.EventHandler(this.axCheckCutBack1_CheckedChanged);
            resources.ApplyResources(this.axCheckCutBack2, "axCheckCutBack2");
            this.axCheckCutBack2.Name = "axCheckCutBack2";
            this.axCheckCutBack2.CheckedChanged += new System.EventHandler(this.axCheckCutBack2_CheckedChanged);
            this.button1.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.button1, "button1");
            this.button1.Name = "button1";
            this.button1.TabStop = false;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.button1;
            this.Controls.Add(this.axCheckCutBack2);
            this.Controls.Add(this.axCheckCutBack1);
            this.Controls.Add(this.axCheckPlateShape);
            this.Controls.Add(this.axCheckPlateSide);
            this.Controls.Add(this.axCheckBolts);
            this.Controls.Add(this.axCutBack2);
            this.Controls.Add(this.axCutBack1);
            this.Controls.Add(this.axPlateShape);
            this.Controls.Add(this.axPlateSide);
            this.Controls.Add(this.axBolts);
            this.Controls.Add(this.button1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ThroughPlateParametersDlg";
            this.ShowInTaskbar = false;
            ((System.ComponentModel.ISupportInitialize)(this.axBolts)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axPlateSide)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axPlateShape)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axCutBack1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axCutBack2)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
