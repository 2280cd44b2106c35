/*
 * Shows and edits a joint's override values for the bolt settings and three cut-back distances.
 * setJoint stores the module, gives the three unit controls the joint's units manager and loads
 * each value from the joint's override parameters. When no override is found, it falls back to
 * stored defaults for the bolts and to 20 for each distance. It then sets each checkbox from an
 * override attribute and enables or disables the controls. After that, every change event writes
 * the current control value straight back to the joint, and the checkbox handlers also set the
 * matching attribute to 1 or 0.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;
using System.Reflection;

namespace CyvaBex
{
    public partial class TripleGussetParametersDlg : Form
    {
        /// <summary>
        /// Module whose Joint receives every write; it stays null until setJoint runs, so any
        /// handler firing before that would hit a null reference.
        /// </summary>
        INodeStressAppModule m_pCurSMRule = null;

        public TripleGussetParametersDlg()
        {
            InitializeComponent();
            // Replaces the icon loaded by the designer with the one associated with the running
            // assembly file.
            this.Icon = (System.Drawing.Icon)(Icon.ExtractAssociatedIcon(Assembly.GetExecutingAssembly().Location));
            // The window title comes from prompt 96721 and replaces the designer's fixed text.
            String sname = DbUtils.getUPSPrompt(96721);
            this.Text = sname;
        }

        public void setJoint(INodeStressAppModule pVal, Boolean bReadOnly)
        {
            // Stored first because the assignments below can raise change events, and every
            // handler reads this field.
            m_pCurSMRule = pVal;

            // All three controls share the joint's units manager; the `as` cast leaves Units null
            // if the object is not a ValsaVel.IUnitsManager.
            axCutBack1.Units = ((IStressModuleJoint)m_pCurSMRule.Joint).Units as ValsaVel.IUnitsManager;
            axCutBack2.Units = ((IStressModuleJoint)m_pCurSMRule.Joint).Units as ValsaVel.IUnitsManager;
            axCutBack3.Units = ((IStressModuleJoint)m_pCurSMRule.Joint).Units as ValsaVel.IUnitsManager;

            Object oVal = null;
            // oVal is reused for every lookup; each cast assumes the stored override has the
            // expected type (String for the bolt names, Double for the diameter and distances).
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "GDBoltsStandard", ref oVal))
                axBolts.BoltStandard = (String)oVal;
            else
                axBolts.BoltStandard = Utils.getDefaultSTR("C401_Norm");

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "GDBoltsSet", ref oVal))
                axBolts.BoltSet = (String)oVal;
            else
                axBolts.BoltSet = Utils.getDefaultSTR("C401_Garnitur");

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "GDBoltsMaterial", ref oVal))
                axBolts.BoltMaterial = (String)oVal;
            else
                axBolts.BoltMaterial = Utils.getDefaultSTR("C401_Material");

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "GDDiameter", ref oVal))
                axBolts.BoltDiameter = (Double)oVal;
            else
                axBolts.BoltDiameter = Utils.getDefaultDBL("C401_Diameter");
            
            // Without an override, each distance starts at 20.
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "Dist2Diag1", ref oVal))
                axCutBack1.DoubleValue = (Double)oVal;
            else
                axCutBack1.DoubleValue = 20;

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "Dist2Diag2", ref oVal))
                axCutBack2.DoubleValue = (Double)oVal;
            else
                axCutBack2.DoubleValue = 20;

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "Dist2Diag3", ref oVal))
                axCutBack3.DoubleValue = (Double)oVal;
            else
                axCutBack3.DoubleValue = 20;

            // Only the GDDiameter attribute decides the bolts checkbox, even though its handler
            // sets attributes on all four bolt keys. Setting Checked raises CheckedChanged when
            // the state changes, so loading can write values and attributes back to the joint.
            axCheckBolts.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "GDDiameter");
            axCheckCutBack1.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "Dist2Diag1");
            axCheckCutBack2.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "Dist2Diag2");
            axCheckCutBack3.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "Dist2Diag3");

            // Covers every top-level control, including the Cancel button.
            foreach (Control cltr in Controls)
                cltr.Enabled = !bReadOnly;

            axBolts.Enabled = !bReadOnly;
            axCutBack1.Enabled = !bReadOnly;
            axCutBack2.Enabled = !bReadOnly;
            axCutBack3.Enabled = !bReadOnly;
        }

        /// <summary>
        /// Writes all four bolt fields rather than only the diameter, so the joint matches the
        /// control whichever property changed.
        /// </summary>
        private void axBolts_BoltDiameterChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "GDBoltsStandard");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "GDBoltsMaterial");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "GDBoltsSet");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "GDDiameter");
        }

        /// <summary>
        /// Same writes as the diameter handler.
        /// </summary>
        private void axBolts_BoltMaterialChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "GDBoltsStandard");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "GDBoltsMaterial");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "GDBoltsSet");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "GDDiameter");
        }

        /// <summary>
        /// Wired to both BoltStandardChanged and BoltSetChanged.
        /// </summary>
        private void axBolts_BoltSetChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "GDBoltsStandard");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "GDBoltsMaterial");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "GDBoltsSet");
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "GDDiameter");
        }
   
        /// <summary>
        /// Writes the distance on every change, whatever the checkbox state; the checkbox only sets
        /// the attribute.
        /// </summary>
        private void axCutBack1_ValueChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axCutBack1.DoubleValue, "Dist2Diag1");
        }

        private void axCutBack2_ValueChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axCutBack2.DoubleValue, "Dist2Diag2");
        }

        private void axCutBack3_ValueChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axCutBack3.DoubleValue, "Dist2Diag3");
        }

        /// <summary>
        /// Writes the four bolt values, then sets their attributes to 1 when checked and 0 when
        /// not.
        /// </summary>
        private void axCheckBolts_CheckedChanged(object sender, EventArgs e)
        {
            // Any exception from these calls is swallowed, so a failed write leaves the joint
            // partly updated and gives no message.
            try
            {
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "GDBoltsStandard");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "GDBoltsMaterial");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "GDBoltsSet");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "GDDiameter");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("GDDiameter", (axCheckBolts.Checked == true) ? 1:0);
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("GDBoltsStandard", (axCheckBolts.Checked == true) ? 1 : 0);
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("GDBoltsMaterial", (axCheckBolts.Checked == true) ? 1 : 0);
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("GDBoltsSet", (axCheckBolts.Checked == true) ? 1 : 0);
            }
            catch (System.Exception) { }
        }

        /// <summary>
        /// Writes distance 1 before setting its attribute, so the attribute never refers to a stale
        /// value.
        /// </summary>
        private void axCheckCutBack1_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axCutBack1.DoubleValue, "Dist2Diag1");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("Dist2Diag1", (axCheckCutBack1.Checked == true) ? 1 : 0);
            }
            catch (System.Exception) { }
        }

        /// <summary>
        /// Same steps for distance 2.
        /// </summary>
        private void axCheckCutBack2_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axCutBack2.DoubleValue, "Dist2Diag2");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("Dist2Diag2", (axCheckCutBack2.Checked == true) ? 1 : 0);
            }
            catch (System.Exception) { }
        }

        /// <summary>
        /// Same steps for distance 3.
        /// </summary>
        private void axCheckCutBack3_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axCutBack3.DoubleValue, "Dist2Diag3");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("Dist2Diag3", (axCheckCutBack3.Checked == true) ? 1 : 0);
            }
            catch (System.Exception) { }
        }
   }
}
