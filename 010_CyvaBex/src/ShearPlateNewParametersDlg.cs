/*
 * Edits the override parameters of one stress-module joint: bolts, plate side, plate shape, beam
 * stiffener, column stiffener and cut-back clearance. setJoint must run first. It stores the
 * joint, fills each control from an overridden value or a default, ticks each check box from the
 * parameter's override attribute, and then enables or disables the controls. After that, each
 * control's change event writes its current value straight back to the joint with
 * SetOvrdJointParam. Each check box event writes the value and then sets that parameter's
 * attribute to 1 or 0. No OK step exists, so edits take effect as they happen.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using AxASTCONTROLSLib;

namespace CyvaBex
{
	public class ShearPlateNewParametersDlg : System.Windows.Forms.Form
	{
        /// <summary>
        /// Joint whose parameters are read and written. It is null until setJoint assigns it, and
        /// every event handler dereferences it.
        /// </summary>
        private AstSTEELAUTOMATIONLib.INodeStressAppModule m_pCurSMRule;

		/// <summary>
		/// Designer container released in Dispose. InitializeComponent never assigns it, so here it
		/// stays null.
		/// </summary>
		private System.ComponentModel.Container components = null;
        /// <summary>
        /// Its DialogResult is Cancel, so clicking it closes the dialog. Edits already written to
        /// the joint are not undone.
        /// </summary>
        private Button button1;
        private AxBoltStandards axBolts;
        private AxAstUnitControl axClearance;
        private AxAstCheckBoxControl axCreateStiffener;
        private AxAstComboTableControl axPlateShape;
        private AxAstComboTableControl axPlateSide;
        /// <summary>
        /// Each box drives the override attribute of its parameter through SetOvrdJointParamAttr.
        /// axCheckBolts covers all four bolt parameters at once.
        /// </summary>
        private CheckBox axCheckBolts;
        private CheckBox axCheckPlateSide;
        private CheckBox axCheckPlateShape;
        private CheckBox axCheckCreateStiffener;
        private CheckBox axCheckCreateColumnStiffener;
        private CheckBox axCheckClearance;
        private GroupBox groupBox_BeamStiff;
        private GroupBox groupBox_ColumnStiff;
        private AxAstComboTableControl axCreateColumnStiffener;

		public ShearPlateNewParametersDlg()
		{
			InitializeComponent();

			// Uses the icon of the executing assembly's file as the window icon.
			Icon = System.Drawing.Icon.ExtractAssociatedIcon(System.Reflection.Assembly.GetExecutingAssembly().Location);
            // Group box and window captions come from DbUtils.getUPSPrompt by prompt number.
            this.groupBox_BeamStiff.Text = DbUtils.getUPSPrompt(96247);
            this.groupBox_ColumnStiff.Text = DbUtils.getUPSPrompt(96248);
            this.Text = DbUtils.getUPSPrompt(96360);
		}

        /// <summary>
        /// Loads the joint's current settings into the controls. bReadOnly only changes whether the
        /// controls can be used; the handlers still write back when they fire.
        /// </summary>
        public void setJoint(AstSTEELAUTOMATIONLib.INodeStressAppModule pVal, bool bReadOnly)
        {
            m_pCurSMRule = pVal;
            // The clearance control takes the joint's unit system, so CutBack is shown and entered
            // in those units.
            axClearance.Units = (ValsaVel.IUnitsManager)((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).Units;

            // try to get overridden parameters
            // if no overridden values got them from default values
            object val = null;
            // For each parameter an override wins, else a default applies. The casts assume the
            // stored types: strings for bolt names, double for diameter and CutBack, int for
            // indices. A value of another type throws InvalidCastException here.
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsStandard", ref val))
                this.axBolts.BoltStandard = (string)val;
            else
                this.axBolts.BoltStandard = Utils.getDefaultSTR("C401_Norm");
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsSet", ref val))
                this.axBolts.BoltSet = (string)val;
            else
                this.axBolts.BoltSet = Utils.getDefaultSTR("C401_Garnitur");
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsMaterial", ref val))
                this.axBolts.BoltMaterial = (string)val;
            else
                this.axBolts.BoltMaterial = Utils.getDefaultSTR("C401_Material");
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsDiameter", ref val))
                this.axBolts.BoltDiameter = (double)val;
            else
                this.axBolts.BoltDiameter = Utils.getDefaultDBL("C401_Diameter");
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "ChangeSide", ref val))
                this.axPlateSide.comboIndex = (int)val;
            else
                this.axPlateSide.comboIndex = 0;
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "PlateType", ref val))
                this.axPlateShape.comboIndex = (int)val;
            else
                this.axPlateShape.comboIndex = 0;
            // CreateStiffener is stored as an int. Only 1 reads as true, and any other number
            // reads as false.
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "CreateStiffener", ref val))
                this.axCreateStiffener.Value = ((int)val) == 1 ? true : false; 
            else
                this.axCreateStiffener.Value = false;
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "CreateColumnStiff", ref val))
                this.axCreateColumnStiffener.comboIndex = (int)val;
            else
                this.axCreateColumnStiffener.comboIndex = 0;
            if (Utils.getOvrdJointParameter(m_pCurSMRule, "CutBack", ref val))
                this.axClearance.DoubleValue = (double)val;
            else
                this.axClearance.DoubleValue = 10.0;

            // Check boxes are set after the values are loaded. Setting Checked to a new value
            // raises CheckedChanged, and those handlers write the control values back, so they
            // must already hold the loaded ones. For bolts, only the BoltsDiameter attribute is
            // read, though the handler sets all four.
            axCheckBolts.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "BoltsDiameter");
            axCheckPlateSide.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "ChangeSide");
            axCheckPlateShape.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "PlateType");
            axCheckCreateStiffener.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "CreateStiffener");
            axCheckCreateColumnStiffener.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "CreateColumnStiff");
            this.axCheckClearance.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "CutBack");

            // Covers every top-level control, including both group boxes and so the controls
            // inside them, and button1.
            foreach (Control childControl in this.Controls)
            {
                childControl.Enabled = !bReadOnly;
            }

            // The ActiveX controls are also set directly, covering the two that sit inside the
            // group boxes rather than in this.Controls.
            this.axBolts.Enabled = !bReadOnly;
            this.axPlateSide.Enabled = !bReadOnly;
            this.axPlateShape.Enabled = !bReadOnly;
            this.axCreateStiffener.Enabled = !bReadOnly;
            this.axCreateColumnStiffener.Enabled = !bReadOnly;
            this.axClearance.Enabled = !bReadOnly;
        }

        /// <summary>
        /// Any one bolt change writes all four bolt fields. This keeps the stored standard,
        /// material, set and diameter matching what the bolt control shows together.
        /// </summary>
        private void axBolts_BoltDiameterChanged(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axBolts.BoltStandard, "BoltsStandard");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axBolts.BoltMaterial, "BoltsMaterial");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axBolts.BoltSet, "BoltsSet");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axBolts.BoltDiameter, "BoltsDiameter");
        }

        /// <summary>
        /// Same four-field write as on a diameter change.
        /// </summary>
        private void axBolts_BoltMaterialChanged(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axBolts.BoltStandard, "BoltsStandard");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axBolts.BoltMaterial, "BoltsMaterial");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axBolts.BoltSet, "BoltsSet");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axBolts.BoltDiameter, "BoltsDiameter");
        }

        /// <summary>
        /// Same four-field write as on a diameter change.
        /// </summary>
        private void axBolts_BoltSetChanged(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axBolts.BoltStandard, "BoltsStandard");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axBolts.BoltMaterial, "BoltsMaterial");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axBolts.BoltSet, "BoltsSet");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axBolts.BoltDiameter, "BoltsDiameter");
        }

        /// <summary>
        /// Same four-field write as on a diameter change.
        /// </summary>
        private void axBolts_BoltStandardChanged(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axBolts.BoltStandard, "BoltsStandard");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axBolts.BoltMaterial, "BoltsMaterial");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axBolts.BoltSet, "BoltsSet");
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axBolts.BoltDiameter, "BoltsDiameter");
        }

        /// <summary>
        /// Stores the combo index, not its text, matching the int cast in setJoint.
        /// </summary>
        private void axPlateSide_SelChanged(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axPlateSide.comboIndex, "ChangeSide");
        }

        private void axPlateShape_SelChange(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axPlateShape.comboIndex, "PlateType");
        }

        /// <summary>
        /// Converts the bool to 1 or 0, the form setJoint reads back.
        /// </summary>
        private void axCreateStiffener_Clicked(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axCreateStiffener.Value ? 1 : 0, "CreateStiffener");
        }

        private void axCreateColumnStiffener_SelChange(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axCreateColumnStiffener.comboIndex, "CreateColumnStiff");
        }

        /// <summary>
        /// Stored as a double, matching the cast setJoint uses when reading CutBack.
        /// </summary>
        private void axClearance_ValueChanged(object sender, EventArgs e)
        {
            ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam((double)this.axClearance.DoubleValue, "CutBack");

        }

        /// <summary>
        /// Writes the current bolt values first, then marks all four bolt attributes 1 when ticked
        /// or 0 when cleared. Any exception from the joint is swallowed, so a failed write leaves
        /// the box toggled with no message.
        /// </summary>
        private void axCheckBolts_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axBolts.BoltStandard, "BoltsStandard");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axBolts.BoltMaterial, "BoltsMaterial");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axBolts.BoltSet, "BoltsSet");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axBolts.BoltDiameter, "BoltsDiameter");

                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsDiameter", axCheckBolts.Checked ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsStandard", axCheckBolts.Checked ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsMaterial", axCheckBolts.Checked ? 1 : 0);
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsSet", axCheckBolts.Checked ? 1 : 0);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Same pattern for ChangeSide: store the index, then set its attribute from the box;
        /// errors are ignored.
        /// </summary>
        private void axCheckPlateSide_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axPlateSide.comboIndex, "ChangeSide");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("ChangeSide", axCheckPlateSide.Checked ? 1 : 0);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Same pattern for PlateType.
        /// </summary>
        private void axCheckPlateShape_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axPlateShape.comboIndex, "PlateType");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("PlateType", axCheckPlateShape.Checked ? 1 : 0);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Same pattern for CreateStiffener, stored as 1 or 0 before its attribute is set.
        /// </summary>
        private void axCheckCreateStiffener_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axCreateStiffener.Value ? 1 : 0, "CreateStiffener");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("CreateStiffener", axCheckCreateStiffener.Checked ? 1 : 0);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Same pattern for CreateColumnStiff.
        /// </summary>
        private void axCheckCreateColumnStiffener_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(this.axCreateColumnStiffener.comboIndex, "CreateColumnStiff");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("CreateColumnStiff", axCheckCreateColumnStiffener.Checked ? 1 : 0);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Same pattern for CutBack, stored as a double before its attribute is set.
        /// </summary>
        private void axCheckClearance_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam((double)this.axClearance.DoubleValue, "CutBack");
                ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("CutBack", axCheckClearance.Checked ? 1 : 0);

            }
            catch (Exception)
            {
            }

				}
		
			/// <summary>
			/// Releases the components container when disposing explicitly, then lets the form
			/// dispose its controls.
			/// </summary>
			protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
				}

		#region Windows Form Designer generated code
		/// <summary>
		/// Creates the controls, loads their layout and ActiveX state from the form's resources,
		/// and wires every change event. BeginInit and EndInit bracket the ActiveX setup so each
		/// control applies its saved state once. Because events are wired here, any that fire
		/// before setJoint would find m_pCurSMRule null.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ShearPlateNewParametersDlg));
			this.button1 = new System.Windows.Forms.Button();
			this.axBolts = new AxASTCONTROLSLib.AxBoltStandards();
			this.axClearance = new AxASTCONTROLSLib.AxAstUnitControl();
			this.axCreateStiffener = new AxASTCONTROLSLib.AxAstCheckBoxControl();
			this.axPlateShape = new AxASTCONTROLSLib.AxAstComboTableControl();
			this.axPlateSide = new AxASTCONTROLSLib.AxAstComboTableControl();
			this.axCheckBolts = new System.Windows.Forms.CheckBox();
			this.axCheckPlateSide = new System.Windows.Forms.CheckBox();
			this.axCheckPlateShape = new System.Windows.Forms.CheckBox();
			this.axCheckCreateStiffener = new System.Windows.Forms.CheckBox();
			this.axCheckCreateColumnStiffener = new System.Windows.Forms.CheckBox();
			this.axCheckClearance = new System.Windows.Forms.CheckBox();
			this.groupBox_BeamStiff = new System.Windows.Forms.GroupBox();
			this.groupBox_ColumnStiff = new System.Windows.Forms.GroupBox();
			this.axCreateColumnStiffener = new AxASTCONTROLSLib.AxAstComboTableControl();
			((System.ComponentModel.ISupportInitialize)(this.axBolts)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.axClearance)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.axCreateStiffener)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.axPlateShape)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.axPlateSide)).BeginInit();
			this.groupBox_BeamStiff.SuspendLayout();
			this.groupBox_ColumnStiff.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.axCreateColumnStiffener)).BeginInit();
			this.SuspendLayout();
			// 
			// button1
			// 
			this.button1.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.button1, "button1");
			this.button1.Name = "button1";
			this.button1.TabStop = false;
			this.button1.UseVisualStyleBackColor = true;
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
			// axCreateStiffener
			// 
			resources.ApplyResources(this.axCreateStiffener, "axCreateStiffener");
			this.axCreateStiffener.Name = "axCreateStiffener";
			this.axCreateStiffener.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axCreateStiffener.OcxState")));
			this.axCreateStiffener.ClickEvent += new System.EventHandler(this.axCreateStiffener_Clicked);
			// 
			// axPlateShape
			// 
			resources.ApplyResources(this.axPlateShape, "axPlateShape");
			this.axPlateShape.Name = "axPlateShape";
			this.axPlateShape.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axPlateShape.OcxState")));
			this.axPlateShape.SelChange += new System.EventHandler(this.axPlateShape_SelChange);
			// 
			// axPlateSide
			// 
			resources.ApplyResources(this.axPlateSide, "axPlateSide");
			this.axPlateSide.Name = "axPlateSide";
			this.axPlateSide.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axPlateSide.OcxState")));
			this.axPlateSide.SelChange += new System.EventHandler(this.axPlateSide_SelChanged);
			// 
			// axCheckBolts
			// 
			resources.ApplyResources(this.axCheckBolts, "axCheckBolts");
			this.axCheckBolts.Name = "axCheckBolts";
			this.axCheckBolts.UseVisualStyleBackColor = true;
			this.axCheckBolts.CheckedChanged += new System.EventHandler(this.axCheckBolts_CheckedChanged);
			// 
			// axCheckPlateSide
			// 
			resources.ApplyResources(this.axCheckPlateSide, "axCheckPlateSide");
			this.axCheckPlateSide.Name = "axCheckPlateSide";
			this.axCheckPlateSide.UseVisualStyleBackColor = true;
			this.axCheckPlateSide.CheckedChanged += new System.EventHandler(this.axCheckPlateSide_CheckedChanged);
			// 
			// axCheckPlateShape
			// 
			resources.ApplyResources(this.axCheckPlateShape, "axCheckPlateShape");
			this.axCheckPlateShape.Name = "axCheckPlateShape";
			this.axCheckPlateShape.UseVisualStyleBackColor = true;
			this.axCheckPlateShape.CheckedChanged += new System.EventHandler(this.axCheckPlateShape_CheckedChanged);
			// 
			// axCheckCreateStiffener
			// 
			resources.ApplyResources(this.axCheckCreateStiffener, "axCheckCreateStiffener");
			this.axCheckCreateStiffener.Name = "axCheckCreateStiffener";
			this.axCheckCreateStiffener.UseVisualStyleBackColor = true;
			this.axCheckCreateStiffener.CheckedChanged += new System.EventHandler(this.axCheckCreateStiffener_CheckedChanged);
			// 
			// axCheckCreateColumnStiffener
			// 
			resources.ApplyResources(this.axCheckCreateColumnStiffener, "axCheckCreateColumnStiffener");
			this.axCheckCreateColumnStiffener.Name = "axCheckCreateColumnStiffener";
			this.axCheckCreateColumnStiffener.UseVisualStyleBackColor = true;
			this.axCheckCreateColumnStiffener.CheckedChanged += new System.EventHandler(this.axCheckCreateColumnStiffener_CheckedChanged);
			// 
			// axCheckClearance
			// 
			resources.ApplyResources(this.axCheckClearance, "axCheckClearance");
			this.axCheckClearance.Name = "axCheckClearance";
			this.axCheckClearance.UseVisualStyleBackColor = true;
			this.axCheckClearance.CheckedChanged += new System.EventHandler(this.axCheckClearance_CheckedChanged);
			// 
			// groupBox_BeamStiff
			// 
			this.groupBox_BeamStiff.Controls.Add(this.axCheckCreateStiffener);
			this.groupBox_BeamStiff.Controls.Add(this.axCreateStiffener);
			resources.ApplyResources(this.groupBox_BeamStiff, "groupBox_BeamStiff");
			this.groupBox_BeamStiff.Name = "groupBox_BeamStiff";
			this.groupBox_BeamStiff.TabStop = false;
			// 
			// groupBox_ColumnStiff
			// 
			this.groupBox_ColumnStiff.Controls.Add(this.axCreateColumnStiffener);
			this.groupBox_ColumnStiff.Controls.Add(this.axCheckCreateColumnStiffener);
			resources.ApplyResources(this.groupBox_ColumnStiff, "groupBox_ColumnStiff");
			this.groupBox_ColumnStiff.Name = "groupBox_ColumnStiff";
			this.groupBox_ColumnStiff.TabStop = false;
			// 
			// axCreateColumnStiffener
			// 
			resources.ApplyResources(this.axCreateColumnStiffener, "axCreateColumnStiffener");
			this.axCreateColumnStiffener.Name = "axCreateColumnStiffener";
			this.axCreateColumnStiffener.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axCreateColumnStiffener.OcxState")));
			this.axCreateColumnStiffener.SelChange += new System.EventHandler(this.axCreateColumnStiffener_SelChange);
			// 
			// ShearPlateNewParametersDlg
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.groupBox_ColumnStiff);
			this.Controls.Add(this.axCheckClearance);
			this.Controls.Add(this.axCheckPlateShape);
			this.Controls.Add(this.axCheckPlateSide);
			this.Controls.Add(this.axCheckBolts);
			this.Controls.Add(this.axClearance);
			this.Controls.Add(this.axPlateShape);
			this.Controls.Add(this.axPlateSide);
			this.Controls.Add(this.axBolts);
			this.Controls.Add(this.button1);
			this.Controls.Add(this.groupBox_BeamStiff);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "ShearPlateNewParametersDlg";
			this.ShowInTaskbar = false;
			((System.ComponentModel.ISupportInitialize)(this.axBolts)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.axClearance)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.axCreateStiffener)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.axPlateShape)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.axPlateSide)).EndInit();
			this.groupBox_BeamStiff.ResumeLayout(false);
			this.groupBox_BeamStiff.PerformLayout();
			this.groupBox_ColumnStiff.ResumeLayout(false);
			this.groupBox_ColumnStiff.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.axCreateColumnStiffener)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
				
		}
		#endregion
	}
}
