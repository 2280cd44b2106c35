/*
 * Edits a joint's overrides for bolt settings and plate clearance. setJoint stores the joint,
 * fills each control from the joint's stored override or a default, sets the checkboxes from the
 * override attributes and locks every control in read-only mode. After that, every change event
 * writes the edited values straight back to the joint. The checkbox handlers also switch the
 * override attribute on (1) or off (0).
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace CyvaBex
{
	public partial class SingleSideEndPlateParametersDlg : Form
	{
		/// <summary>
		/// Joint rule set by setJoint; every event handler dereferences it, so setJoint must run
		/// before the controls raise change events.
		/// </summary>
		private AstSTEELAUTOMATIONLib.INodeStressAppModule m_pCurSMRule;
		public SingleSideEndPlateParametersDlg()
		{
			InitializeComponent();
			Icon = System.Drawing.Icon.ExtractAssociatedIcon(System.Reflection.Assembly.GetExecutingAssembly().Location);
			string prompt = DbUtils.getUPSPrompt(96363);
			Text = prompt;
		}

		public void setJoint(AstSTEELAUTOMATIONLib.INodeStressAppModule pVal, bool bReadOnly)
		{
			// Assigned first, so any handler triggered by the control assignments below already
			// has a joint to write to.
			m_pCurSMRule = pVal;
			// Hands the joint's units manager to the clearance control.
			axClearance.Units = (ValsaVel.IUnitsManager)m_pCurSMRule.Joint.Units;

			// Reused by each lookup below: if the joint has the override, val receives it and is
			// cast to the type the control expects; otherwise a named default is used.
			object val = null;
			if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsStandard", ref val))
				axBolts.BoltStandard = (string)val;
			else
				axBolts.BoltStandard = Utils.getDefaultSTR("C401_Norm");

			if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsSet", ref val))
				axBolts.BoltSet = (string)val;
			else
				axBolts.BoltSet = Utils.getDefaultSTR("C401_Garnitur");

			if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsMaterial", ref val))
				axBolts.BoltMaterial = (string)val;
			else
				axBolts.BoltMaterial = Utils.getDefaultSTR("C401_Material");

			if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsDiameter", ref val))
				axBolts.BoltDiameter = (double)val;
			else
				axBolts.BoltDiameter = Utils.getDefaultDBL("C401_Diameter");

			// Unlike the bolt values, clearance has no named default and falls back to 0.0.
			if (Utils.getOvrdJointParameter(m_pCurSMRule, "PlateClearance", ref val))
				axClearance.DoubleValue = (double)val;
			else
				axClearance.DoubleValue = 0.0;

			// Only the BoltsDiameter attribute decides the bolts checkbox, although its handler
			// sets all four bolt attributes together.
			axCheckBolts.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "BoltsDiameter");
			axCheckClearance.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "PlateClearance");

			// The ActiveX controls are set again explicitly after the loop over all controls.
			foreach (Control ctrl in Controls)
				ctrl.Enabled = !bReadOnly;
			axBolts.Enabled = !bReadOnly;
			axClearance.Enabled = !bReadOnly;
		}

		/// <summary>
		/// Each bolt event writes all four bolt values, not just the changed one, so the joint
		/// always holds the control's full current selection.
		/// </summary>
		private void axBolts_BoltDiameterChanged(object sender, EventArgs e)
		{
			m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
			m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
			m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
			m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
		}

		private void axBolts_BoltMaterialChanged(object sender, EventArgs e)
		{
			m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
			m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
			m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
			m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
		}

		private void axBolts_BoltSetChanged(object sender, EventArgs e)
		{
			m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
			m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
			m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
			m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
		}

		private void axBolts_BoltStandardChanged(object sender, EventArgs e)
		{
			m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
			m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
			m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
			m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
		}

		private void axClearance_ValueChanged(object sender, EventArgs e)
		{
			m_pCurSMRule.Joint.SetOvrdJointParam(axClearance.DoubleValue, "PlateClearance");
		}

		/// <summary>
		/// Writes the current bolt values, then marks all four as overridden (1) or not (0) from
		/// the checkbox. Any exception is swallowed, so writes made before a failure stay and the
		/// checkbox keeps its new state.
		/// </summary>
		private void axCheckBolts_CheckedChanged(object sender, EventArgs e)
		{
			try
			{
				m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
				m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
				m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
				m_pCurSMRule.Joint.SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");

				m_pCurSMRule.Joint.SetOvrdJointParamAttr("BoltsDiameter", axCheckBolts.Checked ? 1 : 0);
				m_pCurSMRule.Joint.SetOvrdJointParamAttr("BoltsStandard", axCheckBolts.Checked ? 1 : 0);
				m_pCurSMRule.Joint.SetOvrdJointParamAttr("BoltsMaterial", axCheckBolts.Checked ? 1 : 0);
				m_pCurSMRule.Joint.SetOvrdJointParamAttr("BoltsSet", axCheckBolts.Checked ? 1 : 0);
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Same pattern for the single clearance value and its attribute.
		/// </summary>
		private void axCheckClearance_CheckedChanged(object sender, EventArgs e)
		{
			try
			{
				m_pCurSMRule.Joint.SetOvrdJointParam(axClearance.DoubleValue, "PlateClearance");

				m_pCurSMRule.Joint.SetOvrdJointParamAttr("PlateClearance", axCheckClearance.Checked ? 1 : 0);
			}
			catch(Exception)
			{
			}
		}

	}
}
