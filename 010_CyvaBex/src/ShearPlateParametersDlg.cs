/*
 * Binds this dialog to one joint rule and keeps the two in step in both directions. setJoint
 * stores the rule, loads each stored override parameter into its control (or a default when none
 * is stored), ticks each check box from the matching override attribute, and then enables or
 * disables the controls. From then on, each control's change handler writes its current value back
 * to the joint with SetOvrdJointParam. Each check-box handler also writes a 1/0 attribute flag
 * with SetOvrdJointParamAttr. Every handler dereferences m_pCurSMRule, so setJoint has to run
 * before any control event fires.
 */
using System;
using AstSTEELAUTOMATIONLib;
using AxASTCONTROLSLib;
using System.Windows.Forms;

namespace CyvaBex
{
    public partial class ShearPlateParametersDlg : Form
    {
        /// <summary>
        /// The joint rule being edited. It is null until setJoint assigns it, and all reads and
        /// writes of override parameters go through its Joint cast to IStressModuleJoint.
        /// </summary>
        private AstSTEELAUTOMATIONLib.INodeStressAppModule m_pCurSMRule;

        /// <summary>
        /// bReadOnly only affects the Enabled state set at the end. The values and check states are
        /// loaded the same way in both modes.
        /// </summary>
        public void setJoint(AstSTEELAUTOMATIONLib.INodeStressAppModule pVal, bool bReadOnly)
        {
            // Assigned first because later steps in this method can raise control events. For
            // example, setting a CheckBox's Checked to a new value raises CheckedChanged, and
            // those handlers use this field.
            m_pCurSMRule = pVal;

            // Gives the clearance unit control the joint's units manager. This happens before its
            // DoubleValue is assigned further down.
            axClearance.Units = (ValsaVel.IUnitsManager)((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).Units;
            object value = null;
            // When this returns true, the stored value is unboxed with the type each parameter is
            // expected to hold (string, double or int), except CreateStiffener, which is converted
            // to bool. Any other stored type throws InvalidCastException.
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsStandard", ref value))
            {
                axBolts.BoltStandard = (string)value;
            }
            else
            {
                // When no override is stored, each bolt property falls back to a default read by
                // key through Utils.getDefaultSTR or Utils.getDefaultDBL.
                axBolts.BoltStandard = Utils.getDefaultSTR("C401_Norm");
            }
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsSet", ref value))
            {
                axBolts.BoltSet = (string)value;
            }
            else
            {
                axBolts.BoltSet = Utils.getDefaultSTR("C401_Garnitur");
            }
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsMaterial", ref value))
            {
                axBolts.BoltMaterial = (string)value;
            }
            else
            {
                axBolts.BoltMaterial = Utils.getDefaultSTR("C401_Material");
            }
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsDiameter", ref value))
            {
                axBolts.BoltDiameter = (double)value;
            }
            else
            {
                axBolts.BoltDiameter = Utils.getDefaultDBL("C401_Diameter");
            }
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "ChangeSide", ref value))
            {
                axPlateSide.comboIndex = (int)value;
            }
            else
            {
                // No stored override selects combo entry 0.
                axPlateSide.comboIndex = 0;
            }
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "PlateType", ref value))
            {
                axPlateShape.comboIndex = (int)value;
            }
            else
            {
                axPlateShape.comboIndex = 0;
            }
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "CreateStiffener", ref value))
            {
                // A stored bool is used as is; a stored integer counts as true when non-zero.
                axCreateStiffener.Value = Convert.ToBoolean(value);
            }
            else
            {
                // No stored override means no stiffener and, at 276, a clearance of 0.0.
                axCreateStiffener.Value = false;
            }
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "CutBack", ref value))
            {
                axClearance.DoubleValue = (double)value;
            }
            else
            {
                axClearance.DoubleValue = 0.0;
            }

            // The one bolt check box reflects only the BoltsDiameter attribute.
            // axCheckBolts_CheckedChanged writes the same flag to all four bolt parameters, so
            // reading one of them is enough while they stay in step. Whenever a check state
            // changes here, its handler runs and writes both the current value and the attribute
            // back to the joint.
            axCheckBolts.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "BoltsDiameter");
            axCheckPlateSide.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "ChangeSide");
            axCheckPlateShape.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "PlateType");
            axCheckCreateStiffener.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "CreateStiffener");
            axCheckClearance.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "CutBack");

            // Applies to every child control, including button1, the form's CancelButton. In
            // read-only mode that button is disabled too.
            foreach (System.Windows.Forms.Control c in Controls)
                c.Enabled = !bReadOnly;

            axBolts.Enabled = !bReadOnly;
            axPlateSide.Enabled = !bReadOnly;
            axPlateShape.Enabled = !bReadOnly;
            axCreateStiffener.Enabled = !bReadOnly;
            axClearance.Enabled = !bReadOnly;
        }

        /// <summary>
        /// Each of the four bolt handlers writes all four bolt values, not just the one that
        /// changed. That way, the standard, material, set and diameter stored on the joint always
        /// come from the same control state.
        /// </summary>
        private void axBolts_BoltDiameterChanged(object sender, System.EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
        }

        /// <summary>
        /// Same four writes as the diameter handler, so a standard change also stores the current
        /// material, set and diameter.
        /// </summary>
        private void axBolts_BoltStandardChanged(object sender, System.EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
        }

        /// <summary>
        /// Same four writes, raised when the material changes.
        /// </summary>
        private void axBolts_BoltMaterialChanged(object sender, System.EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
        }

        /// <summary>
        /// Same four writes, raised when the bolt set changes.
        /// </summary>
        private void axBolts_BoltSetChanged(object sender, System.EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
        }

        /// <summary>
        /// The combo index is stored as an int, which matches the (int) unbox setJoint applies to
        /// ChangeSide.
        /// </summary>
        private void axPlateSide_SelChanged(object sender, System.EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axPlateSide.comboIndex, "ChangeSide");
        }

        /// <summary>
        /// Stored as an int, matching the (int) unbox setJoint applies to PlateType.
        /// </summary>
        private void axPlateShape_SelChange(object sender, System.EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axPlateShape.comboIndex, "PlateType");
        }

        /// <summary>
        /// The control's Value is written as it is. setJoint reads it back through
        /// Convert.ToBoolean, so either a bool or a numeric value round-trips.
        /// </summary>
        private void axCreateStiffener_Clicked(object sender, System.EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axCreateStiffener.Value, "CreateStiffener");
        }

        /// <summary>
        /// Stored as a double, matching the (double) unbox setJoint applies to CutBack. A change of
        /// units manager does not pass through this handler.
        /// </summary>
        private void axClearance_ValueChanged(object sender, System.EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam((System.Double)axClearance.DoubleValue, "CutBack");
        }

        private void axCheckBolts_CheckedChanged(object sender, System.EventArgs e)
        {
            // The four values are written first and the attribute flags second: 1 when checked, 0
            // when not. Any exception is swallowed. If a call fails partway, the calls already
            // made remain applied and the user sees nothing. Unticking stores 0 for all four bolt
            // parameters.
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");

                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsDiameter", (axCheckBolts.Checked) ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsStandard", (axCheckBolts.Checked) ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsMaterial", (axCheckBolts.Checked) ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsSet", (axCheckBolts.Checked) ? 1 : 0);
            }
            catch (System.Exception)
            {
            }
        }

        private void axCheckPlateSide_CheckedChanged(object sender, System.EventArgs e)
        {
            // Re-stores the current side index before the flag, so the attribute always goes with
            // a value taken from the combo. Exceptions are swallowed as in the bolt handler.
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axPlateSide.comboIndex, "ChangeSide");

                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("ChangeSide", (axCheckPlateSide.Checked) ? 1 : 0);
            }
            catch (System.Exception)
            {
            }
        }

        private void axCheckPlateShape_CheckedChanged(object sender, System.EventArgs e)
        {
            // Writes the current shape index first, then PlateType's flag as 1 or 0. Errors are
            // silently ignored.
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axPlateShape.comboIndex, "PlateType");

                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("PlateType", (axCheckPlateShape.Checked) ? 1 : 0);
            }
            catch (System.Exception)
            {
            }
        }

        private void axCheckCreateStiffener_CheckedChanged(object sender, System.EventArgs e)
        {
            // Writes the current stiffener value, then the CreateStiffener flag. A failure in
            // either call is swallowed without feedback.
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axCreateStiffener.Value, "CreateStiffener");

                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("CreateStiffener", (axCheckCreateStiffener.Checked) ? 1 : 0);
            }
            catch (System.Exception)
            {
            }
        }

        private void axCheckClearance_CheckedChanged(object sender, System.EventArgs e)
        {
            // Writes the current clearance as a double, then the CutBack flag as 1 or 0. Like the
            // other check-box handlers, it ignores any exception.
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam((double)axClearance.DoubleValue, "CutBack");

                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("CutBack", (axCheckClearance.Checked) ? 1 : 0);
            }
            catch (System.Exception)
            {
            }
        }

    }
}
