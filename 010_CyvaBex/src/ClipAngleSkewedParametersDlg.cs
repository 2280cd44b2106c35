/*
 * A modal dialog that edits the override parameters of a stress-module joint for a skewed
 * clip-angle connection. The caller must call setJoint before the user can act, because every
 * event handler reaches the joint through the m_pCurSMRule field it stores. setJoint loads each
 * parameter into its control, uses a default when no override exists, restores the check boxes
 * from the override attributes and applies the read-only flag. After that, each value control
 * writes straight back to the joint. Each check box rewrites its values and then sets the matching
 * override attribute to 1 or 0.
 */
using System;
using System.Windows.Forms;

namespace CyvaBex
{
    /// <summary>
    /// Summary description for ClipAngleSkewedParametersDlg.
    /// </summary>
    public class ClipAngleSkewedParametersDlg : System.Windows.Forms.Form
    {
        /// <summary>
        /// The rule whose joint is being edited. setJoint assigns it, and every handler reads it
        /// and casts its Joint to IStressModuleJoint to read or write override parameters.
        /// </summary>
        private AstSTEELAUTOMATIONLib.INodeStressAppModule m_pCurSMRule;
    #region Windows Form Designer generated code
        /// <summary>
        /// The designer container. InitializeComponent never assigns it, so it stays null and
        /// Dispose skips it.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Builds the controls, then replaces the designer icon and caption. Nothing is bound to a
        /// joint until setJoint runs.
        /// </summary>
        public ClipAngleSkewedParametersDlg()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            // Replace this icon with the add-in icon
            Icon = System.Drawing.Icon.ExtractAssociatedIcon((System.Reflection.Assembly.GetExecutingAssembly()).Location);
            // The caption comes from a numbered prompt lookup, so the designer's literal Text is
            // only a placeholder.
            string UpsPrompt = DbUtils.getUPSPrompt(96353);
            Text = UpsPrompt;
        }

        /// <summary>
        /// Fills the dialog from the joint's overrides. Every control is read the same way: take
        /// the override if getOvrdJointParameter returns true, else a default. The var slot is
        /// reused, and each cast expects the stored type to match: string for bolt names, double
        /// for diameter and clearance, int for combo indexes.
        /// </summary>
        public void setJoint(AstSTEELAUTOMATIONLib.INodeStressAppModule pVal, bool bReadOnly)
        {
            m_pCurSMRule = pVal;

            axClearance.Units = (ValsaVel.IUnitsManager)((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).Units;

            // Each successful lookup overwrites var. A failed lookup sends that control to its
            // fallback, so var is never read after a miss.
            object var = null;
            // Bolt fields fall back to string or double defaults looked up by key. Combo boxes
            // fall back to index 0, and the clearance falls back to 0.0.
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsStandard", ref var))
                axBolts.BoltStandard = (string)var;
            else
                axBolts.BoltStandard = Utils.getDefaultSTR("C401_Norm");

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsSet", ref var))
                axBolts.BoltSet = (string)var;
            else
                axBolts.BoltSet = Utils.getDefaultSTR("C401_Garnitur");

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsMaterial", ref var))
                axBolts.BoltMaterial = (string)var;
            else
                axBolts.BoltMaterial = Utils.getDefaultSTR("C401_Material");

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsDiameter", ref var))
                axBolts.BoltDiameter = (double)var;
            else
                axBolts.BoltDiameter = Utils.getDefaultDBL("C401_Diameter");

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "NoAngles", ref var))
                axNoAngles.comboIndex = (int)var;
            else
                axNoAngles.comboIndex = 0;

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "LongLegSide", ref var))
                axLongLegSide.comboIndex = (int)var;
            else
                axLongLegSide.comboIndex = 0;

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "WeldedAt", ref var))
                axConnectionType.comboIndex = (int)var;
            else
                axConnectionType.comboIndex = 0;

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsStagger", ref var))
                axBoltStagger.comboIndex = (int)var;
            else
                axBoltStagger.comboIndex = 0;

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "CutBack", ref var))
                axClearance.DoubleValue = (double)var;
            else
                axClearance.DoubleValue = 0.0;

            // One attribute, BoltsDiameter, drives the bolt check box, even though its handler
            // writes attributes for all four bolt parameters. When a box flips to true here, its
            // CheckedChanged handler writes the loaded value and an attribute of 1 back to the
            // joint.
            axCheckBolts.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "BoltsDiameter");
            axCheckNoAngles.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "NoAngles");
            axCheckLongLegSide.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "LongLegSide");
            axCheckConnectionType.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "WeldedAt");
            axCheckBoltStagger.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "BoltsStagger");
            axCheckClearance.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "CutBack");

            // Read-only mode disables every child control, including the Cancel button. The six
            // ActiveX controls are then set once more by name.
            foreach (Control oControl in Controls)
                oControl.Enabled = !bReadOnly;
            axBolts.Enabled = !bReadOnly;
            axNoAngles.Enabled = !bReadOnly;
            axLongLegSide.Enabled = !bReadOnly;
            axConnectionType.Enabled = !bReadOnly;
            axBoltStagger.Enabled = !bReadOnly;
            axClearance.Enabled = !bReadOnly;
        }

        /// <summary>
        /// Each of the four bolt events writes all four bolt values, not only the one that changed.
        /// The stored standard, material, set and diameter therefore always come from a single
        /// reading of the control.
        /// </summary>
        private void axBolts_BoltDiameterChanged(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
        }

        private void axBolts_BoltMaterialChanged(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
        }

        private void axBolts_BoltSetChanged(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
        }

        private void axBolts_BoltStandardChanged(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
        }

        /// <summary>
        /// Combo controls store their selected index as the parameter value, the same int that
        /// setJoint reads back into comboIndex.
        /// </summary>
        private void axNoAngles_SelChange(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axNoAngles.comboIndex, "NoAngles");
        }

        private void axLongLegSide_SelChange(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axLongLegSide.comboIndex, "LongLegSide");
        }

        private void axConnectionType_SelChange(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axConnectionType.comboIndex, "WeldedAt");
        }

        private void axBoltStagger_SelChange(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBoltStagger.comboIndex, "BoltsStagger");
        }

        /// <summary>
        /// The clearance is stored as the unit control's DoubleValue under the CutBack parameter
        /// name.
        /// </summary>
        private void axClearance_ValueChanged(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axClearance.DoubleValue, "CutBack");
        }

        /// <summary>
        /// Writes all four current bolt values first, then sets each bolt attribute to 1 when
        /// checked and 0 when not. Checking the box therefore records the values shown at that
        /// moment, along with the attribute.
        /// </summary>
        private void axCheckBolts_CheckedChanged(object sender, EventArgs e)
        {
            // Any exception is swallowed with no message. If a call fails partway, the writes made
            // before it stay in effect and the rest are skipped.
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");

                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsDiameter", axCheckBolts.Checked ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsStandard", axCheckBolts.Checked ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsMaterial", axCheckBolts.Checked ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsSet", axCheckBolts.Checked ? 1 : 0);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// The pattern for single-value check boxes: rewrite the current index, then set the
        /// attribute from the check state.
        /// </summary>
        private void axCheckNoAngles_CheckedChanged(object sender, EventArgs e)
        {
            // Failures are ignored here, as in the bolt handler. An attribute is only written if
            // the value write before it succeeded.
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axNoAngles.comboIndex, "NoAngles");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("NoAngles", axCheckNoAngles.Checked ? 1 : 0);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Rewrites the LongLegSide index, then sets its attribute to 1 or 0 from the check state.
        /// </summary>
        private void axCheckLongLegSide_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axLongLegSide.comboIndex, "LongLegSide");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("LongLegSide", axCheckLongLegSide.Checked ? 1 : 0);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// This check box pairs with the WeldedAt parameter, the same name used by
        /// axConnectionType_SelChange and setJoint.
        /// </summary>
        private void axCheckConnectionType_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axConnectionType.comboIndex, "WeldedAt");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("WeldedAt", axCheckConnectionType.Checked ? 1 : 0);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Rewrites the BoltsStagger index, then sets its attribute to 1 or 0 from the check state.
        /// </summary>
        private void axCheckBoltStagger_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBoltStagger.comboIndex, "BoltsStagger");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsStagger", axCheckBoltStagger.Checked ? 1 : 0);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Writes the clearance as a double under CutBack, then sets CutBack's attribute from the
        /// check state.
        /// </summary>
        private void axCheckClearance_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axClearance.DoubleValue, "CutBack");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("CutBack", axCheckClearance.Checked ? 1 : 0);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Managed components are released only on an explicit dispose, never from a finalizer.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            // The base Form disposes the child controls, including the ActiveX hosts.
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ClipAngleSkewedParametersDlg));
            this.axBolts = new AxASTCONTROLSLib.AxBoltStandards();
            this.axNoAngles = new AxASTCONTROLSLib.AxAstComboTableControl();
            this.axCheckBolts = new System.Windows.Forms.CheckBox();
            this.axCheckNoAngles = new System.Windows.Forms.CheckBox();
            this.axLongLegSide = new AxASTCONTROLSLib.AxAstComboTableControl();
            this.axConnectionType = new AxASTCONTROLSLib.AxAstComboTableControl();
            this.axBoltStagger = new AxASTCONTROLSLib.AxAstComboTableControl();
            this.axClearance = new AxASTCONTROLSLib.AxAstUnitControl();
            this.axCheckLongLegSide = new System.Windows.Forms.CheckBox();
            this.axCheckConnectionType = new System.Windows.Forms.CheckBox();
            this.axCheckBoltStagger = new System.Windows.Forms.CheckBox();
            this.axCheckClearance = new System.Windows.Forms.CheckBox();
            this.button1 = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.axBolts)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axNoAngles)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axLongLegSide)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axConnectionType)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axBoltStagger)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.axClearance)).BeginInit();
            this.SuspendLayout();
            // 
            // axBolts
            // 
            this.axBolts.Location = new System.Drawing.Point(12, 12);
            this.axBolts.Name = "axBolts";
            this.axBolts.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axBolts.OcxState")));
            this.axBolts.Size = new System.Drawing.Size(300, 77);
            this.axBolts.TabIndex = 1;
            this.axBolts.BoltDiameterChanged += new System.EventHandler(this.axBolts_BoltDiameterChanged);
            this.axBolts.BoltStandardChanged += new System.EventHandler(this.axBolts_BoltStandardChanged);
            this.axBolts.BoltMaterialChanged += new System.EventHandler(this.axBolts_BoltMaterialChanged);
            this.axBolts.BoltSetChanged += new System.EventHandler(this.axBolts_BoltSetChanged);
            // 
            // axNoAngles
            // 
            this.axNoAngles.Location = new System.Drawing.Point(12, 89);
            this.axNoAngles.Name = "axNoAngles";
            this.axNoAngles.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axNoAngles.OcxState")));
            this.axNoAngles.Size = new System.Drawing.Size(300, 21);
            this.axNoAngles.TabIndex = 3;
            this.axNoAngles.SelChange += new System.EventHandler(this.axNoAngles_SelChange);
            // 
            // axCheckBolts
            // 
            this.axCheckBolts.AutoSize = true;
            this.axCheckBolts.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.axCheckBolts.Location = new System.Drawing.Point(318, 12);
            this.axCheckBolts.Name = "axCheckBolts";
            this.axCheckBolts.Size = new System.Drawing.Size(15, 14);
            this.axCheckBolts.TabIndex = 4;
            this.axCheckBolts.UseVisualStyleBackColor = true;
            this.axCheckBolts.CheckedChanged += new System.EventHandler(this.axCheckBolts_CheckedChanged);
            // 
            // axCheckNoAngles
            // 
            this.axCheckNoAngles.AutoSize = true;
            this.axCheckNoAngles.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.axCheckNoAngles.Location = new System.Drawing.Point(318, 96);
            this.axCheckNoAngles.Name = "axCheckNoAngles";
            this.axCheckNoAngles.Size = new System.Drawing.Size(15, 14);
            this.axCheckNoAngles.TabIndex = 5;
            this.axCheckNoAngles.UseVisualStyleBackColor = true;
            this.axCheckNoAngles.CheckedChanged += new System.EventHandler(this.axCheckNoAngles_CheckedChanged);
            // 
            // axLongLegSide
            // 
            this.axLongLegSide.Location = new System.Drawing.Point(12, 109);
            this.axLongLegSide.Name = "axLongLegSide";
            this.axLongLegSide.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axLongLegSide.OcxState")));
            this.axLongLegSide.Size = new System.Drawing.Size(300, 21);
            this.axLongLegSide.TabIndex = 6;
            this.axLongLegSide.SelChange += new System.EventHandler(this.axLongLegSide_SelChange);
            // 
            // axConnectionType
            // 
            this.axConnectionType.Location = new System.Drawing.Point(12, 129);
            this.axConnectionType.Name = "axConnectionType";
            this.axConnectionType.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axConnectionType.OcxState")));
            this.axConnectionType.Size = new System.Drawing.Size(300, 21);
            this.axConnectionType.TabIndex = 7;
            this.axConnectionType.SelChange += new System.EventHandler(this.axConnectionType_SelChange);
            // 
            // axBoltStagger
            // 
            this.axBoltStagger.Location = new System.Drawing.Point(12, 149);
            this.axBoltStagger.Name = "axBoltStagger";
            this.axBoltStagger.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axBoltStagger.OcxState")));
            this.axBoltStagger.Size = new System.Drawing.Size(300, 21);
            this.axBoltStagger.TabIndex = 9;
            this.axBoltStagger.SelChange += new System.EventHandler(this.axBoltStagger_SelChange);
            // 
            // axClearance
            // 
            this.axClearance.Location = new System.Drawing.Point(12, 169);
            this.axClearance.Name = "axClearance";
            this.axClearance.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axClearance.OcxState")));
            this.axClearance.Size = new System.Drawing.Size(300, 22);
            this.axClearance.TabIndex = 11;
            this.axClearance.ValueChanged += new System.EventHandler(this.axClearance_ValueChanged);
            // 
            // axCheckLongLegSide
            // 
            this.axCheckLongLegSide.AutoSize = true;
            this.axCheckLongLegSide.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.axCheckLongLegSide.Location = new System.Drawing.Point(318, 117);
            this.axCheckLongLegSide.Name = "axCheckLongLegSide";
            this.axCheckLongLegSide.Size = new System.Drawing.Size(15, 14);
            this.axCheckLongLegSide.TabIndex = 12;
            this.axCheckLongLegSide.UseVisualStyleBackColor = true;
            this.axCheckLongLegSide.CheckedChanged += new System.EventHandler(this.axCheckLongLegSide_CheckedChanged);
            // 
            // axCheckConnectionType
            // 
            this.axCheckConnectionType.AutoSize = true;
            this.axCheckConnectionType.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.axCheckConnectionType.Location = new System.Drawing.Point(318, 139);
            this.axCheckConnectionType.Name = "axCheckConnectionType";
            this.axCheckConnectionType.Size = new System.Drawing.Size(15, 14);
            this.axCheckConnectionType.TabIndex = 13;
            this.axCheckConnectionType.UseVisualStyleBackColor = true;
            this.axCheckConnectionType.CheckedChanged += new System.EventHandler(this.axCheckConnectionType_CheckedChanged);
            // 
            // axCheckBoltStagger
            // 
            this.axCheckBoltStagger.AutoSize = true;
            this.axCheckBoltStagger.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.axCheckBoltStagger.Location = new System.Drawing.Point(318, 157);
            this.axCheckBoltStagger.Name = "axCheckBoltStagger";
            this.axCheckBoltStagger.Size = new System.Drawing.Size(15, 14);
            this.axCheckBoltStagger.TabIndex = 14;
            this.axCheckBoltStagger.UseVisualStyleBackColor = true;
            this.axCheckBoltStagger.CheckedChanged += new System.EventHandler(this.axCheckBoltStagger_CheckedChanged);
            // 
            // axCheckClearance
            // 
            this.axCheckClearance.AutoSize = true;
            this.axCheckClearance.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.axCheckClearance.Location = new System.Drawing.Point(318, 177);
            this.axCheckClearance.Name = "axCheckClearance";
            this.axCheckClearance.Size = new System.Drawing.Size(15, 14);
            this.axCheckClearance.TabIndex = 15;
            this.axCheckClearance.UseVisualStyleBackColor = true;
            this.axCheckClearance.CheckedChanged += new System.EventHandler(this.axCheckClearance_CheckedChanged);
            // 
            // button1
            // 
            this.button1.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.button1.Location = new System.Drawing.Point(183, 25);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(55, 19);
            this.button1.TabIndex = 16;
            this.button1.TabStop = false;
            this.button1.Text = "Cancel";
            this.button1.UseVisualStyleBackColor = true;
            // 
            // ClipAngleSkewedParametersDlg
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.button1;
            this.ClientSize = new System.Drawing.Size(339, 220);
            this.Controls.Add(this.axCheckClearance);
            this.Controls.Add(this.axCheckBoltStagger);
            this.Controls.Add(this.axCheckConnectionType);
            this.Controls.Add(this.axCheckLongLegSide);
            this.Controls.Add(this.axClearance);
            this.Controls.Add(this.axBoltStagger);
            this.Controls.Add(this.axConnectionType);
            this.Controls.Add(this.axLongLegSide);
            this.Controls.Add(this.axCheckNoAngles);
            this.Controls.Add(this.axCheckBolts);
            this.Controls.Add(this.axNoAngles);
            this.Controls.Add(this.axBolts);
            this.Controls.Add(this.button1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ClipAngleSkewedParametersDlg";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Clip Angle Skewed Settings";
            ((System.ComponentModel.ISupportInitialize)(this.axBolts)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axNoAngles)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axLongLegSide)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axConnectionType)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axBoltStagger)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axClearance)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        /// <summary>
        /// The bolt control supplies the standard, set, material and diameter that the four bolt
        /// handlers write together.
        /// </summary>
        private AxASTCONTROLSLib.AxBoltStandards axBolts;
        private AxASTCONTROLSLib.AxAstComboTableControl axNoAngles;
        private System.Windows.Forms.CheckBox axCheckBolts;
        private System.Windows.Forms.CheckBox axCheckNoAngles;
        private AxASTCONTROLSLib.AxAstComboTableControl axLongLegSide;
        private AxASTCONTROLSLib.AxAstComboTableControl axConnectionType;
        private AxASTCONTROLSLib.AxAstComboTableControl axBoltStagger;
        /// <summary>
        /// The unit control holds the CutBack value and needs its Units set by setJoint.
        /// </summary>
        private AxASTCONTROLSLib.AxAstUnitControl axClearance;
        private System.Windows.Forms.CheckBox axCheckLongLegSide;
        private System.Windows.Forms.CheckBox axCheckConnectionType;
        private System.Windows.Forms.CheckBox axCheckBoltStagger;
        private System.Windows.Forms.CheckBox axCheckClearance;
        /// <summary>
        /// Bound as the form's CancelButton with DialogResult.Cancel, so pressing Escape closes the
        /// dialog with Cancel.
        /// </summary>
        private System.Windows.Forms.Button button1;
        #endregion
    }
}
