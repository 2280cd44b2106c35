/*
 * Shows and edits one joint's single-gusset override values: the bolt standard, set, material and
 * diameter, plus a distance stored under "DistBtwBeams". setJoint must run before the user touches
 * the dialog, because every event handler reaches the joint through m_pCurSMRule. It fills each
 * control from the joint's override value or, if none exists, from a default. After that, each
 * control change writes straight back to the joint. The two check boxes set an override flag on
 * the matching keys.
 */
using System;
using System.Drawing;
using System.Reflection;

using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;
using ValsaVel;
using DotNetRoots;

namespace CyvaBex
{
    public partial class SingleGussetParametersDlg : Form
    {
        /// <summary>
        /// Joint rule given to setJoint; it stays null until then, and every handler dereferences
        /// it.
        /// </summary>
        INodeStressAppModule m_pCurSMRule;
        public SingleGussetParametersDlg()
        {
            InitializeComponent();
            this.Icon = System.Drawing.Icon.ExtractAssociatedIcon(Assembly.GetExecutingAssembly().Location);
            // The title comes from a prompt lookup by number and replaces both the designer text
            // and any localized resource text.
            string sdlgTitle = DbUtils.getUPSPrompt(89316);
            this.Text = sdlgTitle;
        }

        public void setJoint(INodeStressAppModule pVal, bool bReadOnly)
        {
            // Assigned first so that any change event raised while the controls are filled below
            // finds a joint to write to.
            m_pCurSMRule = pVal;
            // The distance control takes the joint's own units manager, so the value it shows and
            // returns is in the joint's units.
            axCutBack.Units = (ValsaVel.IUnitsManager)((IStressModuleJoint)m_pCurSMRule.Joint).Units;

            // One slot is reused for every lookup; each branch reads it only when the lookup
            // reports success, so a stale value from an earlier key is never used.
            object attrVal = null;
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "GDBoltsStandard", ref attrVal))  axBolts.BoltStandard = (string)attrVal;
            else axBolts.BoltStandard = Utils.getDefaultSTR("C401_Norm");

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "GDBoltsSet", ref attrVal))  axBolts.BoltSet = (string)attrVal;
            else axBolts.BoltSet = Utils.getDefaultSTR("C401_Garnitur");

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "GDBoltsMaterial", ref attrVal))  axBolts.BoltMaterial = (string)attrVal;
            else axBolts.BoltMaterial = Utils.getDefaultSTR("C401_Material");

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "GDDiameter", ref attrVal)) axBolts.BoltDiameter = (double)attrVal;
            else axBolts.BoltDiameter = Utils.getDefaultDBL("C401_Diameter");

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "DistBtwBeams", ref attrVal))  axCutBack.DoubleValue = (double)attrVal;
            else axCutBack.DoubleValue = 20;

            // Setting Checked to a new value raises CheckedChanged, so this step can itself write
            // the bolt values and flags back to the joint. Only the diameter flag decides the
            // single bolts box.
            axCheckBolts.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "GDDiameter");
            axCheckCutBack.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "DistBtwBeams");
            // Read-only also disables the Cancel button, because it is one of the form's controls.
            foreach (Control ctrl in this.Controls)
                ctrl.Enabled = !bReadOnly;
            axBolts.Enabled = !bReadOnly;
            axCutBack.Enabled = !bReadOnly;
        }

        /// <summary>
        /// Writes all four bolt fields, not just the changed one, so the stored standard, set,
        /// material and diameter stay consistent. The designer also wires standard changes to the
        /// set handler.
        /// </summary>
        private void axBolts_BoltDiameterChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "GDBoltsStandard");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "GDBoltsMaterial");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "GDBoltsSet");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "GDDiameter");
        }

        private void axBolts_BoltMaterialChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "GDBoltsStandard");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "GDBoltsMaterial");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "GDBoltsSet");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "GDDiameter");
        }

        private void axBolts_BoltSetChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "GDBoltsStandard");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "GDBoltsMaterial");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "GDBoltsSet");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "GDDiameter");
        }

        private void axCutBack_ValueChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axCutBack.DoubleValue, "DistBtwBeams");
        }

        private void axCheckBolts_CheckedChanged(object sender, EventArgs e)
        {
            // Values are written before the flags, so a key is never flagged while still holding
            // an old value. Each flag is 1 when checked and 0 when cleared. Any failure is
            // swallowed, which leaves the check box as the user set it.
            try
            {
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "GDBoltsStandard");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "GDBoltsMaterial");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "GDBoltsSet");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "GDDiameter");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("GDDiameter", axCheckBolts.Checked ? 1 : 0);
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("GDBoltsStandard", axCheckBolts.Checked ? 1 : 0);
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("GDBoltsMaterial", axCheckBolts.Checked ? 1 : 0);
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("GDBoltsSet", axCheckBolts.Checked ? 1 : 0);
            }
            catch (Exception) { }
        }

        private void axCheckCutBack_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axCutBack.DoubleValue, "DistBtwBeams");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("DistBtwBeams", axCheckCutBack.Checked ? 1 : 0);
            }
            catch (Exception) { }
        }
    }
}
