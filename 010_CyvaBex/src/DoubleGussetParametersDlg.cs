using System;
using System.Drawing;
using System.Data.Odbc;
using System.Windows.Forms;

using AstSTEELAUTOMATIONLib;


namespace CyvaBex
{
    public partial class DoubleGussetParametersDlg : Form
    {
        /// <summary>
        /// The joint whose overrides this dialog reads and writes. Every change handler
        /// dereferences it, so setJoint must run before any control event fires.
        /// </summary>
        private INodeStressAppModule m_pCurSMRule = null;

        /// <summary>
        /// Constructor
        /// </summary>
        public DoubleGussetParametersDlg()
        {
            InitializeComponent();

            // The window icon comes from the file of the running assembly and replaces the one
            // InitializeComponent set from resources.
            Icon = Icon.ExtractAssociatedIcon(System.Reflection.Assembly.GetExecutingAssembly().Location);

            // If prompt 96677 is not found or the lookup fails, the title becomes "UPS PRP 96677".
            string UPS_DoubleGussetParametersTitle = DbUtils.getUPSPrompt(96677);
            Text = UPS_DoubleGussetParametersTitle;
        }

        /// <summary>
        /// Sets the joint module.
        /// </summary>
        /// <param name="pVal">Joint module.</param>
        /// <param name="bReadOnly">Read-only flag.</param>
        public void setJoint(INodeStressAppModule pVal, bool bReadOnly)
        {
            // This is assigned first because setting Checked below raises CheckedChanged whenever
            // the value changes, and those handlers write through this field.
            m_pCurSMRule = pVal;

            axCutBack1.Units = (ValsaVel.IUnitsManager)m_pCurSMRule.Joint.Units;
            axCutBack2.Units = (ValsaVel.IUnitsManager)m_pCurSMRule.Joint.Units;
            // get bolt-related info
            object objValue = null;
            // Each field takes the joint's stored override when one exists, and otherwise the
            // default under the given key. The cast expects the stored value to have the matching
            // type.
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "GDBoltsStandard", ref objValue))
                axBolts.BoltStandard = (string)objValue;
            else
                axBolts.BoltStandard = Utils.getDefaultSTR("C401_Norm");

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "GDBoltsSet", ref objValue))
                axBolts.BoltSet = (string)objValue;
            else
                axBolts.BoltSet = Utils.getDefaultSTR("C401_Garnitur");

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "GDBoltsMaterial", ref objValue))
                axBolts.BoltMaterial = (string)objValue;
            else
                axBolts.BoltMaterial = Utils.getDefaultSTR("C401_Material");

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "GDDiameter", ref objValue))
                axBolts.BoltDiameter = (double)objValue;
            else
                axBolts.BoltDiameter = Utils.getDefaultDBL("C401_Diameter");

            // Cut-back distances fall back to 20.0 when the joint holds no override.
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "Dist2Diag1", ref objValue))
                axCutBack1.DoubleValue = (double)objValue;
            else
                axCutBack1.DoubleValue = 20.0;

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "Dist2Diag2", ref objValue))
                axCutBack2.DoubleValue = (double)objValue;
            else
                axCutBack2.DoubleValue = 20.0;

            // The bolt checkbox follows only the lock flag stored for GDDiameter. The flags of the
            // other three bolt fields are not read.
            axCheckBolts.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "GDDiameter");
            axCheckCutBack1.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "Dist2Diag1");
            axCheckCutBack2.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "Dist2Diag2");

            // handle read-only mode
            foreach (Control control in this.Controls)
                control.Enabled = !bReadOnly;
 
            // In read-only mode every child control, the Cancel button included, is disabled by
            // the loop above. The three ActiveX hosts are set once more here.
            axBolts.Enabled = !bReadOnly;
            axCutBack1.Enabled = !bReadOnly;
            axCutBack2.Enabled = !bReadOnly;
        }

        /// <summary>
        /// Sets overrides after bolt diamter is changed.
        /// </summary>
        /// <param name="sender">Event source.</param>
        /// <param name="e">Event arguments.</param>
        private void axBolts_BoltDiameterChanged(object sender, EventArgs e)
        {
            // All four bolt fields are written on any bolt change, so the joint holds the
            // control's whole current selection and not just the field that moved.
            m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltStandard, "GDBoltsStandard");
            m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltMaterial, "GDBoltsMaterial");
            m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltSet, "GDBoltsSet");
            m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltDiameter, "GDDiameter");
        }

        /// <summary>
        /// Sets overrides after bolt material is changed.
        /// </summary>
        /// <param name="sender">Event source.</param>
        /// <param name="e">Event arguments.</param>
        private void axBolts_BoltMaterialChanged(object sender, EventArgs e)
        {
            m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltStandard, "GDBoltsStandard");
            m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltMaterial, "GDBoltsMaterial");
            m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltSet, "GDBoltsSet");
            m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltDiameter, "GDDiameter");
        }

        /// <summary>
        /// Sets overrides after bolt set is changed.
        /// </summary>
        /// <param name="sender">Event source.</param>
        /// <param name="e">Event arguments.</param>
        private void axBolts_BoltSetChanged(object sender, EventArgs e)
        {
            m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltStandard, "GDBoltsStandard");
            m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltMaterial, "GDBoltsMaterial");
            m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltSet, "GDBoltsSet");
            m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltDiameter, "GDDiameter");
        }

        /// <summary>
        /// Sets overrides after cut back 1 value is changed.
        /// </summary>
        /// <param name="sender">Event source.</param>
        /// <param name="e">Event arguments.</param>
        private void axCutBack1_ValueChanged(object sender, EventArgs e)
        {
            // Writes the value as an override on every change and leaves the lock flag as it is.
            m_pCurSMRule.Joint.SetOvrdJointParam(axCutBack1.DoubleValue, "Dist2Diag1");
        }

        /// <summary>
        /// Sets overrides after cut back 2 value is changed.
        /// </summary>
        /// <param name="sender">Event source.</param>
        /// <param name="e">Event arguments.</param>
        private void axCutBack2_ValueChanged(object sender, EventArgs e)
        {
            m_pCurSMRule.Joint.SetOvrdJointParam(axCutBack2.DoubleValue, "Dist2Diag2");
        }

        /// <summary>
        /// Sets overrides after bolt parameter is unlocked.
        /// </summary>
        /// <param name="sender">Event source.</param>
        /// <param name="e">Event arguments.</param>
        private void axCheckBolts_CheckedChanged(object sender, EventArgs e)
        {
            // Values are stored before the lock flags. The one checkbox sets the flag on all four
            // bolt fields: 1 when checked, 0 when not. Any exception is dropped, and the writes
            // that already succeeded stay on the joint.
            try
            {
                // first update values
                m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltStandard, "GDBoltsStandard");
                m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltMaterial, "GDBoltsMaterial");
                m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltSet, "GDBoltsSet");
                m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltDiameter, "GDDiameter");
                // then the checkboxes
                m_pCurSMRule.Joint.SetOvrdJointParamAttr("GDDiameter", axCheckBolts.Checked ? 1 : 0);
                m_pCurSMRule.Joint.SetOvrdJointParamAttr("GDBoltsStandard", axCheckBolts.Checked ? 1 : 0);
                m_pCurSMRule.Joint.SetOvrdJointParamAttr("GDBoltsMaterial", axCheckBolts.Checked ? 1 : 0);
                m_pCurSMRule.Joint.SetOvrdJointParamAttr("GDBoltsSet", axCheckBolts.Checked ? 1 : 0);
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Sets overrides after cut back 1 value is unlocked.
        /// </summary>
        /// <param name="sender">Event source.</param>
        /// <param name="e">Event arguments.</param>
        private void axCheckCutBack1_CheckedChanged(object sender, EventArgs e)
        {
            // The order is the same as for the bolts: the value first, then the lock flag for
            // Dist2Diag1. A failing write is ignored and the later step is skipped.
            try
            {
                // first update value
                m_pCurSMRule.Joint.SetOvrdJointParam(axCutBack1.DoubleValue, "Dist2Diag1");
                // then the checkbox
                m_pCurSMRule.Joint.SetOvrdJointParamAttr("Dist2Diag1", axCheckCutBack1.Checked ? 1 : 0);
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Sets overrides after cut back 2 value is unlocked.
        /// </summary>
        /// <param name="sender">Event source.</param>
        /// <param name="e">Event arguments.</param>
        private void axCheckCutBack2_CheckedChanged(object sender, EventArgs e)
        {
            // The value goes first, then the lock flag for Dist2Diag2. A failure is ignored.
            try
            {
                // first update value
                m_pCurSMRule.Joint.SetOvrdJointParam(axCutBack2.DoubleValue, "Dist2Diag2");
                // then the checkbox
                m_pCurSMRule.Joint.SetOvrdJointParamAttr("Dist2Diag2", axCheckCutBack2.Checked ? 1 : 0);
            }
            catch (Exception) { }
        }
    }

}
