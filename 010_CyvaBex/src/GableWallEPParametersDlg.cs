/*
 * Edits a gable wall end-plate joint's bolt override parameters. setJoint fills the bolt control
 * from the joint's stored overrides, or from defaults where none exist. After that, any bolt
 * change writes all four values back at once. The checkbox toggles the override attribute of those
 * four keys, after first writing the current values. Every handler goes through the joint
 * reference that setJoint stores, so setJoint has to run before any edit, and nothing here undoes
 * writes when the dialog closes.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Reflection;

namespace CyvaBex {
	/// <summary>
	/// Dialog for a gable wall end-plate joint's bolt set, written straight into the joint's
	/// override parameters as the user edits.
	/// </summary>
	public class GableWallEPParametersDlg : System.Windows.Forms.Form {
		private System.ComponentModel.IContainer components;
		private AxASTCONTROLSLib.AxBoltStandards axBolts;
		private AstSTEELAUTOMATIONLib.INodeStressAppModule m_pCurSMRule;
		private System.Windows.Forms.CheckBox axCheckBolts;
		private System.Windows.Forms.Button button1;
		
		public GableWallEPParametersDlg() {
			InitializeComponent();

			Icon = System.Drawing.Icon.ExtractAssociatedIcon(Assembly.GetExecutingAssembly().Location);
			
			string sTitle = DbUtils.getUPSPrompt(96358L);
			Text = sTitle;
		}

		public void setJoint(AstSTEELAUTOMATIONLib.INodeStressAppModule pVal, bool bReadOnly) {
			// The change handlers dereference this field, so it is set before any control value.
			m_pCurSMRule = pVal;

			// One variable is reused for all four lookups, and each branch reads it only when its
			// own lookup returned true, so a value left over from an earlier key is not used. The
			// diameter must come back as a boxed double, because unboxing any other numeric type
			// throws InvalidCastException.
			object vBoltValue = null;
			if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltType", ref vBoltValue)) {
				axBolts.BoltStandard = (string)vBoltValue;
			} else {
				axBolts.BoltStandard = Utils.getDefaultSTR("C401_Norm");
			}

			if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltAssembly", ref vBoltValue)) {
				axBolts.BoltSet = (string)vBoltValue;
			} else {
				axBolts.BoltSet = Utils.getDefaultSTR("C401_Garnitur");
			}

			if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltGrade", ref vBoltValue)) {
				axBolts.BoltMaterial = (string)vBoltValue;
			} else {
				axBolts.BoltMaterial = Utils.getDefaultSTR("C401_Material");
			}

			if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltDiameter", ref vBoltValue)) {
				axBolts.BoltDiameter = (double)vBoltValue;
			} else {
				axBolts.BoltDiameter = Utils.getDefaultDBL("C401_Diameter");
			}

			// Changing Checked raises CheckedChanged, which writes the shown values and flags back.
			axCheckBolts.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "BoltDiameter");

			// Only the form's direct children are switched: the bolt control, the checkbox and the
			// Cancel button.
			foreach (Control c in this.Controls) {
				c.Enabled = !bReadOnly;
			}
		}
		
		/// <summary>
		/// A change of any bolt value writes all four, so the joint always gets a matching standard,
		/// grade, set and diameter.
		/// </summary>
		private void axBolts_Changed(object sender, System.EventArgs e) {
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltType");
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltGrade");
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltAssembly");
			((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltDiameter");
		}

		private void axCheckBolts_CheckedChanged(object sender, System.EventArgs e) {
			try {
				axBolts_Changed(sender, e);
				((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltDiameter", axCheckBolts.Checked ? 1 : 0);
				((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltType", axCheckBolts.Checked ? 1 : 0);
				((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltGrade", axCheckBolts.Checked ? 1 : 0);
				((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltAssembly", axCheckBolts.Checked ? 1 : 0);
			} catch (Exception) {
			}
		}

		protected override void Dispose(bool disposing) {
			if (disposing) {
				if (components != null) {
					// InitializeComponent never assigns components, so this null check skips it
					// and only the base disposal runs.
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		
		#region Windows Form Designer generated code
		/// <summary>
		/// All four bolt events share one handler, so altering any single property rewrites all
		/// four keys. The Cancel button closes with DialogResult.Cancel but does not roll back
		/// writes already made to the joint.
		/// </summary>
		private void InitializeComponent() {
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GableWallEPParametersDlg));
			this.axBolts = new AxASTCONTROLSLib.AxBoltStandards();
			this.axCheckBolts = new System.Windows.Forms.CheckBox();
			this.button1 = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.axBolts)).BeginInit();
			this.SuspendLayout();
			// 
			// axBolts
			// 
			resources.ApplyResources(this.axBolts, "axBolts");
			this.axBolts.Name = "axBolts";
			this.axBolts.BoltDiameterChanged += new System.EventHandler(this.axBolts_Changed);
			this.axBolts.BoltStandardChanged += new System.EventHandler(this.axBolts_Changed);
			this.axBolts.BoltMaterialChanged += new System.EventHandler(this.axBolts_Changed);
			this.axBolts.BoltSetChanged += new System.EventHandler(this.axBolts_Changed);
			// 
			// axCheckBolts
			// 
			resources.ApplyResources(this.axCheckBolts, "axCheckBolts");
			this.axCheckBolts.Name = "axCheckBolts";
			this.axCheckBolts.UseVisualStyleBackColor = true;
			this.axCheckBolts.CheckedChanged += new System.EventHandler(this.axCheckBolts_CheckedChanged);
			// 
			// button1
			// 
			this.button1.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.button1, "button1");
			this.button1.Name = "button1";
			this.button1.TabStop = false;
			this.button1.UseVisualStyleBackColor = true;
			// 
			// GableWallEPParametersDlg
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.button1;
			this.Controls.Add(this.axBolts);
			this.Controls.Add(this.button1);
			this.Controls.Add(this.axCheckBolts);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "GableWallEPParametersDlg";
			this.ShowInTaskbar = false;
			((System.ComponentModel.ISupportInitialize)(this.axBolts)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
