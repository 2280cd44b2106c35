/*
 * Builds a fixed dialog for editing the bolt and plate-clearance override parameters of one
 * stress-module joint. The caller passes the joint rule to setJoint, which fills the controls from
 * stored overrides or defaults and can lock the dialog read-only. After that, each change in the
 * bolt control, the clearance control or either checkbox writes values straight back to the joint
 * through SetOvrdJointParam and SetOvrdJointParamAttr. All handlers share m_pCurSMRule, so
 * setJoint must run before the user can edit anything.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using Ast = AstSTEELAUTOMATIONLib;

namespace CyvaBex
{
	/// <summary>
	/// Summary description for DoubleSideEndPlatebasic dialog.
	/// </summary>
	public class DoubleSideEndPlateParametersDlg : System.Windows.Forms.Form
	{
        #region Class members declaration

        /// <summary>
        /// Joint rule being edited; null until setJoint runs, and every change handler dereferences
        /// it to reach the joint.
        /// </summary>
        private Ast.INodeStressAppModule m_pCurSMRule;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// ActiveX bolt picker holding four linked values: standard, set, material and diameter.
        /// Any one of its change events rewrites all four overrides.
        /// </summary>
        private AxASTCONTROLSLib.AxBoltStandards axBolts;
        /// <summary>
        /// ActiveX unit-aware value box whose single value feeds both PlateClearance1 and
        /// PlateClearance2.
        /// </summary>
        private AxASTCONTROLSLib.AxAstUnitControl axClearance;
        /// <summary>
        /// Toggles the override attribute (1 or 0) on all four bolt parameters together.
        /// </summary>
        private System.Windows.Forms.CheckBox axCheckBolts;
        /// <summary>
        /// Toggles the override attribute on both plate-clearance parameters together.
        /// </summary>
        private System.Windows.Forms.CheckBox axCheckClearance;

        #endregion

				#region Class constructors/destructors


        /// <summary>
        /// 
        /// </summary>
        public DoubleSideEndPlateParametersDlg()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			//
			// Extract the window icon from the dll
			//
            Icon = System.Drawing.Icon.ExtractAssociatedIcon(System.Reflection.Assembly.GetExecutingAssembly().Location);

            //
            // Set formular dialog title
            //
            string strTitle = DbUtils.getUPSPrompt(96355L);
            // The caption is looked up by numeric ID in the prompt table, not hard-coded, so it
            // follows the prompt resources.
            Text = strTitle;
		}

        #endregion


        #region Public methods implementation

        /// <summary>
        /// 
        /// </summary>
        /// <param name="pVal"></param>
        /// <param name="bReadOnly"></param>
        //-------------------------------------------------------------------------------
        public void setJoint(Ast.INodeStressAppModule pVal, bool bReadOnly)
        {
            // Stored first because every later step reads through it, and the handlers wired in
            // InitializeComponent write through it.
            m_pCurSMRule = pVal;

            // update unit control
            axClearance.Units = (ValsaVel.IUnitsManager)((Ast.IStressModuleJoint)m_pCurSMRule.Joint).Units;

            // One holder serves every lookup below. It is only cast when the lookup returns true,
            // so a stale value from an earlier parameter is never used.
            object val = null;

            // When the joint has a stored override, that value is shown. Otherwise the default
            // named by the key string is used.
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsStandard", ref val))
            {
                axBolts.BoltStandard = (string)val;
            }
            else
            {
                // The fallback comes from the defaults store by key, so a joint with no override
                // shows the configured default rather than an empty field.
                axBolts.BoltStandard = Utils.getDefaultSTR("C401_Norm");
            }

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsSet", ref val))
            {
                axBolts.BoltSet = (string)val;
            }
            else
            {
                axBolts.BoltSet = Utils.getDefaultSTR("C401_Garnitur");
            }

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsMaterial", ref val))
            {
                axBolts.BoltMaterial = (string)val;
            }
            else
            {
                axBolts.BoltMaterial = Utils.getDefaultSTR("C401_Material");
            }

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsDiameter", ref val))
            {
                // Unboxing with (double) requires the stored object to be a boxed double. Any
                // other numeric type throws InvalidCastException here.
                axBolts.BoltDiameter = (double)val;
            }
            else
            {
                axBolts.BoltDiameter = Utils.getDefaultDBL("C401_Diameter");
            }

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "PlateClearance1", ref val))
            {
                axClearance.DoubleValue = (double)val;
            }
            else
            {
                // With no stored override, the clearance starts at zero.
                axClearance.DoubleValue = 0;
            }

            if (Utils.getOvrdJointParameter(m_pCurSMRule, "PlateClearance2", ref val))
            {
                axClearance.DoubleValue = (double)val;
            }
            else
            {
                axClearance.DoubleValue = 0;
            }

            // update checkboxes states
            axCheckBolts.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "BoltsDiameter");
            axCheckClearance.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "PlateClearance1");
            axCheckClearance.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "PlateClearance2");

            // Every child control follows the read-only flag, so a read-only dialog shows the
            // values but no handler can be triggered by the user.
            foreach (Control objCtrl in Controls)
            {
                objCtrl.Enabled = !bReadOnly;
            }

            axBolts.Enabled = !bReadOnly;
            axClearance.Enabled = !bReadOnly;
        }

        #endregion


        #region Message map and handlers
		
        //-------------------------------------------------------------------------------
		private void axBolts_BoltDiameterChanged(object sender, System.EventArgs e)
		{
            ((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
            ((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
            ((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
            ((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
		}

        //-------------------------------------------------------------------------------
		private void axBolts_BoltMaterialChanged(object sender, System.EventArgs e)
		{
            ((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
            ((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
            ((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
            ((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
		}

        //-------------------------------------------------------------------------------
		private void axBolts_BoltSetChanged(object sender, System.EventArgs e)
		{
            ((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
            ((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
            ((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
            ((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
		}

        //-------------------------------------------------------------------------------
		private void axBolts_BoltStandardChanged(object sender, System.EventArgs e)
		{
            ((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
            ((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
            ((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
            ((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
		}

        //-------------------------------------------------------------------------------
		private void axClearance_ValueChanged(object sender, System.EventArgs e)
		{
			((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axClearance.DoubleValue,
				"PlateClearance1");
			((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axClearance.DoubleValue,
				"PlateClearance2");		
		}

        //-------------------------------------------------------------------------------
		private void axCheckBolts_CheckedChanged(object sender, System.EventArgs e)
		{
			// Writes the current bolt values first and then sets the override flag on all four
			// parameters. Exceptions from the joint are caught and dropped, so a failed write
			// leaves the checkbox as toggled.
			try
			{
				((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, 
					"BoltsStandard");
				((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, 
					"BoltsMaterial");
				((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, 
					"BoltsSet");
				((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, 
					"BoltsDiameter");
				((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsDiameter", 
					axCheckBolts.Checked ? 1 : 0);
				((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsStandard", 
					axCheckBolts.Checked ? 1 : 0);
				((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsMaterial", 
					axCheckBolts.Checked ? 1 : 0);
				((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsSet", 
					axCheckBolts.Checked ? 1 : 0);
			}
			catch (Exception)
			{
				
			}
		}

        //-------------------------------------------------------------------------------
		private void axCheckClearance_CheckedChanged(object sender, System.EventArgs e)
		{
			// Writes the clearance value to each parameter before setting that parameter's
			// override flag. Failures are swallowed in the same way as in the bolt checkbox
			// handler.
			try
			{
				((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axClearance.DoubleValue,
					"PlateClearance1");
				((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("PlateClearance1", 
					axCheckClearance.Checked ? 1 : 0);
				((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axClearance.DoubleValue,
					"PlateClearance2");
				((Ast.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("PlateClearance2", 
					axCheckClearance.Checked ? 1 : 0);
			}
			catch (Exception)
			{
				
			}
		} 
		
		#endregion

		#region Windows Form Designer generated code
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
        //-------------------------------------------------------------------------------
        protected override void Dispose( bool disposing )
		{
			// Designer components are released only on an explicit Dispose. A finalizer call
			// (disposing false) skips them.
			if( disposing )
			{
                if(components != null)
				{
					components.Dispose();
				}
			}
			// The base form always gets its chance to release the window handle and child
			// controls.
			base.Dispose( disposing );
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
        //-------------------------------------------------------------------------------
        private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DoubleSideEndPlateParametersDlg));
            this.axBolts = new AxASTCONTROLSLib.AxBoltStandards();
            this.axClearance = new AxASTCONTROLSLib.AxAstUnitControl();
            this.axCheckBolts = new System.Windows.Forms.CheckBox();
            this.axCheckClearance = new System.Windows.Forms.CheckBox();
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
            // axClearance
            // 
            resources.ApplyResources(this.axClearance, "axClearance");
            this.axClearance.Name = "axClearance";
            this.axClearance.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axClearance.OcxState")));
            this.axClearance.ValueChanged += new System.EventHandler(this.axClearance_ValueChanged);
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
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.axCheckClearance);
            this.Controls.Add(this.axCheckBolts);
            this.Controls.Add(this.axClearance);
            this.Controls.Add(this.axBolts);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DoubleSideEndPlateParametersDlg";
            this.ShowInTaskbar = false;
            ((System.ComponentModel.ISupportInitialize)(this.axBolts)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.axClearance)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

		}

		#endregion

	}
}
