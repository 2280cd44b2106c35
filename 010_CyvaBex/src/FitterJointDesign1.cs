/*
 * Registers a COM joint design module whose members answer the host's INodeStressAppModule and
 * INodeStressAppAutoConnection calls. Apart from the stored joint, these members hold no state.
 * The host must set Joint first, because PresizeJoint passes m_joint to Utils and the parameter
 * dialog reads Joint through this object. Every processing mode is reported as unavailable, and
 * check, import and export simply report success.
 */
using System;
using System.Runtime.InteropServices;
using AstSTEELAUTOMATIONLib;
namespace CyvaBex
{
    /// <summary>
    /// This GUID is the class identity COM uses for creation, so it must stay unique and unchanged.
    /// </summary>
    [Guid("D89479AF-3F7E-4083-90E3-FD9DF252684A")]
    [ComVisible(true)]
    public class FitterJointDesign1 : INodeStressAppModule, INodeStressAppAutoConnection
    {
        //Joint
        private StressModuleJoint m_joint;

        public FitterJointDesign1()
        {
        }
        ~FitterJointDesign1()
        {
        }
        //INodeStressAppModule
        public StressModuleJoint Joint
        {
            get
            {
                return m_joint;
            }
            set
            {
                m_joint = value;
            }
        }
        public string ModuleName
        {
            get { return ("NA Design"); }
        }
        public string Standard
        {
            get
            {
                return ("Standard");
            }
            // Assignments are ignored; the getter always returns the fixed text.
            set
            {
            }
        }
        public bool DesignEngineAvailable()
        {
            return true;
        }
        public eJointStatus ExportJoint()
        {
            return eJointStatus.eJointOK;
        }
        public void FreeUserPages()
        {

        }
        public void FreeUserTorsorsPage()
        {
        }
        public bool GetFeatureName(ref string FeatureName)
        {
            FeatureName = "JOINT_DESIGN_NA";
            return true;
        }
        public void InvalidFeature(Int32 reserved)
        {

        }
        public string GetExportName()
        {
            return "";
        }
        public string GetImportName()
        {
            return "";
        }
        public string GetLastReportFilename(bool bQuickReportFilename)
        {
            return "";
        }
        /// <summary>
        /// Each out flag is false, so the host sees check, presize, import, export and load cases
        /// all as unavailable.
        /// </summary>
        public void GetProcessingModes(out bool bCheckAvailable,
                    out bool bPresizeAvailable,
                    out bool bImportAvailable,
                    out bool bExportAvailable,
                    out bool bUseLoadCasesAvailable)
        {
            bCheckAvailable = false;
            bPresizeAvailable = false;
            bImportAvailable = false;
            bExportAvailable = false;
            bUseLoadCasesAvailable = false;
        }
        public void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData)
        {
        }
        public void GetUserSettingsPages(RulePageArray pagesSettingsRet, PropertySheetData pPropSheetData)
        {
        }
        public void GetUserTorsorsPage(RulePage pageRet)
        {
        }
        public eJointStatus ImportJoint()
        {
            return eJointStatus.eJointOK;
        }
        public eJointStatus CheckJoint()
        {
            return eJointStatus.eJointOK;
        }
        public eJointStatus PresizeJoint()
        {
            // eJointImplicitCheck is returned even though presizing is reported as unavailable.
            // Before returning, the gap situation parameter is saved on the joint.
            eJointStatus ret = eJointStatus.eJointImplicitCheck;
            // Make sure situation parameters are saved to joint
            Utils.useSituationParameter(m_joint, "GapBetMems");
            return ret;
        }
        //INodeStressAppAutoConnection
        public void ShowAutoConnectionSituationPages(bool bReadOnly)
        {
            // The module itself is passed in so the dialog can reach the joint through Joint.
            // ShowDialog blocks until the user closes the form.
            FitterJointParametersDlg dlg = new FitterJointParametersDlg();
            dlg.setJoint(this, bReadOnly);
            dlg.ShowDialog();

        }

    }
}
