/*
 * A dialog for the bolt parameters of a joint, built around an ActiveX bolt control and one
 * checkbox. setJoint loads the standard, set, material and diameter from the joint's overrides,
 * falling back to stored defaults, and decides whether the controls can be edited. After that, a
 * change to any one of the four bolt values writes all four back to the joint as overrides. The
 * checkbox also switches the override attribute for all four parameters together. setJoint must
 * run before any change event fires, because every handler uses the joint it stores.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using AstSTEELAUTOMATIONLib;


namespace CyvaBex
{
	/// <summary>
	/// Summary description for FrontPlateSpliceParametersDlg.
	/// </summary>
	public class FrontPlateSpliceParametersDlg : System.Windows.Forms.Form
	{
		/// <summary>
		/// Joint module passed to setJoint. It stays null until then, and every change handler
		/// reads its Joint.
		/// </summary>
		private INodeStressAppModule m_pCurSMRule = null;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;
		private AxASTCONTROLSLib.AxBoltStandards axBolts;
		private System.Windows.Forms.CheckBox axCheckBolts;

		public FrontPlateSpliceParametersDlg()
		{
			//Item 130879: Icon missing
			InitializeComponent();
			// The form icon is the one associated with the executing assembly's file.
			Icon = System.Drawing.Icon.ExtractAssociatedIcon(System.Reflection.Assembly.GetExecutingAssembly().Location);
			
			//CR 76039 Title Dialog "UPS Connection"
			string strPrompt = DbUtils.getUPSPrompt(96357L);
			this.Text = strPrompt;
		}

		/// <summary>
		/// When bReadOnly is true, every control is disabled so the values can only be viewed.
		/// </summary>
		public void setJoint(INodeStressAppModule pVal, bool bReadOnly)
		{
			// Stored before the bolt properties below are set, so any change event raised while
			// loading already finds the joint.
			m_pCurSMRule = pVal;

			// One holder is reused for all four lookups. Each cast assumes the override holds a
			// string, or a double for the diameter.
			object pOvrd = null;
			if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsStandard",ref pOvrd))
			{
				axBolts.BoltStandard = (string)pOvrd;
			}
			else
			{
				axBolts.BoltStandard = Utils.getDefaultSTR("C401_Norm");
			}
			if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsSet", ref pOvrd))
			{
				axBolts.BoltSet = (string)pOvrd;
			}
			else
			{
				axBolts.BoltSet = Utils.getDefaultSTR("C401_Garnitur");
			}
			if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsMaterial", ref pOvrd))
			{
				axBolts.BoltMaterial = (string)pOvrd;
			}
			else
			{
				axBolts.BoltMaterial = Utils.getDefaultSTR("C401_Material");
			}
			if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsDiameter", ref pOvrd))
			{
				axBolts.BoltDiameter = (double)pOvrd;
			}
			else
			{
				axBolts.BoltDiameter = Utils.getDefaultDBL("C401_Diameter");
			}

			// Only the BoltsDiameter attribute is read, because the checkbox handler always writes
			// the same flag to all four parameters. Setting Checked to a new value raises
			// CheckedChanged, which writes the values and attributes back.
			axCheckBolts.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "BoltsDiameter");	// we check always the same thing

			// This loop includes axBolts, since it is in Controls.
			foreach(System.Windows.Forms.Control oControl in Controls)
				oControl.Enabled = !bReadOnly;
			axBolts.Enabled = !bReadOnly;
		}

		/// <summary>
		/// All four values are written, not only the one that changed, so the joint always holds a
		/// complete matching set. The three handlers below do the same.
		/// </summary>
		private void axBolts_BoltDiameterChanged(object sender, System.EventArgs e)
		{
			((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
			((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
			((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
			((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
		}

		private void axBolts_BoltMaterialChanged(object sender, System.EventArgs e)
		{
			((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
			((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
			((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
			((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
		}

		private void axBolts_BoltSetChanged(object sender, System.EventArgs e)
		{
			((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
			((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
			((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
			((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
		}

		private void axBolts_BoltStandardChanged(object sender, System.EventArgs e)
		{
			((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
			((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
			((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
			((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");

		}

		/// <summary>
		/// Rewrites the four values, then sets their override attribute to 1 when checked and 0
		/// when unchecked.
		/// </summary>
		private void axCheckBolts_CheckedChanged(object sender, System.EventArgs e)
		{
			// Any exception from the joint calls is caught and discarded, so the checkbox change
			// raises no error.
			try
			{
				((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
				((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
				((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
				((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");

				((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsDiameter", axCheckBolts.Checked ? 1 : 0);
				((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsStandard", axCheckBolts.Checked ? 1 : 0);
				((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsMaterial", axCheckBolts.Checked ? 1 : 0);
				((IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsSet", axCheckBolts.Checked ? 1 : 0);
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Owned components are released only on an explicit dispose, not during finalization.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FrontPlateSpliceParametersDlg));
			this.axBolts = new AxASTCONTROLSLib.AxBoltStandards();
			this.axCheckBolts = new System.Windows.Forms.CheckBox();
			((System.ComponentModel.ISupportInitialize)(this.axBolts)).BeginInit();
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
			// FrontPlateSpliceParametersDlg
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.axCheckBolts);
			this.Controls.Add(this.axBolts);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FrontPlateSpliceParametersDlg";
			this.ShowInTaskbar = false;
			((System.ComponentModel.ISupportInitialize)(this.axBolts)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
