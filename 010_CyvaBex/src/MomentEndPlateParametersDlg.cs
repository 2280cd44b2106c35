/*
 * A fixed dialog that edits the bolt and plate-clearance override parameters of a joint handed to
 * setJoint. setJoint reads each override from the joint, or a stored default when none is set, and
 * loads it into the bolt-standards control and the clearance unit control. It also sets the check
 * boxes from the override attributes. Every change event writes the control values straight back
 * to the joint, so the dialog has no apply step and only a Cancel button. setJoint must run before
 * the user interacts, since every handler uses m_pCurSMRule.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Reflection;

namespace CyvaBex {
	public class MomentEndPlateParametersDlg : System.Windows.Forms.Form {
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// Holds standard, set, material and diameter together, and raises one change event for
		/// each of the four.
		/// </summary>
		private AxASTCONTROLSLib.AxBoltStandards axBolts;
		/// <summary>
		/// Joint module given to setJoint; it stays null until then, and every handler casts its
		/// Joint to IStressModuleJoint.
		/// </summary>
		private AstSTEELAUTOMATIONLib.INodeStressAppModule m_pCurSMRule;
		private System.Windows.Forms.CheckBox axCheckBolts;
		private System.Windows.Forms.CheckBox axCheckClearance;
		/// <summary>
		/// The dialog's only button, wired as CancelButton, so Escape closes the dialog.
		/// </summary>
		private System.Windows.Forms.Button button1;
		private AxASTCONTROLSLib.AxAstUnitControl axClearance;
		
		public MomentEndPlateParametersDlg() {
			InitializeComponent();

      //
      // das Icon der Assembly übernehmen
      //
      Icon = System.Drawing.Icon.ExtractAssociatedIcon(Assembly.GetExecutingAssembly().Location);
			
			// The caption comes from a prompt lookup by numeric id rather than from the form
			// resources.
			string sTitle = DbUtils.getUPSPrompt(96359L);
			Text = sTitle;
		}

		/// <summary>
		/// With bReadOnly set, every control, the Cancel button included, is disabled after the
		/// values are loaded.
		/// </summary>
		public void setJoint(AstSTEELAUTOMATIONLib.INodeStressAppModule pVal, bool bReadOnly) {
			m_pCurSMRule = pVal;
			// The clearance control takes its units from the joint's units manager.
			axClearance.Units = (ValsaVel.IUnitsManager)((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).Units;

			// The set, grade and diameter overrides are read before any control value changes,
			// since the bolt change handlers write the shown values back to the joint. Each
			// branch reads its variable only when the lookup reports an override.
			object vBoltValue = null;
			object vBoltSet = null, vBoltGrade = null, vBoltDiameter = null;
			bool bBoltSet = Utils.getOvrdJointParameter(m_pCurSMRule, "BoltAssembly", ref vBoltSet);
			bool bBoltGrade = Utils.getOvrdJointParameter(m_pCurSMRule, "BoltGrade", ref vBoltGrade);
			bool bBoltDiameter = Utils.getOvrdJointParameter(m_pCurSMRule, "BoltDiameter", ref vBoltDiameter);
			// vBoltValue is reused below for PlateClearance, since each lookup overwrites it only
			// when it reports an override.
			if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltType", ref vBoltValue)) {
				axBolts.BoltStandard = (string)vBoltValue;
			} else {
				// Without an override, each bolt property falls back to its own stored default
				// key.
				axBolts.BoltStandard = Utils.getDefaultSTR("C401_Norm");
			}

			if (bBoltSet) {
				axBolts.BoltSet = (string)vBoltSet;
			} else {
				axBolts.BoltSet = Utils.getDefaultSTR("C401_Garnitur");
			}

			if (bBoltGrade) {
				axBolts.BoltMaterial = (string)vBoltGrade;
			} else {
				axBolts.BoltMaterial = Utils.getDefaultSTR("C401_Material");
			}

			if (bBoltDiameter) {
				// Unboxing with (double) needs the stored override to be a boxed double; any other
				// boxed type throws InvalidCastException.
				axBolts.BoltDiameter = (double)vBoltDiameter;
			} else {
				axBolts.BoltDiameter = Utils.getDefaultDBL("C401_Diameter");
			}

			if (Utils.getOvrdJointParameter(m_pCurSMRule, "PlateClearance", ref vBoltValue)) {
				axClearance.DoubleValue = (double)vBoltValue;
			} else {
				// Without a clearance override, the control shows 0.
				axClearance.DoubleValue = (double)0;
			}


			// Setting Checked raises CheckedChanged only when the state changes, and that handler
			// writes the values and attributes back to the joint.
			axCheckBolts.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "BoltDiameter");
			axCheckClearance.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "PlateClearance");

			// Controls holds only direct children, here all five, including both ActiveX hosts.
			foreach (Control c in this.Controls) {
				c.Enabled = !bReadOnly;
			}

			axBolts.Enabled = !bReadOnly;
			axClearance.Enabled = !bReadOnly;
		}
		
		/// <summary>
		/// Writes all four bolt values, not just the changed one, so the joint matches whatever the
		/// control now shows.
		/// </summary>
		private void axBolts_BoltDiameterChanged(object sender, System.EventArgs e) {
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltType");
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltGrade");
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltAssembly");
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltDiameter");
		}

		/// <summary>
		/// Same four writes as the diameter handler, triggered by a material change.
		/// </summary>
		private void axBolts_BoltMaterialChanged(object sender, System.EventArgs e) {
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltType");
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltGrade");
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltAssembly");
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltDiameter");
		}

		/// <summary>
		/// Same four writes, triggered by a set change.
		/// </summary>
		private void axBolts_BoltSetChanged(object sender, System.EventArgs e) {
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltType");
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltGrade");
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltAssembly");
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltDiameter");
		}

		/// <summary>
		/// Same four writes, triggered by a standard change.
		/// </summary>
		private void axBolts_BoltStandardChanged(object sender, System.EventArgs e) {
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltType");
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltGrade");
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltAssembly");
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltDiameter");
		}

		/// <summary>
		/// Writes the four values and then sets each attribute to 1 when checked and 0 when
		/// unchecked.
		/// </summary>
		private void axCheckBolts_CheckedChanged(object sender, System.EventArgs e) {
			// Exceptions are discarded, so a failure partway keeps the writes made before it.
			try {
				((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltType");
				((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltGrade");
				((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltAssembly");
				((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltDiameter");
				((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltDiameter", axCheckBolts.Checked ? 1 : 0);
				((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltType", axCheckBolts.Checked ? 1 : 0);
				((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltGrade", axCheckBolts.Checked ? 1 : 0);
				((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltAssembly", axCheckBolts.Checked ? 1 : 0);
			} catch (Exception) {
			}
		}

		/// <summary>
		/// Writes the clearance on every value change, whether or not the clearance box is checked.
		/// </summary>
		private void axClearance_ValueChanged(object sender, System.EventArgs e) {
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axClearance.DoubleValue, "PlateClearance");
		}

		/// <summary>
		/// Rewrites the current clearance, then sets its attribute to 1 or 0 from the check box,
		/// and discards any exception.
		/// </summary>
		private void axCheckClearance_CheckedChanged(object sender, System.EventArgs e) {
			try {
				((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axClearance.DoubleValue, "PlateClearance");
				((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("PlateClearance", axCheckClearance.Checked ? 1 : 0);
			} catch (Exception) {
			}
		}
		/// <summary>
		/// Die verwendeten Ressourcen bereinigen.
		/// </summary>
		protected override void Dispose(bool disposing) {
			// Only a disposing call releases the designer container; a finalizer call skips
			// managed components.
			if (disposing) {
				if (components != null) {
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		
		#region Vom Windows Form-Designer generierter Code
		/// <summary>
		/// Erforderliche Methode für die Designerunterstützung. Der Inhalt der Methode darf
		/// nicht mit dem Code-Editor geändert werden.
		/// </summary>
		private void InitializeComponent() {
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MomentEndPlateParametersDlg));
			this.axBolts = new AxASTCONTROLSLib.AxBoltStandards();
			this.axCheckBolts = new System.Windows.Forms.CheckBox();
			this.axCheckClearance = new System.Windows.Forms.CheckBox();
			this.button1 = new System.Windows.Forms.Button();
			this.axClearance = new AxASTCONTROLSLib.AxAstUnitControl();
			((System.ComponentModel.ISupportInitialize)(this.axBolts)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.axClearance)).BeginInit();
			this.SuspendLayout();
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
			// axCheckBolts
			// 
			resources.ApplyResources(this.axCheckBolts, "axCheckBolts");
			this.axCheckBolts.Name = "axCheckBolts";
			this.axCheckBolts.UseVisualStyleBackColor = true;
			this.axCheckBolts.CheckedChanged += new System.EventHandler(this.axCheckBolts_CheckedChanged);
			// 
			// axCheckClearance
			// 
			resources.ApplyResources(this.axCheckClearance, "axCheckClearance");
			this.axCheckClearance.Name = "axCheckClearance";
			this.axCheckClearance.UseVisualStyleBackColor = true;
			this.axCheckClearance.CheckedChanged += new System.EventHandler(this.axCheckClearance_CheckedChanged);
			// 
			// button1
			// 
			this.button1.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.button1, "button1");
			this.button1.Name = "button1";
			this.button1.TabStop = false;
			this.button1.UseVisualStyleBackColor = true;
			// 
			// axClearance
			// 
			resources.ApplyResources(this.axClearance, "axClearance");
			this.axClearance.Name = "axClearance";
			this.axClearance.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axClearance.OcxState")));
			this.axClearance.ValueChanged += new System.EventHandler(this.axClearance_ValueChanged);
			// 
			// MomentEndPlateParametersDlg
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.button1;
			this.Controls.Add(this.axClearance);
			this.Controls.Add(this.axBolts);
			this.Controls.Add(this.button1);
			this.Controls.Add(this.axCheckClearance);
			this.Controls.Add(this.axCheckBolts);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "MomentEndPlateParametersDlg";
			this.ShowInTaskbar = false;
			((System.ComponentModel.ISupportInitialize)(this.axBolts)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.axClearance)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
