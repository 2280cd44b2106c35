/*
 * Shows and edits the design options of one joint, and writes each choice straight into that joint
 * through a stress-module rule. The constructor fills several combo boxes with prompt strings.
 * setJoint must then be called with the rule: it loads each stored option, and where reading one
 * throws, it first writes a configuration default. Each SelectedIndexChanged handler writes the
 * new selection to the joint at once, so there is no separate save step. setJoint also keeps a
 * copy of all eight values, and WndProc writes that copy back when it receives message 2049,
 * undoing the edits in the joint data.
 */
using System;
using System.Windows.Forms;
using System.Resources;
using System.Windows.Forms.Design;
using System.Drawing.Design;
using System.ComponentModel;
using AstSTEELAUTOMATIONLib;

namespace CyvaBex
{
    /// <summary>
    /// This class defines a dialog for Job level options
    /// </summary>
    public partial class NAStandardDlg : UserControl
    {
        /// <summary>
        /// Set once by the constructor and applied in setJoint to decide whether the moment type
        /// box can be edited.
        /// </summary>
        bool m_bEnableMomentType;

        /// <summary>
        /// Null until setJoint runs, yet every change handler and the reset path in WndProc
        /// dereference it, so setJoint must be called before the user can touch the controls.
        /// </summary>
        AstSTEELAUTOMATIONLib.INodeStressAppModule m_pCurSMRule;

        #region Stored Initial values 
        /// <summary>
        /// Values read back from the joint at the end of setJoint, after any defaults have been
        /// written; WndProc restores the joint to these.
        /// </summary>
        int m_nInitial_BoltThreadCondition;
        int m_nInitial_DefaultNAStandard;
        int m_nInitial_DefaultUniformLoad;
        int m_nInitial_UFLType;
        /// <summary>
        /// Held as a string because the weld electrode is stored by item text, not by index like
        /// the other settings.
        /// </summary>
        string m_sInitial_WeldElectrode;
        int m_nInitial_MomentType;
        int m_nInitial_BoltCheckMethod;
        int m_nInitial_ReportFormat;
        #endregion 

        /// <summary>
        /// Constructor for the dialog
        /// </summary>
        public NAStandardDlg(bool bEnableMomentType)
        {
            InitializeComponent();
            // The control starts hidden; whatever hosts it has to make it visible.
            this.Visible = false ;
            m_bEnableMomentType = bEnableMomentType;
            string strElectrode, strX, strEFF, strEFFOI, strE;
            // strX and strEFFOI are both read from prompt 41181, so those two box entries show the
            // same text.
            strElectrode = DbUtils.getUPSPrompt(41180);
            strX = DbUtils.getUPSPrompt(41181);
            strEFF = DbUtils.getUPSPrompt(41183);
            strEFFOI = DbUtils.getUPSPrompt(41181);
            strE = DbUtils.getUPSPrompt(41188);
            // Moment type
            cbMomentType.Items.Clear();
            // Clearing replaces the items loaded from resources, so the stored MomentType is an
            // index into these two prompt strings: 0 or 1.
            cbMomentType.Items.Add(strElectrode);
            cbMomentType.Items.Add(strX);
            // Axial type
            cbAxialType.Items.Clear();
            // The axial type gets a single fixed entry and is disabled; it has no change handler,
            // so it never writes to the joint.
            cbAxialType.Items.Add(strE);
            cbAxialType.SelectedIndex = 0;
            cbAxialType.Enabled = false;

            // The UFL type box reuses the same two prompt strings as the moment type box.
            cbUFLType.Items.Clear();
            cbUFLType.Items.Add(strElectrode); 
            cbUFLType.Items.Add(strX);

            // Bolt Check Type
            cbBoltCheckingMethod.Items.Clear();
            cbBoltCheckingMethod.Items.Add(strEFF);
            cbBoltCheckingMethod.Items.Add(strEFFOI);
            //Report Format
            cbReportFormat.Items.Clear();
            // The report format is stored as an index, so 0 means RTF and 1 means HTML.
            cbReportFormat.Items.Add("RTF");
            cbReportFormat.Items.Add("HTML");
        }

        /// <summary>
        /// Called to initialize a newly created dialog
        /// </summary>
        public void setJoint(AstSTEELAUTOMATIONLib.INodeStressAppModule pVal)
        {
            // This must be assigned before any SelectedIndex below is set, because each assignment
            // can fire a handler that writes through m_pCurSMRule.
            m_pCurSMRule = pVal;

            // Get default settings from database
            string strElectrode;
            int nBoltDiaIndex, nBoltType, nUniformLoad, nUFLType, nMomentType;
            // Fallback for ReportFormat, taken from a job default rather than from
            // getConfigurationData.
            int nReportFormat = 0;
            nReportFormat = Utils.getDefaultINT("C0_JointDesignReportFormat");
            // Fills the fallback values used by the catch blocks below when the joint has no
            // stored value.
            Utils.getConfigurationData(
                out strElectrode,
                out nBoltDiaIndex,
                out nUniformLoad,
                out nUFLType,
                out nMomentType,
                out nBoltType);

            // Get each of the relevant Joint-specific data from the rule, and set it up into
            // our local variables and controls.
            try
            {
                // Each setting follows the same pattern: read the joint value and cast it; if that
                // throws, store the fallback in the joint and select it. For example, if UFLType
                // is absent and nUFLType is 1, index 1 is written and selected, and the change
                // handler then writes 1 again. The design standard falls back to nBoltDiaIndex.
                cbDesignStandard.SelectedIndex = (int)((IStressModuleJoint)m_pCurSMRule.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule, "DefaultNAStandard");
            }
            catch (System.Exception)
            {
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, nBoltDiaIndex, "DefaultNAStandard");
                cbDesignStandard.SelectedIndex = nBoltDiaIndex;
            }
            try
            {
                cbUniformLoad.SelectedIndex = (int)((IStressModuleJoint)m_pCurSMRule.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule, "DefaultUniformLoad");
            }
            catch (System.Exception)
            {
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, nUniformLoad, "DefaultUniformLoad");
                cbUniformLoad.SelectedIndex = nUniformLoad;
            }
            try
            {
                cbUFLType.SelectedIndex = (int)((IStressModuleJoint)m_pCurSMRule.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule, "UFLType");
            }
            catch (System.Exception)
            {
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, nUFLType, "UFLType");
                cbUFLType.SelectedIndex = nUFLType;
            }
            // Weld Electrode
            try
            {
                // Selected by matching item text against the six electrode entries loaded from
                // resources, not by index.
                cbWeldElectrode.SelectedItem = ((IStressModuleJoint)m_pCurSMRule.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule, "WeldElectrode");
            }
            catch (System.Exception)
            {
                 ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, strElectrode, "WeldElectrode");
                cbWeldElectrode.SelectedItem = strElectrode;
                
            }

            // Bolt Thread Condition
            try
            {
                // Unlike the other settings, the fallback here is a fixed 0, not a configuration
                // value.
                cbBoltThreadCond.SelectedIndex = (int)((IStressModuleJoint)m_pCurSMRule.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule, "BoltThreadCondition");
            }
            catch (System.Exception)
            {
                // Default to "threads not excluded" if it is not set                
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, 0, "BoltThreadCondition");
                cbBoltThreadCond.SelectedIndex = 0;
               
            }
            // Check Uniform Load , if one is selected only than shear can be changed
            // Most of the UI elements are enabled by default and controlled here.

            // UFL Type
            if (cbUniformLoad.SelectedIndex == 1)
            {
                // Set here directly as well as in cbUniformLoad_SelectedIndexChanged, because that
                // handler runs only if the index actually changed during loading.
                cbUFLType.Enabled = true;
            }
            else
            {
                cbUFLType.Enabled = false;
            }

            // Moment Type
            try
            {
                cbMomentType.SelectedIndex = (int)((IStressModuleJoint)m_pCurSMRule.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule, "MomentType");
            }
            catch (System.Exception)
            {
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, nMomentType, "MomentType");
                cbMomentType.SelectedIndex = nMomentType;
                
            }

            // The moment type can be edited only when the constructor flag allows it, whatever
            // value is stored.
            if (!m_bEnableMomentType)
            {
                cbMomentType.Enabled = false;
            }
            else
            {
                cbMomentType.Enabled = true;
            }            

            // Bolt Check Method
            try
            {
                cbBoltCheckingMethod.SelectedIndex = (int)((IStressModuleJoint)m_pCurSMRule.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule, "BoltCheckMethod");
            }
            catch (System.Exception)
            {
                // default to initial value if it is not set
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, nBoltType, "BoltCheckMethod");
                cbBoltCheckingMethod.SelectedIndex = nBoltType;
                
            }

            // If EndPlate Joint Hide Bolt checking Method and Signal Shear Ply Popups
            if (string.Compare(
                ((IStressModuleJoint)m_pCurSMRule.Joint).JointName, "SingleSideEndPlate", true) == 0
                || string.Compare(((IStressModuleJoint)m_pCurSMRule.Joint).JointName, "DoubleSideEndPlate", true) == 0
                || string.Compare(((IStressModuleJoint)m_pCurSMRule.Joint).JointName, "FrontPlateSplice", true) == 0
                || string.Compare(((IStressModuleJoint)m_pCurSMRule.Joint).JointName, "GableWallEndPlate", true) == 0
                || string.Compare(((IStressModuleJoint)m_pCurSMRule.Joint).JointName, "MomentEndPlate", true) == 0)
            {
                // These five joint names are compared case-insensitively; for them the bolt
                // checking row is hidden, but its stored value is still loaded and kept.
                lblBoltCheckingMethod.Hide();
                cbBoltCheckingMethod.Hide();

            }

            // Report Format
            try
            {                
                    // A stored value outside 0 or 1 makes SelectedIndex throw, which sends control
                    // to the catch block and overwrites it with the default.
                    cbReportFormat.SelectedIndex = (int)((IStressModuleJoint)m_pCurSMRule.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule, "ReportFormat");   
            }
            catch (System.Exception)
            {
                // default to initial value if it is not set
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, nReportFormat, "ReportFormat");
                cbReportFormat.SelectedIndex = nReportFormat;

            }
            
            // Set the UI's strings and such appropriately
            lblDesignStandard.Text = DbUtils.getUPSPrompt(41150);
            // Captions are reassigned on every setJoint call, after the values are loaded.
            gbMoment.Text = DbUtils.getUPSPrompt(41156); // Moment
            lblMomentType.Text = DbUtils.getUPSPrompt(41155); // Moment Type            
            gbShear.Text = DbUtils.getUPSPrompt(41157); // Shear - E1.8            
            lblUniformLoad.Text = DbUtils.getUPSPrompt(41151); // Uniform Load
            lblUFLType.Text = DbUtils.getUPSPrompt(41152); // Uniform Type
            lblWeldElectrode.Text = DbUtils.getUPSPrompt(41153); // Weld Electrode
            lblBoltThreadCondition.Text = DbUtils.getUPSPrompt(41172); // bolt thread condition
            lblBoltCheckingMethod.Text = DbUtils.getUPSPrompt(41182); // Bolt Checking Method
            gbAxial.Text = DbUtils.getUPSPrompt(41185); // Axial
            lblAxialType.Text = DbUtils.getUPSPrompt(41155); // Uniform Load Type            
            gbReport.Text = DbUtils.getUPSPrompt(88148); //Report
            lbReportFormat.Text = DbUtils.getUPSPrompt(88150); // Report Format

            #region Initializing All the values
             // The copy is taken after the try/catch blocks, so each key has been written by now
             // and these reads are expected to succeed.
             m_nInitial_BoltThreadCondition = (int)((IStressModuleJoint)m_pCurSMRule.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule, "BoltThreadCondition");
            m_nInitial_DefaultNAStandard = (int)((IStressModuleJoint)m_pCurSMRule.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule, "DefaultNAStandard");
            m_nInitial_DefaultUniformLoad = (int)((IStressModuleJoint)m_pCurSMRule.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule, "DefaultUniformLoad");
            m_nInitial_UFLType = (int)((IStressModuleJoint)m_pCurSMRule.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule, "UFLType");
            m_sInitial_WeldElectrode = (string)((IStressModuleJoint)m_pCurSMRule.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule, "WeldElectrode");
            m_nInitial_MomentType = (int)((IStressModuleJoint)m_pCurSMRule.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule, "MomentType");
            m_nInitial_BoltCheckMethod = (int)((IStressModuleJoint)m_pCurSMRule.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule, "BoltCheckMethod");
            m_nInitial_ReportFormat = (int)((IStressModuleJoint)m_pCurSMRule.Joint).GetJointNSAModuleSpecificData(m_pCurSMRule, "ReportFormat");
            #endregion
        }

        #region Event handlers

        /// <summary>
        /// Handles checking to see if 
        /// cbBoltThreadCond has been changed
        /// </summary>
        private void cbBoltThreadCond_SelectedIndexChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, cbBoltThreadCond.SelectedIndex, "BoltThreadCondition");
        }

        /// <summary>
        /// Handles checking to see if 
        /// cbDesignStandard has been changed
        /// </summary>
        private void cbDesignStandard_SelectedIndexChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, cbDesignStandard.SelectedIndex, "DefaultNAStandard");
        }

        /// <summary>
        /// Handles checking to see if 
        /// cbUniformLoad has been changed.
        /// </summary>
        private void cbUniformLoad_SelectedIndexChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, cbUniformLoad.SelectedIndex, "DefaultUniformLoad");
            // The uniform type can be chosen only while the uniform load selection is index 1; any
            // other index disables it but leaves its stored value alone.
            if (cbUniformLoad.SelectedIndex == 1)
            {
                cbUFLType.Enabled = true;
            }
            else
            {
                cbUFLType.Enabled = false;
            }
        }

        /// <summary>
        /// Handles checking to see if 
        /// cbUFLType has been changed
        /// </summary>
        private void cbUFLType_SelectedIndexChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, cbUFLType.SelectedIndex, "UFLType");
        }

        /// <summary>
        /// Handles checking to see if 
        /// cbWeldElectrode has been changed
        /// </summary>
        private void cbWeldElectrode_SelectedIndexChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, (string)cbWeldElectrode.SelectedItem, "WeldElectrode");
        }

        /// <summary>
        /// Handles checking to see if 
        /// cbMomentType has been changed
        /// </summary>
        private void cbMomentType_SelectedIndexChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, cbMomentType.SelectedIndex, "MomentType");
        }

        /// <summary>
        /// Handles checking to see if 
        /// cbBoltCheckingMethod has been changed
        /// </summary>
        private void cbBoltCheckingMethod_SelectedIndexChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, cbBoltCheckingMethod.SelectedIndex, "BoltCheckMethod");
        }

        /// <summary>
        /// Handles checking to see if 
        /// cbReportFormat has been changed
        /// </summary>
        private void cbReportFormat_SelectedIndexChanged(object sender, EventArgs e)
        {
            ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, cbReportFormat.SelectedIndex, "ReportFormat");
        }
        #endregion

        /// <summary>
        /// Overridden to catch one custom message that rolls back the joint data; all other
        /// messages go to the base handler.
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            // Writes the copy taken in setJoint back to the joint. The combo boxes are not
            // changed, so they can still show the edited values afterward.
            if (m.Msg == 2049)
            {
                // Reset the joint data based on the saved initial values.
                #region "Reset all Data"
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, m_nInitial_BoltThreadCondition, "BoltThreadCondition");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, m_nInitial_DefaultNAStandard, "DefaultNAStandard");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, m_nInitial_DefaultUniformLoad, "DefaultUniformLoad");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, m_nInitial_UFLType, "UFLType");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, m_sInitial_WeldElectrode, "WeldElectrode");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, m_nInitial_MomentType, "MomentType");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, m_nInitial_BoltCheckMethod, "BoltCheckMethod");
                ((IStressModuleJoint)m_pCurSMRule.Joint).SetJointNSAModuleSpecificData(m_pCurSMRule, m_nInitial_ReportFormat, "ReportFormat");                
            #endregion 
            }
            else
            {
                // Message 2049 is handled fully above and is not passed to the base class.
                base.WndProc(ref m);
            }
        }

        #region "Special Container Methods"
        /// <summary>
        /// Disposes the designer component container when it exists, then lets the base class
        /// release the control.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion
    }
}
