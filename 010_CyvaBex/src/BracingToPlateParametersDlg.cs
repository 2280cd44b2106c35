/*
 * Lets the user view and override one joint's diagonal-bolt settings and its cut-back layout and
 * distance, reading each value from the joint's overrides or a default and writing every edit
 * straight back to the joint. setJoint must be called first: it stores the rule that every event
 * handler dereferences and fills the controls. Each bolt change handler writes all four bolt
 * values together, so the joint always holds the control's full current bolt selection. The two
 * checkboxes set per-parameter override flags with SetOvrdJointParamAttr, after writing the
 * current values.
 */
using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using DotNetRoots;
using ValsaVel;
using AstSTEELAUTOMATIONLib;

namespace CyvaBex

{
    public partial class BracingToPlateParametersDlg : Form
    {
        /// <summary>
        /// Holds the joint's rule set by setJoint; it stays null until then, and every handler
        /// reads its Joint.
        /// </summary>
        private INodeStressAppModule m_pCurSMRule = null;
        public BracingToPlateParametersDlg()
        {
            InitializeComponent();

            // Replaces the icon loaded by InitializeComponent with the one associated with the
            // running assembly's file.
            Icon = Icon.ExtractAssociatedIcon(Assembly.GetExecutingAssembly().Location);

            // The caption comes from DbUtils.getUPSPrompt and overrides the designer's fixed title
            // text.
            string caption = DbUtils.getUPSPrompt(89315);
            Text = caption;
        }
        //----------------------------------------------------------------------
        public void setJoint(INodeStressAppModule pVal, bool bReadOnly)
        {
            // Stored before any control is filled, so a change event raised while filling already
            // finds a joint.
            m_pCurSMRule = pVal;

            // Gives the cut-back control the joint's units manager before its value is set further
            // down.
            axCutBack.Units = (ValsaVel.IUnitsManager)(object)((IStressModuleJoint)m_pCurSMRule.Joint).Units;

            object val = null;

            // When an override exists it is returned in val; otherwise a default is used. val is
            // cast to the type each property expects, so a stored value of another type throws
            // InvalidCastException.
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "DiagonalBoltsStandard", ref val))
            {
                axBolts.BoltStandard = (string)val;
            }
            else
            {
                axBolts.BoltStandard = Utils.getDefaultSTR("C401_Norm");
            }

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "DiagonalBoltsSet", ref val))
            {
                axBolts.BoltSet = (string)val;
            }
            else
            {
                axBolts.BoltSet = Utils.getDefaultSTR("C401_Garnitur");
            }

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "DiagonalBoltsMaterial", ref val))
            {
                axBolts.BoltMaterial = (string)val;
            }
            else
            {
                axBolts.BoltMaterial = Utils.getDefaultSTR("C401_Material");
            }

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "DiagonalBoltsDiameter", ref val))
            {
                axBolts.BoltDiameter = (double)val;
            }
            else
            {
                axBolts.BoltDiameter = Utils.getDefaultDBL("C401_Diameter");
            }

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "CutBackLayout", ref val))
            {
                // With no override the layout combo falls back to index 0, its first entry.
                axCutBackLayout.comboIndex = (int)val;
            }
            else
            {
                axCutBackLayout.comboIndex = 0;
            }

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "CutBack", ref val))
            {
                axCutBack.DoubleValue = (double)val;
            }
            else
            {
                // With no stored cut-back, Utils.getUnitDependentValue picks between 25 and 25.4
                // based on the joint.
                axCutBack.DoubleValue = Utils.getUnitDependentValue(m_pCurSMRule.Joint, 25, 25.4);
            }

            // The bolt box reflects only the diameter's override flag, although toggling it sets
            // the flag on all four bolt parameters.
            axCheckBolts.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "DiagonalBoltsDiameter");
            // The cut-back box reflects the layout's flag, and toggling it sets flags on both
            // CutBackLayout and CutBack.
            axCheckCutBack.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "CutBackLayout");

            // In read-only mode every control on the form is disabled, including the Cancel
            // button.
            foreach (Control c in Controls)
            {
                c.Enabled = !(bReadOnly);
            }

            // The three ActiveX controls also get their Enabled state set directly.
            axBolts.Enabled = !(bReadOnly);
            axCutBackLayout.Enabled = !(bReadOnly);
            axCutBack.Enabled = !(bReadOnly);
        }
        //----------------------------------------------------------------------
        private void axBolts_BoltDiameterChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "DiagonalBoltsStandard");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "DiagonalBoltsMaterial");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "DiagonalBoltsSet");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "DiagonalBoltsDiameter");
        }
        //----------------------------------------------------------------------
        private void axBolts_BoltMaterialChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "DiagonalBoltsStandard");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "DiagonalBoltsMaterial");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "DiagonalBoltsSet");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "DiagonalBoltsDiameter");
        }
        //----------------------------------------------------------------------
        private void axBolts_BoltSetChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "DiagonalBoltsStandard");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "DiagonalBoltsMaterial");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "DiagonalBoltsSet");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "DiagonalBoltsDiameter");
        }
        //----------------------------------------------------------------------
        private void axCutBackLayout_SelChange(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axCutBackLayout.comboIndex, "CutBackLayout");
        }
        //----------------------------------------------------------------------
        private void axCutBack_ValueChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam((double)axCutBack.DoubleValue, "CutBack");
        }
        //----------------------------------------------------------------------
        private void axCheckBolts_CheckedChanged(object sender, EventArgs e)
        {
            // The current bolt values are written before the flags, so the joint holds a value for
            // each parameter it flags. Any exception is caught and dropped, leaving the checkbox
            // in its new state.
            try
            {
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "DiagonalBoltsStandard");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "DiagonalBoltsMaterial");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "DiagonalBoltsSet");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "DiagonalBoltsDiameter");

                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("DiagonalBoltsDiameter", axCheckBolts.Checked ? 1 : 0);
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("DiagonalBoltsStandard", axCheckBolts.Checked ? 1 : 0);
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("DiagonalBoltsMaterial", axCheckBolts.Checked ? 1 : 0);
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("DiagonalBoltsSet", axCheckBolts.Checked ? 1 : 0);
            }
            catch (Exception)
            {
            }
        }
        //----------------------------------------------------------------------
        private void axCheckCutBack_CheckedChanged(object sender, EventArgs e)
        {
            // Layout and distance are each written and flagged in turn; an exception from any call
            // ends the sequence silently.
            try
            {
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axCutBackLayout.comboIndex, "CutBackLayout");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("CutBackLayout", axCheckCutBack.Checked ? 1 : 0);

                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam((double)axCutBack.DoubleValue, "CutBack");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("CutBack", axCheckCutBack.Checked ? 1 : 0);
            }
            catch (Exception)
            {
            }
        }
        //----------------------------------------------------------------------
    }
}
