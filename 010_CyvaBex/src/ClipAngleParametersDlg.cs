/*
 * Shows the override parameters of a clip-angle joint's stress module and writes every edit
 * straight back to that joint, not when the dialog closes. setJoint must run first: it stores the
 * module, loads each value (a stored override or a default) and each checkbox, then applies the
 * read-only state. Every handler afterwards casts m_pCurSMRule.Joint to IStressModuleJoint and
 * calls SetOvrdJointParam. The checkbox handlers also call SetOvrdJointParamAttr with 1 or 0. The
 * only button is a Cancel button, so the dialog has no separate commit step.
 */
namespace CyvaBex
{
  using System;
  using System.Drawing;
  using System.ComponentModel;
  using System.Windows.Forms;

  /// <summary>
  /// Summary description for ClipAngleParametersDlg.
  /// </summary>
  public class ClipAngleParametersDlg : System.Windows.Forms.Form
  {
    #region class members

    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.Container components = null;
    /// <summary>
    /// Each checkbox pairs with one value control, and its CheckedChanged handler writes that
    /// control's value plus a 1/0 attribute under the same parameter name.
    /// </summary>
    private System.Windows.Forms.CheckBox axCheckClearance;
    private System.Windows.Forms.CheckBox axCheckConnectionType;
    private System.Windows.Forms.CheckBox axCheckLongLegSide;
    private System.Windows.Forms.CheckBox axCheckNoAngles;
    private System.Windows.Forms.CheckBox axCheckBolts;
    /// <summary>
    /// Clearance value, stored under the "CutBack" key; its Units come from the joint in setJoint,
    /// so it must not be used before that call.
    /// </summary>
    private AxASTCONTROLSLib.AxAstUnitControl axClearance;
    /// <summary>
    /// Combo index written under "LongLegSide"; setJoint reads the stored value back with an int
    /// cast.
    /// </summary>
    private AxASTCONTROLSLib.AxAstComboTableControl axLongLegSide;
    private AxASTCONTROLSLib.AxAstComboTableControl axNoAngles;
    /// <summary>
    /// One control holding four bolt properties (standard, set, material, diameter); its four
    /// change events all write the full group.
    /// </summary>
    private AxASTCONTROLSLib.AxBoltStandards axBolts;
    private AxASTCONTROLSLib.AxAstComboTableControl axBoltStagger;
    /// <summary>
    /// Combo index written under the "WeldedAt" key rather than a name matching the control.
    /// </summary>
    private AxASTCONTROLSLib.AxAstComboTableControl axConnectionType;
    private System.Windows.Forms.CheckBox axCheckBoltStagger;
    /// <summary>
    /// The only button; it is the form's CancelButton and sets DialogResult.Cancel.
    /// </summary>
    private System.Windows.Forms.Button button1;

    /// <summary>
    /// attached Node Rule for stress analysis
    /// </summary>
    private AstSTEELAUTOMATIONLib.INodeStressAppModule m_pCurSMRule;

    #endregion

    /// <summary>
    /// Constructor
    /// </summary>
    public ClipAngleParametersDlg()
    {
      //
      // Required for Windows Form Designer support
      //
      InitializeComponent();

      // Uses the icon associated with the executing assembly's file on disk.
      this.Icon = Icon.ExtractAssociatedIcon(System.Reflection.Assembly.GetExecutingAssembly().Location);

      // Assigned after InitializeComponent, so it replaces any title applied from the "$this"
      // resources.
      string sMsg = DbUtils.getUPSPrompt(96352); // Angle clip joint parameters
      this.Text = sMsg;
    }

    /// <summary>
    /// attach the API module and fill the dialog
    /// </summary>
    /// <param name="pVal">from the API (INodeStressAppModule)</param>
    public void setJoint(AstSTEELAUTOMATIONLib.INodeStressAppModule pVal, bool bReadOnly)
    {
      // Stored before anything else, because setting Checked below can raise CheckedChanged, and
      // those handlers dereference m_pCurSMRule.
      m_pCurSMRule = pVal;

      // Assign the Units Manager
      axClearance.Units = (ValsaVel.IUnitsManager)((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).Units;

      // Initialize the dialog
      object OvrdValue = null;

      // Bolt Standard
      if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsStandard", ref OvrdValue))
        axBolts.BoltStandard = (string)OvrdValue;
      else
        axBolts.BoltStandard = Utils.getDefaultSTR("C401_Norm");

      // Bolt Set
      if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsSet", ref OvrdValue))
        axBolts.BoltSet = (string)OvrdValue;
      else
        axBolts.BoltSet = Utils.getDefaultSTR("C401_Garnitur");

      // Bolt Material
      if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsMaterial", ref OvrdValue))
        axBolts.BoltMaterial = (string)OvrdValue;
      else
        axBolts.BoltMaterial = Utils.getDefaultSTR("C401_Material");

      // Bolt Diameter
      if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsDiameter", ref OvrdValue))
        axBolts.BoltDiameter = (double)OvrdValue;
      else
        axBolts.BoltDiameter = Utils.getDefaultDBL("C401_Diameter");

      // Number of Angles
      if (Utils.getOvrdJointParameter(m_pCurSMRule, "NoAngles", ref OvrdValue))
        axNoAngles.comboIndex = (int)OvrdValue;
      else
        axNoAngles.comboIndex = 0;

      // Position of the Long Legs
      if (Utils.getOvrdJointParameter(m_pCurSMRule, "LongLegSide", ref OvrdValue))
        axLongLegSide.comboIndex = (int)OvrdValue;
      else
        axLongLegSide.comboIndex = 0;

      // Connection Type
      if (Utils.getOvrdJointParameter(m_pCurSMRule, "WeldedAt", ref OvrdValue))
        axConnectionType.comboIndex = (int)OvrdValue;
      else
        axConnectionType.comboIndex = 0;

      // Bolt Stagger
      if (Utils.getOvrdJointParameter(m_pCurSMRule, "BoltsStagger", ref OvrdValue))
        axBoltStagger.comboIndex = (int)OvrdValue;
      else
        axBoltStagger.comboIndex = 0;
      
      // Clearance
      if (Utils.getOvrdJointParameter(m_pCurSMRule, "CutBack", ref OvrdValue))
        axClearance.DoubleValue = (double)OvrdValue;
      else
        axClearance.DoubleValue = 0.00;


      // Set the checkboxes
      axCheckBolts.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "BoltsDiameter");
      // WinForms raises CheckedChanged when Checked actually changes; the boxes start unchecked,
      // so only boxes set to true here trigger a write of the current value and attribute 1 back
      // to the joint.
      axCheckNoAngles.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "NoAngles");
      axCheckLongLegSide.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "LongLegSide");
      axCheckConnectionType.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "WeldedAt");
      axCheckBoltStagger.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "BoltsStagger");
      axCheckClearance.Checked = Utils.getOvrdJointAttribute(m_pCurSMRule, "CutBack");

      // Apply the ReadOnly State
      foreach(Control itemOfControls in this.Controls)
      {
        // Applies to every direct child of the form, checkboxes and button1 included.
        itemOfControls.Enabled = !bReadOnly;
      }
      // These ActiveX hosts are also in Controls, so these lines repeat the value the loop already
      // gave them.
      axBolts.Enabled = !bReadOnly;
      axNoAngles.Enabled = !bReadOnly;
      axLongLegSide.Enabled = !bReadOnly;
      axConnectionType.Enabled = !bReadOnly;
      axBoltStagger.Enabled = !bReadOnly;
      axClearance.Enabled = !bReadOnly;
    }

    /// <summary>
    /// All four bolt handlers write the whole group. A change to one property, for example the
    /// diameter, also re-stores the standard, material and set, so the four overrides match the
    /// control.
    /// </summary>
    private void axBolts_BoltDiameterChanged(object sender, System.EventArgs e)
    {
      // Assign the changed value
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
    }

    /// <summary>
    /// Same four writes as the diameter handler.
    /// </summary>
    private void axBolts_BoltMaterialChanged(object sender, System.EventArgs e)
    {
      // Assign the changed value
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
    }

    /// <summary>
    /// Same four writes as the diameter handler.
    /// </summary>
    private void axBolts_BoltSetChanged(object sender, System.EventArgs e)
    {
      // Assign the changed value
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
    }

    /// <summary>
    /// Same four writes as the diameter handler.
    /// </summary>
    private void axBolts_BoltStandardChanged(object sender, System.EventArgs e)
    {    
      // Assign the changed value
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");
    }

    /// <summary>
    /// Writes the combo's zero-based index as the value; setJoint falls back to index 0 when no
    /// override is stored.
    /// </summary>
    private void axNoAngles_SelChange(object sender, System.EventArgs e)
    {
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axNoAngles.comboIndex, "NoAngles");
    }

    /// <summary>
    /// Same pattern as the angle count: the index is stored under "LongLegSide".
    /// </summary>
    private void axLongLegSide_SelChange(object sender, System.EventArgs e)
    {
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axLongLegSide.comboIndex, "LongLegSide");
    }

    /// <summary>
    /// The connection type index is stored under the "WeldedAt" key, matching the key setJoint
    /// reads.
    /// </summary>
    private void axConnectionType_SelChange(object sender, System.EventArgs e)
    {
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axConnectionType.comboIndex, "WeldedAt");
    }

    /// <summary>
    /// Stores the stagger index under "BoltsStagger".
    /// </summary>
    private void axBoltStagger_SelChange(object sender, System.EventArgs e)
    {
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBoltStagger.comboIndex, "BoltsStagger");
    }

    /// <summary>
    /// Stores the clearance as a double under "CutBack"; setJoint reads it back with a double cast
    /// and defaults to 0.00.
    /// </summary>
    private void axClearance_ValueChanged(object sender, System.EventArgs e)
    {
      ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axClearance.DoubleValue, "CutBack");
    }

    /// <summary>
    /// Runs on both check and uncheck. The four bolt values are written first, so the stored values
    /// match the control when the attributes flip to 1 or back to 0. setJoint reads only the
    /// "BoltsDiameter" attribute to restore this box.
    /// </summary>
    private void axCheckBolts_CheckedChanged(object sender, System.EventArgs e)
    {
      // Any exception is swallowed, leaving the checkbox as clicked with no message. If a value
      // write throws, the attribute calls after it are skipped.
      try
      {
        // Store the bolts parameters
        ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltStandard, "BoltsStandard");
        ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltMaterial, "BoltsMaterial");
        ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltSet, "BoltsSet");
        ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBolts.BoltDiameter, "BoltsDiameter");

        // Create the attributes
        ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsDiameter", axCheckBolts.Checked ? 1 : 0);
        ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsStandard", axCheckBolts.Checked ? 1 : 0);
        ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsMaterial", axCheckBolts.Checked ? 1 : 0);
        ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsSet", axCheckBolts.Checked ? 1 : 0);                       
      }
      catch (System.Exception)
      {
        // the item could not be overridden
      } 
    }

    /// <summary>
    /// Writes the current index, then the attribute, so unchecking still leaves the last index
    /// stored with attribute 0.
    /// </summary>
    private void axCheckNoAngles_CheckedChanged(object sender, System.EventArgs e)
    {
      // An exception stops the sequence and is ignored.
      try
      {
        // Store the parameter
        ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axNoAngles.comboIndex, "NoAngles");

        // Create the attibute
        ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("NoAngles", axCheckNoAngles.Checked ? 1 : 0);  
      }
      catch (System.Exception)
      {
        // the item could not be overridden
      }
    }

    /// <summary>
    /// Writes the value, then the attribute, as in the other single-parameter checkbox handlers.
    /// </summary>
    private void axCheckLongLegSide_CheckedChanged(object sender, System.EventArgs e)
    {
      // An exception stops the sequence and is ignored.
      try
      {
        // Store the parameter
        ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axLongLegSide.comboIndex, "LongLegSide");

        // Create the attribute
        ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("LongLegSide", axCheckLongLegSide.Checked ? 1 : 0);  
      }
      catch (System.Exception)
      {
        // the item could not be overridden
      }
    }

    /// <summary>
    /// Uses the "WeldedAt" key for both the value and the attribute.
    /// </summary>
    private void axCheckConnectionType_CheckedChanged(object sender, System.EventArgs e)
    {
      // An exception stops the sequence and is ignored.
      try
      {
        // Store the parameter
        ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axConnectionType.comboIndex, "WeldedAt");

        // Create the attribute
        ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("WeldedAt", axCheckConnectionType.Checked ? 1 : 0);  
      }
      catch (System.Exception)
      {
        // the item could not be overridden
      }
    }

    /// <summary>
    /// Writes the stagger index, then its attribute flag.
    /// </summary>
    private void axCheckBoltStagger_CheckedChanged(object sender, System.EventArgs e)
    {
      // An exception stops the sequence and is ignored.
      try
      {
        // Store the parameter
        ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axBoltStagger.comboIndex, "BoltsStagger");

        // Create the attribute
        ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("BoltsStagger", axCheckBoltStagger.Checked ? 1 : 0);  
      }
      catch (System.Exception)
      {
        // the item could not be overridden
      }
    }

    /// <summary>
    /// Writes the clearance double under "CutBack", then its attribute flag.
    /// </summary>
    private void axCheckClearance_CheckedChanged(object sender, System.EventArgs e)
    {
      // An exception stops the sequence and is ignored.
      try
      {
        // Store the parameter
        ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParam(axClearance.DoubleValue, "CutBack");

        // Create the attribute
        ((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_pCurSMRule.Joint).SetOvrdJointParamAttr("CutBack", axCheckClearance.Checked ? 1 : 0);  
      }
      catch (System.Exception)
      {
        // the item could not be overridden
      }
    }
    #region Windows Form Designer generated code
    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose( bool disposing )
    {
      // Managed components are released only on an explicit Dispose, not from a finalizer.
      if( disposing )
      {
        // Guarded because the container can be null.
        if(components != null)
          components.Dispose();
      }
      // The base Form disposes the child controls, including the ActiveX hosts added in
      // InitializeComponent.
      base.Dispose( disposing );
    }

    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ClipAngleParametersDlg));
      this.axCheckClearance = new System.Windows.Forms.CheckBox();
      this.axCheckConnectionType = new System.Windows.Forms.CheckBox();
      this.axCheckLongLegSide = new System.Windows.Forms.CheckBox();
      this.axCheckNoAngles = new System.Windows.Forms.CheckBox();
      this.axCheckBolts = new System.Windows.Forms.CheckBox();
      this.axCheckBoltStagger = new System.Windows.Forms.CheckBox();
      this.axBoltStagger = new AxASTCONTROLSLib.AxAstComboTableControl();
      this.axClearance = new AxASTCONTROLSLib.AxAstUnitControl();
      this.axLongLegSide = new AxASTCONTROLSLib.AxAstComboTableControl();
      this.axNoAngles = new AxASTCONTROLSLib.AxAstComboTableControl();
      this.axBolts = new AxASTCONTROLSLib.AxBoltStandards();
      this.axConnectionType = new AxASTCONTROLSLib.AxAstComboTableControl();
      this.button1 = new System.Windows.Forms.Button();
      ((System.ComponentModel.ISupportInitialize)(this.axBoltStagger)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.axClearance)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.axLongLegSide)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.axNoAngles)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.axBolts)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.axConnectionType)).BeginInit();
      this.SuspendLayout();
      // 
      // axCheckClearance
      // 
      resources.ApplyResources(this.axCheckClearance, "axCheckClearance");
      this.axCheckClearance.Name = "axCheckClearance";
      this.axCheckClearance.UseVisualStyleBackColor = true;
      this.axCheckClearance.CheckedChanged += new System.EventHandler(this.axCheckClearance_CheckedChanged);
      // 
      // axCheckConnectionType
      // 
      resources.ApplyResources(this.axCheckConnectionType, "axCheckConnectionType");
      this.axCheckConnectionType.Name = "axCheckConnectionType";
      this.axCheckConnectionType.UseVisualStyleBackColor = true;
      this.axCheckConnectionType.CheckedChanged += new System.EventHandler(this.axCheckConnectionType_CheckedChanged);
      // 
      // axCheckLongLegSide
      // 
      resources.ApplyResources(this.axCheckLongLegSide, "axCheckLongLegSide");
      this.axCheckLongLegSide.Name = "axCheckLongLegSide";
      this.axCheckLongLegSide.UseVisualStyleBackColor = true;
      this.axCheckLongLegSide.CheckedChanged += new System.EventHandler(this.axCheckLongLegSide_CheckedChanged);
      // 
      // axCheckNoAngles
      // 
      resources.ApplyResources(this.axCheckNoAngles, "axCheckNoAngles");
      this.axCheckNoAngles.Name = "axCheckNoAngles";
      this.axCheckNoAngles.UseVisualStyleBackColor = true;
      this.axCheckNoAngles.CheckedChanged += new System.EventHandler(this.axCheckNoAngles_CheckedChanged);
      // 
      // axCheckBolts
      // 
      resources.ApplyResources(this.axCheckBolts, "axCheckBolts");
      this.axCheckBolts.Name = "axCheckBolts";
      this.axCheckBolts.UseVisualStyleBackColor = true;
      this.axCheckBolts.CheckedChanged += new System.EventHandler(this.axCheckBolts_CheckedChanged);
      // 
      // axCheckBoltStagger
      // 
      resources.ApplyResources(this.axCheckBoltStagger, "axCheckBoltStagger");
      this.axCheckBoltStagger.Name = "axCheckBoltStagger";
      this.axCheckBoltStagger.UseVisualStyleBackColor = true;
      this.axCheckBoltStagger.CheckedChanged += new System.EventHandler(this.axCheckBoltStagger_CheckedChanged);
      // 
      // axBoltStagger
      // 
      resources.ApplyResources(this.axBoltStagger, "axBoltStagger");
      this.axBoltStagger.Name = "axBoltStagger";
      this.axBoltStagger.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axBoltStagger.OcxState")));
      this.axBoltStagger.SelChange += new System.EventHandler(this.axBoltStagger_SelChange);
      // 
      // axClearance
      // 
      resources.ApplyResources(this.axClearance, "axClearance");
      this.axClearance.Name = "axClearance";
      this.axClearance.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axClearance.OcxState")));
      this.axClearance.ValueChanged += new System.EventHandler(this.axClearance_ValueChanged);
      // 
      // axLongLegSide
      // 
      resources.ApplyResources(this.axLongLegSide, "axLongLegSide");
      this.axLongLegSide.Name = "axLongLegSide";
      this.axLongLegSide.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axLongLegSide.OcxState")));
      this.axLongLegSide.SelChange += new System.EventHandler(this.axLongLegSide_SelChange);
      // 
      // axNoAngles
      // 
      resources.ApplyResources(this.axNoAngles, "axNoAngles");
      this.axNoAngles.Name = "axNoAngles";
      this.axNoAngles.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axNoAngles.OcxState")));
      this.axNoAngles.SelChange += new System.EventHandler(this.axNoAngles_SelChange);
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
      // axConnectionType
      // 
      resources.ApplyResources(this.axConnectionType, "axConnectionType");
      this.axConnectionType.Name = "axConnectionType";
      this.axConnectionType.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("axConnectionType.OcxState")));
      this.axConnectionType.SelChange += new System.EventHandler(this.axConnectionType_SelChange);
      // 
      // button1
      // 
      this.button1.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      resources.ApplyResources(this.button1, "button1");
      this.button1.Name = "button1";
      this.button1.TabStop = false;
      this.button1.UseVisualStyleBackColor = true;
      // 
      // ClipAngleParametersDlg
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.CancelButton = this.button1;
      this.Controls.Add(this.axCheckBoltStagger);
      this.Controls.Add(this.axBoltStagger);
      this.Controls.Add(this.axConnectionType);
      this.Controls.Add(this.axCheckClearance);
      this.Controls.Add(this.axCheckConnectionType);
      this.Controls.Add(this.axCheckLongLegSide);
      this.Controls.Add(this.axCheckNoAngles);
      this.Controls.Add(this.axCheckBolts);
      this.Controls.Add(this.axClearance);
      this.Controls.Add(this.axLongLegSide);
      this.Controls.Add(this.axNoAngles);
      this.Controls.Add(this.axBolts);
      this.Controls.Add(this.button1);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "ClipAngleParametersDlg";
      this.ShowInTaskbar = false;
      ((System.ComponentModel.ISupportInitialize)(this.axBoltStagger)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.axClearance)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.axLongLegSide)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.axNoAngles)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.axBolts)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.axConnectionType)).EndInit();
      this.ResumeLayout(false);
      this.PerformLayout();

    }
    #endregion
  }
}
