/*
 * Checks or presizes a plate connection that joins a main beam (input object 0) to a secondary
 * beam (input object 1), and acts as a host-driven design module. CheckJoint and PresizeJoint both
 * start with setDefaultValues, which fills shared fields: the design standard, per-load-case force
 * arrays, materials, plate thickness and bolt diameter. They then derive cope sizes and a
 * RectangularBoltPattern, and run bolt, plate, web, coped web, weld and axial checks for each load
 * case into one JointDesignReport. The presize path grows bolt diameter, plate thickness and weld
 * sizes, writes them back as joint parameters, and repeats its whole pass when the plate thickness
 * changed. Both paths end by writing a text report and an RTF or HTML detailed report.
 */
using AstSTEELAUTOMATIONLib;
using AstDocReport;
using DotNetRoots;
using DSCROOTSCOMLib;
using System.Data.Odbc;
using System.Data;
using System;
using System.Windows.Forms;

namespace CyvaBex
{
    /// <summary>
    /// Exposed to COM under a fixed GUID and implementing both module interfaces, so the host can
    /// create one object that serves design checks, rule and settings pages, and the
    /// automatic-connection parameter dialog.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("9D10EEE2-E94A-4926-B99A-643ABD0654C1")]
    [System.Runtime.InteropServices.ComVisible(true)]
    public class ShearPlateDesign : INodeStressAppModule, INodeStressAppAutoConnection
    {
        //----------------------------------------------------------------------------------------------------
        // Constructor and Destructor
        //----------------------------------------------------------------------------------------------------

        /// <summary>
        /// Constructor
        /// </summary>
        public ShearPlateDesign()
        {
            // Cope sizes start at zero, which every check reads as no cope, until computeCopeData
            // or computeCopeData4Presize fills them. The minimum web height and the plate height
            // at the main face are only starting values that those methods overwrite.
            m_dfTopCopeLength = 0.0;
            m_dfTopCopeDepth = 0.0;
            m_dfBottomCopeLength = 0.0;
            m_dfBottomCopeDepth = 0.0;
            m_dfSecBeamMinHeight = 200.0;
            m_dfPlateHeightAtMainFace = 150.0;
            // Starting electrode strength only; setDefaultValues replaces it with the result of
            // Utils.getFEXXValue for the configured electrode before any weld check reads it.
            m_dfFEXX = 413.685;

            // Unit system, standard and report format are only starting values; setDefaultValues
            // sets all three from joint and configuration data on every check or presize run.
            m_DesignSystem = DesignSystem.Metric;
            m_NAStandard = NAStandard.LRFD;
            m_DetailedReportFormat = eDetailedReportFormat.RTF;

            m_nBoltCheckMethod = 0;

            // One-element force and name arrays keep the per-case loops valid before
            // setDefaultValues allocates arrays sized to the load cases; the single name entry is
            // null.
            m_nRecalculateSimpleMaxTorsor = 0;
            m_dfV = new double[1];
            m_dfP = new double[1];
            m_dfP_proj = new double[1];
            m_dfV_proj = new double[1];
            m_sCaseName = new string[1];
            m_nDefaultUniformLoad = 0;

            // Thread condition, hole tolerance, plate thickness and bolt diameter are replaced by
            // setDefaultValues, which reads defaults first and then the joint parameters
            // PlateThickness and BoltsDiameter.
            m_BoltThreadCondition = eBoltThreadCondition.N;
            m_dfHoleTolerance = 0.0;
            m_dfPlateThickness = 10.0;
            m_dfBoltDiameter = 16.0;
        }

        /// <summary>
        /// Destructor
        /// </summary>
        ~ShearPlateDesign()
        {
        }

        //----------------------------------------------------------------------------------------------------
        // First set of methods which implements the INodeStressAppModule interface
        // used for ConnectionDesign operations
        //----------------------------------------------------------------------------------------------------
        public StressModuleJoint Joint
        {
            // Every check reads beam geometry, created objects and parameters through this joint,
            // so the host must assign it before CheckJoint, PresizeJoint or any page method runs;
            // Joint and m_joint refer to the same object.
            get
            {
                return m_joint;
            }
            set
            {
                m_joint = (StressModuleJoint)value;
            }
        }

        public string ModuleName
        {
            get
            {
                // Fixed display name; it does not depend on the standard or the unit system.
                return "NA Design";
            }
        }
        public string Standard
        {
            // NEW and MANDATORY with the latest version of ConnectionDesign
            get
            {
                // The getter returns the same text every time and the setter discards its value,
                // so the chosen standard is held only in the module-specific data that
                // setDefaultValues reads.
                return "Standard";
            }
            set { }
        }


        /// <summary>
        /// Is the application present and allow the use of the module ? (usefull for example if 
        /// it depends on a module of another server belongs to the same company ...
        /// Will not be reuqired for a pure ConnectioDesign application Module
        /// </summary>
        /// <returns></returns>
        public bool DesignEngineAvailable()
        {
            // No external engine is needed, so the module reports itself as available
            // unconditionally.
            return true;
        }


        /// <summary>
        /// Not implemented in connectionDesign Module
        /// </summary>
        /// <returns></returns>
        public eJointStatus ExportJoint()
        {
            return eJointStatus.eJointUnchecked;
        }

        /// <summary>
        /// Free the rules pages
        /// </summary>
        public void FreeUserPages()
        {
            // Each page is disposed and its field cleared, so a second call does nothing and the
            // next GetUserPages or GetUserSettingsPages call builds fresh dialogs.
            if (m_pSettingsPage != null)
            {
                m_pSettingsPage.Dispose();
                m_pSettingsPage = null;
            }

            if (m_pTorsorsPage != null)
            {
                m_pTorsorsPage.Dispose();
                m_pTorsorsPage = null;
            }
        }

        /// <summary>
        /// Counterpart of GetUserTorsorsPage; clearing the field after disposal makes repeated
        /// calls harmless.
        /// </summary>
        public void FreeUserTorsorsPage()
        {
            if (m_SimpleTorsorsPage != null)
            {
                m_SimpleTorsorsPage.Dispose();
                m_SimpleTorsorsPage = null;
            }
        }

        /// <summary>
        /// Returns the feature name of the module
        /// </summary>
        /// <param name="FeatureName"></param>
        /// <returns></returns>
        public bool GetFeatureName(ref string FeatureName)
        {
            // The feature name is a fixed key, and the call reports success unconditionally.
            FeatureName = "JOINT_DESIGN_NA";
            return true;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="reserved"></param>
        public void InvalidFeature(int reserved) { }

        /// <summary>
        /// Not implemented in connectionDesign Module
        /// </summary>
        /// <returns></returns>
        public string GetExportName() { return ""; }

        /// <summary>
        /// Not implemented in connectionDesign Module
        /// </summary>
        /// <returns></returns>
        public string GetImportName() { return ""; }

        /// <summary>
        /// Used by the UI to get the complete module filename used to check the two last executions. This is the complete filename
        /// and is usually not the filename displayed in the UI.
        /// </summary>
        /// <param name="bQuickReportFilename"></param>
        /// <returns></returns>
        public string GetLastReportFilename(bool bQuickReportFilename)
        {
            // The quick report name matches the .txt file that CheckJoint and PresizeJoint write
            // with GenerateShortReport, so the UI finds the latest short output.
            if (bQuickReportFilename)
            {
                return m_joint.GetModuleOutputFileName(this) + ".txt";
            }
            else
            {
                int format = 0;
                // The stored ReportFormat value picks the detailed report extension, falling back
                // to the C0_JointDesignReportFormat setting. A value of 0 gives .rtf and any other
                // value gives .html. The choice is also stored in m_DetailedReportFormat, the
                // field that report generation reads.
                format = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
                if (format == 0) // RTF
                {
                    m_DetailedReportFormat = eDetailedReportFormat.RTF;
                    return m_joint.GetModuleOutputFileName(this) + ".rtf";
                }
                else // HTML
                {
                    m_DetailedReportFormat = eDetailedReportFormat.HTML;
                    return m_joint.GetModuleOutputFileName(this) + ".html";
                }
            }
        }

        /// <summary>
        /// Is check, presize, import and export supported for this application :
        /// WARNING : this method is called also for some methods themselves ...
        /// For example the method PresizeConnection is called only if bPresizeSupported is true
        /// </summary>
        /// <param name="bCheckAvailable"></param>
        /// <param name="bPresizeAvailable"></param>
        /// <param name="bImportAvailable"></param>
        /// <param name="bExportAvailable"></param>
        public void GetProcessingModes(out bool bCheckAvailable, out bool bPresizeAvailable, out bool bImportAvailable, out bool bExportAvailable, out bool bUseLoadCasesAvailable)
        {
            // Check and presize are enabled and import and export disabled, consistent with
            // ImportJoint and ExportJoint returning unchecked.
            bCheckAvailable = true;
            bPresizeAvailable = true;
            bImportAvailable = false;
            bExportAvailable = false;
            // Load cases are offered only when the stored AutomaticValues flag is exactly 0.
            // setDefaultValues treats 1 as the automatic uniform-load mode and takes forces from
            // the load cases for any other value.
            bUseLoadCasesAvailable = 0 == (int)Joint.GetJointNSAModuleSpecificData(this, "AutomaticValues");
        }

        /// <summary>
        /// Returns the list of User Rule Pages used for ConnectionDesign Module
        /// </summary>
        /// <param name="pagesRet"></param>
        /// <param name="pPropSheetData"></param>
        public void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData)
        {
            // Create one page: the dialog box
            m_pTorsorsPage = new TorsorsDlg(false);
            // The dialog gets this module so its edits reach the joint, and the rule page wraps
            // the dialog's window handle. The dialog stays in m_pTorsorsPage until FreeUserPages
            // disposes it.
            m_pTorsorsPage.setJoint(this);
            RulePage page = m_joint.CreateRulePage();

            // Numeric prompt identifier used as the page title, not a text string.
            page.title = 88136;
            page.hWnd = (int)m_pTorsorsPage.Handle;
            pagesRet.Add(page);
        }

        /// <summary>
        /// Returns the list of Setting Pages used for ConnectionDesign Module
        /// </summary>
        /// <param name="pagesSettingsRet"></param>
        /// <param name="pPropSheetData"></param>
        public void GetUserSettingsPages(RulePageArray pagesSettingsRet, PropertySheetData pPropSheetData)
        {
            // The sheet prompt and the page title below share one prompt identifier.
            pPropSheetData.SheetPrompt = 88140;

            // Create one page: the dialog box
            m_pSettingsPage = new NAStandardDlg(false);
            // Like the torsors page, the settings dialog is held by this module until
            // FreeUserPages disposes it.
            m_pSettingsPage.setJoint(this);
            RulePage page = m_joint.CreateRulePage();

            page.title = 88140;
            page.hWnd = (int)m_pSettingsPage.Handle;
            pagesSettingsRet.Add(page);
        }

        public void GetUserTorsorsPage(RulePage pageRet)
        {
            // Create one page: the dialog box
            m_SimpleTorsorsPage = new SimpleTorsorsDlg(false);
            // The caller supplies the page object and only its window handle is filled in. The
            // dialog lives in m_SimpleTorsorsPage until FreeUserTorsorsPage disposes it.
            m_SimpleTorsorsPage.setJoint(this);
            pageRet.hWnd = (int)m_SimpleTorsorsPage.Handle;
        }

        /// <summary>
        /// Not implemented in connectionDesign Module
        /// </summary>
        /// <returns></returns>
        public eJointStatus ImportJoint()
        {
            return eJointStatus.eJointUnchecked;
        }

        /// <summary>
        /// Check the given joint
        /// </summary>
        /// <returns></returns>
        public eJointStatus CheckJoint()
        {
            // Runs every applicable check for each load case and reports failed if any single
            // check fails. It still runs the remaining checks, so the report holds every result.
            eJointStatus eJSRet = eJointStatus.eJointUnchecked;

            // The joint needs exactly two inputs, index 0 the main beam and index 1 the secondary
            // beam, because every check indexes them directly; any other count returns unchecked
            // without writing a report.
            if (((IStressModuleJoint)Joint).InputObjects.Count != 2)
                return eJointStatus.eJointUnchecked;

            eJSRet = eJointStatus.eJointChecked;

            // Passing true makes setDefaultValues read the plate material from the created plate
            // object. It must run first because it fills the forces, materials, plate thickness
            // and bolt diameter that the later steps read.
            bool bShowLoadCaseName;

            //Hämta initialvärden som sparats med plugInen
            setDefaultValues(true, out bShowLoadCaseName);

            //Skapa Rapporten
            JointDesignReport Report = new JointDesignReport(new UnitsManager(((IStressModuleJoint)Joint).Units));
            // The first chapter, added by setInputBeamData, becomes Chapter[0], where
            // setConnectionCappacity later writes the capacity section.
            Report.Name = Prompts.Instance["ShearPlate_ReportTitle"];

            //Lägger till Input
            setInputBeamData(Report);

            // The pattern is built from the joint parameters and m_dfBoltDiameter before
            // computeCopeData runs. The bolt offsets that depend on the top cope depth are
            // computed later, inside each check, so they use the measured copes.
            RectangularBoltPattern BoltPattern;
            //Initiera BoltPatternettet
            getBoltPattern(out BoltPattern, false);
            // The profile check only writes to the report; its outcome does not change the
            // returned status.
            Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
            checkSecondaryBeamProfile(Report);

            //beräkna Zopet
            computeCopeData();

            // computeCopeData above also measures the minimum web height and the plate height at
            // the main face, which checkBeam and checkWeldOnMain use. A zero column count or zero
            // total rows means a plate without bolts, and then the bolt and axial checks are
            // skipped.
            int HorizNoBolts = (int)Utils.getJointParameter(m_joint, "HorizNoBolts", 2);
            int Gr1NoLines = (int)Utils.getJointParameter(m_joint, "Gr1NoLines", 2);
            int Gr2NoLines = (int)Utils.getJointParameter(m_joint, "Gr2NoLines", 0);

            // A WeldTypeToSecBeam value of 0 skips the weld check on the secondary beam.
            int WeldTypeToSecBeam = (int)Utils.getJointParameter(m_joint, "WeldTypeToSecBeam", 0);

            // One pass per load case; after setDefaultValues, every array indexed here has
            // m_sCaseName.Length entries. eJSRet only moves from checked to failed and never back,
            // so one failing case fails the joint.
            for (int nTorsorsIndex = 0; nTorsorsIndex < m_sCaseName.Length; nTorsorsIndex++)
            {
                // Case names appear only for real load cases; the automatic case has a null name
                // and is hidden through bShowLoadCaseName.
                if (bShowLoadCaseName)
                    Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], new object[] { m_sCaseName[nTorsorsIndex] }));

                //ska endast göras om det finns bultar
                if ((HorizNoBolts != 0) && (Gr1NoLines + Gr2NoLines != 0))
                    if (checkBolts(Report, BoltPattern, nTorsorsIndex) == eJointStatus.eJointFailed)
                        eJSRet = eJointStatus.eJointFailed;

                //Check för plattan
                if (checkPlate(Report, BoltPattern, nTorsorsIndex) == eJointStatus.eJointFailed)
                    eJSRet = eJointStatus.eJointFailed;

                //Check för balkliv
                if (checkBeam(Report, BoltPattern, nTorsorsIndex) == eJointStatus.eJointFailed)
                    eJSRet = eJointStatus.eJointFailed;

                if (checkCopedBeamWebStrength(Report, nTorsorsIndex) == eJointStatus.eJointFailed)
                    eJSRet = eJointStatus.eJointFailed;

                //Check för svets
                if (checkWeldOnMain(Report, nTorsorsIndex) == eJointStatus.eJointFailed)
                    eJSRet = eJointStatus.eJointFailed;

                if (WeldTypeToSecBeam != 0)
                    if (checkWeldOnSecondary(Report, nTorsorsIndex) == eJointStatus.eJointFailed)
                        eJSRet = eJointStatus.eJointFailed;

                // The axial check runs only for a positive projected axial value that is not
                // within tolerance of zero, and only when bolts exist; zero or negative values
                // skip it.
                if (m_dfP_proj[nTorsorsIndex] > 0 && !Utils.Equals(m_dfP_proj[nTorsorsIndex], 0))
                    //Check axial load
                    if ((HorizNoBolts != 0) && (Gr1NoLines + Gr2NoLines != 0))
                        if (checkAxialLoad(Report, BoltPattern, nTorsorsIndex) == eJointStatus.eJointFailed)
                            eJSRet = eJointStatus.eJointFailed;
                
            }

            //Write the ConnectionCapacity to the joint
            Utils.SetParametersConnectionCapacity(m_joint, this, Report);
            //Skriv InputDatan dokumentet
            setConnectionCappacity(Report);

            // The short report always goes to .txt and the detailed one to .rtf or .html according
            // to m_DetailedReportFormat, matching the names GetLastReportFilename returns.
            Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
                Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
            else
                Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");

            return eJSRet;
        }

        /// <summary>
        /// Presize the give joint
        /// </summary>
        /// <returns></returns>
        public eJointStatus PresizeJoint()
        {
            // Follows the same flow as CheckJoint, but the bolt, plate and weld steps are
            // presizing versions that change sizes and write them back to the joint.
            eJointStatus eJSRet = eJointStatus.eJointUnchecked;

            // Same rule as CheckJoint: exactly two inputs, main beam first, or the joint stays
            // unchecked without a report.
            if (((IStressModuleJoint)Joint).InputObjects.Count != 2)
                return eJointStatus.eJointUnchecked;

            eJSRet = eJointStatus.eJointChecked;

            // Passing false makes setDefaultValues take the plate material from the C300_Material
            // default rather than from a created plate object.
            bool bShowLoadCaseName;

            //Hämta initialvärden som sparats med plugInen
            setDefaultValues(false, out bShowLoadCaseName);

            // SetPresizeValues may write plate thickness, bolt diameter and bolt layout parameters
            // from the lookup table. It derives copes from parameters rather than from geometry
            // and builds the starting bolt pattern.
            RectangularBoltPattern BoltPattern;
            //Initiera pressätta värden för variablerna
            SetPresizeValues(out BoltPattern);

            // Read once, outside the retry loop, because no presize step changes it.
            int WeldTypeToSecBeam = (int)Utils.getJointParameter(m_joint, "WeldTypeToSecBeam", 0);

            //Skapa Rapporten
            m_bRedoAllChecking = false;

            // presizePlate sets m_bRedoAllChecking when it settles on a new plate thickness. The
            // whole pass then repeats so that the bolt and weld steps, which use the plate
            // thickness, see the new value. Only the report and status of the last pass remain.
            do
            {
                m_bRedoAllChecking = false;
                // Each pass builds a new report, so chapters from an earlier pass do not carry
                // over, and the report files are written again at the end of each pass.
                JointDesignReport Report = new JointDesignReport(new UnitsManager(((IStressModuleJoint)Joint).Units));
                Report.Name = Prompts.Instance["ShearPlate_ReportTitle"];

                //Lägger till Input
                eJSRet = eJointStatus.eJointChecked;
                setInputBeamData(Report);

                Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
                checkSecondaryBeamProfile(Report);

                // Re-read on every pass because presizing writes joint parameters; presizeBolts
                // writes Gr1NoLines back when it gives up.
                int HorizNoBolts = (int)Utils.getJointParameter(m_joint, "HorizNoBolts", 2);
                int Gr1NoLines = (int)Utils.getJointParameter(m_joint, "Gr1NoLines", 2);
                int Gr2NoLines = (int)Utils.getJointParameter(m_joint, "Gr2NoLines", 0);

                for (int nTorsorsIndex = 0; nTorsorsIndex < m_sCaseName.Length; nTorsorsIndex++)
                {
                    if (bShowLoadCaseName)
                        Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], new object[] { m_sCaseName[nTorsorsIndex] }));

                    // presizeBolts receives the pattern by reference and replaces it with one
                    // built for the accepted or restored diameter, which the plate and beam checks
                    // then use.
                    if ((HorizNoBolts != 0) && (Gr1NoLines + Gr2NoLines != 0))
                    {
                        //ska endat göras om det finns bultar
                        if (presizeBolts(Report, ref BoltPattern, nTorsorsIndex) == eJointStatus.eJointFailed)
                            eJSRet = eJointStatus.eJointFailed;
                    }

                    //Check för plattan
                    if (presizePlate(Report, BoltPattern, nTorsorsIndex) == eJointStatus.eJointFailed)
                        eJSRet = eJointStatus.eJointFailed;

                    //Check för balkliv
                    if (checkBeam(Report, BoltPattern, nTorsorsIndex) == eJointStatus.eJointFailed)
                        eJSRet = eJointStatus.eJointFailed;

                    // The beam web and coped web checks have no presize variant and only report on
                    // the current sizes. Here the cope sizes come from computeCopeData4Presize.
                    if (checkCopedBeamWebStrength(Report, nTorsorsIndex) == eJointStatus.eJointFailed)
                        eJSRet = eJointStatus.eJointFailed;

                    //Check för svets
                    if (presizeWeldOnMain(Report, nTorsorsIndex) == eJointStatus.eJointFailed)
                        eJSRet = eJointStatus.eJointFailed;

                    if (WeldTypeToSecBeam != 0)
                        if (presizeWeldOnSecondary(Report, nTorsorsIndex) == eJointStatus.eJointFailed)
                            eJSRet = eJointStatus.eJointFailed;

                    // Same rule as in CheckJoint: the axial check runs only for a positive,
                    // non-negligible projected axial value when bolts exist.
                    if (m_dfP_proj[nTorsorsIndex] > 0 && !Utils.Equals(m_dfP_proj[nTorsorsIndex], 0))
                        //Check axial load
                        if ((HorizNoBolts != 0) && (Gr1NoLines + Gr2NoLines != 0))
                            if (checkAxialLoad(Report, BoltPattern, nTorsorsIndex) == eJointStatus.eJointFailed)
                                eJSRet = eJointStatus.eJointFailed;
                }

                Utils.SetParametersConnectionCapacity(m_joint, this, Report);
                //Skriv InputDatan dokumentet
                setConnectionCappacity(Report);

                // Output file names and the format choice are the same as in CheckJoint.
                Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");
                if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
                    Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
                else
                    Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");
            }
            while (m_bRedoAllChecking);

            return eJSRet;
        }

        /// <summary>
        /// NEW method with Version 2.7 of NA ConnectionDesign
        /// </summary>
        /// <param name="bReadOnly"></param>
        public void ShowAutoConnectionSituationPages(bool bReadOnly)
        {
            // Opens the parameter dialog modally for this joint; bReadOnly is passed on to the
            // dialog.
            ShearPlateParametersDlg dlg = new ShearPlateParametersDlg();
            dlg.setJoint(this, bReadOnly);

            dlg.ShowDialog();
        }

        #region private variables

        /// <summary>
        /// Created in setInputBeamData and read through GenericString; every Format call in the
        /// check and presize flows runs after setInputBeamData.
        /// </summary>
        private UnitFormattableString m_UnitFormattableString;
        private UnitFormattableString GenericString { get { return m_UnitFormattableString; } }

        private StressModuleJoint m_joint;
        /// <summary>
        /// Dialogs held by this module; the Free methods dispose them and clear the fields.
        /// </summary>
        private NAStandardDlg m_pSettingsPage;
        private TorsorsDlg m_pTorsorsPage;
        private SimpleTorsorsDlg m_SimpleTorsorsPage;

        private NAStandard m_NAStandard;
        private DesignSystem m_DesignSystem;

        private eBoltThreadCondition m_BoltThreadCondition;
        private eDetailedReportFormat m_DetailedReportFormat;

        private int m_nBoltCheckMethod;

        /// <summary>
        /// Uniform-load values stored by setDefaultValues from Utils.getBeamUniformLoadEffort; in
        /// automatic mode one of them is copied into m_dfV[0].
        /// </summary>
        private double m_dfTRPlastic;

        private double m_dfTRElastic;

        private double m_dfVR;

        /// <summary>
        /// Parallel per-load-case arrays of m_sCaseName.Length entries after setDefaultValues: the
        /// V and P values, and their projections from Utils.getCombinedForcesDataAtMain. Several
        /// checks combine V and P as the square root of V squared plus P squared.
        /// </summary>
        private string[] m_sCaseName;
        private double[] m_dfV;
        private double[] m_dfP;
        private double[] m_dfP_proj;
        private double[] m_dfV_proj;

        //variabler får cope måtten, retas längd är i x- riktning
        private double m_dfTopCopeLength;
        /// <summary>
        /// Cope depths and lengths of the secondary beam, where zero means no cope. The top depth
        /// also shifts the bolt rows through getBoltRowsStartDistOffsetToSecBeam.
        /// </summary>
        private double m_dfTopCopeDepth;
        private double m_dfBottomCopeLength;
        private double m_dfBottomCopeDepth;

        /// <summary>
        /// Web height left between the copes, passed to the beam web check. computeCopeData
        /// measures it; presizing derives it as total height minus both cope depths.
        /// </summary>
        private double m_dfSecBeamMinHeight;
        /// <summary>
        /// Plate height along the main beam face, used as the weld length in the main weld check
        /// and presize.
        /// </summary>
        private double m_dfPlateHeightAtMainFace;

        /// <summary>
        /// Electrode strength used by every weld check and by the presize weld size estimate.
        /// </summary>
        private double m_dfFEXX;
        private Material m_MainBeamMaterial;
        private Material m_SecBeamMaterial;
        private Material m_PlateMaterial;


        /// <summary>
        /// Stored and returned only through the RecalculateSimpleMaxTorsor property.
        /// </summary>
        private int m_nRecalculateSimpleMaxTorsor;
        /// <summary>
        /// A value of 0 selects VR as the automatic force; any other value selects one of the TR
        /// values.
        /// </summary>
        private int m_nDefaultUniformLoad;

        /// <summary>
        /// Hole tolerance feeds both default edge distances and hole sizes in getBoltPattern. Plate
        /// thickness and bolt diameter are shared by every check and changed in place by presizing.
        /// </summary>
        private double m_dfHoleTolerance;
        private double m_dfPlateThickness;
        private double m_dfBoltDiameter;

        /// <summary>
        /// Set by presizePlate so that PresizeJoint runs its whole pass again.
        /// </summary>
        private bool m_bRedoAllChecking;

        #endregion

        #region private methods

        /// <summary>
        /// Check all bolts
        /// </summary>
        /// <param name="Report"></param>
        /// <param name="BoltPattern"></param>
        /// <returns></returns>
        private eJointStatus checkBolts(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            // Checks the bolts for one load case and returns checked only when
            // BoltStrengthCheck.Check returns 0.
            eJointStatus eJSRet;

            // Both arrays list the two bolted parts in the order the pattern's hole data uses:
            // index 0 the plate, index 1 the secondary beam web.
            double[] dThicknessARR = new double[2];
            double[] dFuARR = new double[2];

            dThicknessARR[0] = m_dfPlateThickness;
            dThicknessARR[1] = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1]).getProfType().getGeometricalData(eProfCommonData.eWebThick);
            dFuARR[0] = m_PlateMaterial.Fu;
            dFuARR[1] = m_SecBeamMaterial.Fu;

            // A ChangeSide value above 1 counts two identical connection objects; 0 and 1 count
            // one.
            int nIdenticalConnObjs = 1;
            if ((int)Utils.getJointParameter(m_joint, "ChangeSide", (int)0) > 1)
                nIdenticalConnObjs = 2;

            double dFlangeForceLRFD = 0.0;
            // A BoltsAlignment of 0 passes false to Utils.getCombinedForcesAngleAtSecondary and
            // any other value passes true. The force it returns goes to the bolt check
            // constructor.
            int WHAS = (int)Utils.getJointParameter(m_joint, "BoltsAlignment", (int)0);
            if (WHAS == 0)//vinkelrätt anslutning
                Utils.getCombinedForcesAngleAtSecondary((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)0], (IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)1], false, m_dfP[nTorsorsIndex], m_dfV[nTorsorsIndex], out dFlangeForceLRFD);
            else
                Utils.getCombinedForcesAngleAtSecondary((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)0], (IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)1], true, m_dfP[nTorsorsIndex], m_dfV[nTorsorsIndex], out dFlangeForceLRFD);

            Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
            BoltStrengthCheck BoltCheck = new BoltStrengthCheck(NAJoints.ShearPlate, new UnitsManager(((IStressModuleJoint)m_joint).Units), Report, m_NAStandard, m_DesignSystem, BoltPattern, dFuARR, dThicknessARR, false, dFlangeForceLRFD);
            // Part 0 is the reference. Part 1 is shifted vertically by the bolt row start offset
            // to the secondary beam, and horizontally by the negated distance between the
            // secondary beam and the main face, the same offsets checkBeam uses.
            BoltCheck.BoltVerticalTopOffset[0] = 0.0;
            BoltCheck.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToSecBeam(BoltPattern);
            BoltCheck.BoltHorizontalLeftOffset[0] = 0.0;
            BoltCheck.BoltHorizontalLeftOffset[1] = -getDistBtwSecBeamAndMainFace();
            BoltCheck.ThreadCondition = m_BoltThreadCondition;
            // The bolt standard comes from the BoltsStandard joint parameter, falling back to the
            // C401_Norm default.
            BoltCheck.BoltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            BoltCheck.NumberOfIdenticalConnObjs = nIdenticalConnObjs;
            BoltCheck.UseElasticMethod = m_nBoltCheckMethod;

            // A P value at or below zero, or within tolerance of zero, marks the case as shear
            // only.
            if (m_dfP[nTorsorsIndex] < 0 || Utils.Equals(m_dfP[nTorsorsIndex], 0))
                BoltCheck.OnlyShearForceExists = true;

            // The first argument is the resultant: V 30 and P 40 give 50. Projected P, projected V
            // and raw V follow.
            if (BoltCheck.Check(Math.Sqrt(m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex]), m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex], m_dfV[nTorsorsIndex]) == 0)
                eJSRet = eJointStatus.eJointChecked;
            else
                eJSRet = eJointStatus.eJointFailed;

            return eJSRet;
        }

        /// <summary>
        /// Check the plate
        /// </summary>
        /// <param name="BoltPattern"></param>
        /// <returns></returns>
        private eJointStatus checkPlate(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus eJSRet = eJointStatus.eJointUnchecked;
            // Holds the secondary beam web thickness, which the plate check receives in its
            // flange-width argument.
            double dFlangeWidthLRFD = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1]).getProfType().getGeometricalData(eProfCommonData.eWebThick);


            // With no bolts, the weld length is the WeldLengthIfNoBolts parameter (default 100).
            // Otherwise it is the sum of all IntermedDistRows entries, the last of which is the
            // vertical end distance. For example, two Gr1 rows with defaults put 100 and 50 in
            // entries 1 and 2, and these are added to entry 0.
            double dWeldLength = 0.0;
            int HorizNoBolts = (int)Utils.getJointParameter(m_joint, "HorizNoBolts", (int)2);
            int Gr1NoLines = (int)Utils.getJointParameter(m_joint, "Gr1NoLines", (int)2);
            int Gr2NoLines = (int)Utils.getJointParameter(m_joint, "Gr2NoLines", (int)0);
            if ((HorizNoBolts == 0) || (Gr1NoLines + Gr2NoLines == 0))
            {
                dWeldLength = (double)Utils.getJointParameter(m_joint, "WeldLengthIfNoBolts", (double)100.0);
            }
            else
            {
                for (int nCount = 0; nCount < BoltPattern.IntermedDistRows.Length; nCount++)
                    dWeldLength += BoltPattern.IntermedDistRows[nCount];
            }

            // Same identical-object rule as the bolt check: ChangeSide above 1 means two.
            int nIdenticalConnObjs = 1;
            if ((int)Utils.getJointParameter(m_joint, "ChangeSide", (int)0) > 1)
                nIdenticalConnObjs = 2;

            Report.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
            PlateStrengthCheck PlateCheck = new PlateStrengthCheck(new UnitsManager(((IStressModuleJoint)m_joint).Units), Report, m_NAStandard, BoltPattern, m_DesignSystem, m_dfPlateThickness, dFlangeWidthLRFD, dWeldLength, m_PlateMaterial);
            PlateCheck.NumberOfIdenticalConnObjs = nIdenticalConnObjs;

            // The plate is checked against the projected V value only.
            if (PlateCheck.Check(m_dfV_proj[nTorsorsIndex]) == 0)
                eJSRet = eJointStatus.eJointChecked;
            else
                eJSRet = eJointStatus.eJointFailed;

            return eJSRet;
        }

        /// <summary>
        /// Check the web of the secondary beam
        /// </summary>
        /// <param name="BoltPattern"></param>
        /// <returns></returns>
        private eJointStatus checkBeam(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus eJSRet = eJointStatus.eJointUnchecked;
            // The beam web check gets the plate thickness, the secondary web thickness in its
            // flange-width argument, and m_dfSecBeamMinHeight, so a cope computation must have run
            // first.
            double dThickness = m_dfPlateThickness;
            double dFlangeWidthLRFD = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1]).getProfType().getGeometricalData(eProfCommonData.eWebThick);

            Report.AddChapter(Prompts.Instance["JCheck_BeamChecking"]);
            BeamStrengthCheck BeamCheck = new BeamStrengthCheck(NAJoints.ShearPlate, new UnitsManager(((IStressModuleJoint)m_joint).Units), Report, m_NAStandard, BoltPattern, m_DesignSystem, dFlangeWidthLRFD, dThickness, m_dfSecBeamMinHeight, m_SecBeamMaterial, true);
            // These match the part 1 offsets in checkBolts, so both checks place the bolts at the
            // same spot on the web.
            BeamCheck.BoltVerticalTopOffset = getBoltRowsStartDistOffsetToSecBeam(BoltPattern);
            BeamCheck.BoltHorizontalLeftOffset = -getDistBtwSecBeamAndMainFace();

            // Any nonzero result from the check counts as failed.
            if (BeamCheck.Check(m_dfV_proj[nTorsorsIndex]) == 0)
                eJSRet = eJointStatus.eJointChecked;
            else
                eJSRet = eJointStatus.eJointFailed;

            return eJSRet;
        }

        /// <summary>
        /// Check the strength of the coped beam web
        /// </summary>
        /// <returns></returns>
        private eJointStatus checkCopedBeamWebStrength(JointDesignReport Report, int nTorsorsIndex)
        {
            // Returns checked without adding a chapter when neither end is coped; otherwise runs
            // the coped web check on the projected V value.
            eJointStatus eJSRet = eJointStatus.eJointUnchecked;
            string Material = m_SecBeamMaterial.MaterialName;
            double dFlangeToWeb = getDistBtwSecBeamAndMainFace();
            double dWebThickness = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1]).getProfType().getGeometricalData(eProfCommonData.eWebThick);
            double dCompleteHeight = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1]).getProfType().getGeometricalData(eProfCommonData.eTotalHeight);

            // A cope flag above 1 zeroes that cope's fields. The change persists in the shared
            // fields, so later load cases and the bolt offsets also read zero for that cope.
            int TopCope = (int)Utils.getJointParameter(m_joint, "TopCope", (int)0);
            int BottomCope = (int)Utils.getJointParameter(m_joint, "BottomCope", (int)0);

            //som default anger vi längd = 0 om överkant ej ska hanteras, 
            // intre cut beam dialogen returnar endast cut direction i dessa lägen, wo cope
            if (TopCope > 1)
            {
                m_dfTopCopeDepth = 0;
                m_dfTopCopeLength = 0;
            }
            if (BottomCope > 1)
            {
                m_dfBottomCopeDepth = 0;
                m_dfBottomCopeLength = 0;
            }

            // A cope counts as absent when its flag is above 1 or its depth or length is zero or
            // negative, and the check is skipped only when both are absent. Example: a top depth
            // of 25 and length of 60 with no bottom cope still runs the check.
            if (((TopCope > 1) || m_dfTopCopeDepth < 0 || Utils.Equals(m_dfTopCopeDepth, 0) || m_dfTopCopeLength < 0 || Utils.Equals(m_dfTopCopeLength, 0))
                    && ((BottomCope > 1) || m_dfBottomCopeDepth < 0 || Utils.Equals(m_dfBottomCopeDepth, 0) || m_dfBottomCopeLength < 0 || Utils.Equals(m_dfBottomCopeLength, 0)))
                return eJointStatus.eJointChecked;

            //Check strength av coping
            Report.AddChapter(Prompts.Instance["JCheck_CopedBeamWebStrengthChecking"]);
            CopedBeamWebStrengthCheck CopedBeamCheck = new CopedBeamWebStrengthCheck(new UnitsManager(((IStressModuleJoint)m_joint).Units), Report, m_NAStandard, Material, dFlangeToWeb, m_dfTopCopeLength, m_dfBottomCopeLength, m_dfTopCopeDepth, m_dfBottomCopeDepth, dCompleteHeight, dWebThickness);
            // The net section modulus is the secondary beam's, reduced by both cope depths through
            // Utils.getSectionModulus.
            CopedBeamCheck.Snet = Utils.getSectionModulus((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1], m_dfTopCopeDepth, m_dfBottomCopeDepth);
            if (CopedBeamCheck.Check(m_dfV_proj[nTorsorsIndex]) == 0)
                eJSRet = eJointStatus.eJointChecked;
            else
                eJSRet = eJointStatus.eJointFailed;

            return eJSRet;
        }

        /// <summary>
        /// Check the weld to the main beam flange
        /// </summary>
        /// <returns></returns>
        private eJointStatus checkWeldOnMain(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus eJSRet = eJointStatus.eJointUnchecked;
            // Weld size comes from WeldThickMainWeb with the C800_Thickness default. The length is
            // the plate height at the main face from computeCopeData.
            double dWeldSize = (double)Utils.getJointParameter(m_joint, "WeldThickMainWeb", (double)Utils.getDefaultDBL("C800_Thickness"));
            double dWeldLength = m_dfPlateHeightAtMainFace;
            int nNoOfLines = 1;

            double[] dThicknessARR = new double[2];
            double[] dFuARR = new double[2];
            // Here index 1 holds the main beam web, because this weld joins the plate to the main
            // beam.
            dThicknessARR[0] = m_dfPlateThickness;
            dThicknessARR[1] = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)0]).getProfType().getGeometricalData(eProfCommonData.eWebThick);
            dFuARR[0] = m_PlateMaterial.Fu;
            dFuARR[1] = m_MainBeamMaterial.Fu;

            // Looks for the first created weld with role Weld#11 or Weld#21. Any IsCombiWelding
            // result other than -1 doubles the weld lines; if no such weld exists, one line is
            // assumed.
            int nCombiSide = -1;
            for (int nPos = 0; nPos < ((IStressModuleJoint)m_joint).CreatedObjects.Count; nPos++)
            {
                if (((IRole)((IStressModuleJoint)m_joint).CreatedObjects[(object)(int)nPos].RoleObject).Name.ToString() == "Weld#11" ||
                        ((IRole)((IStressModuleJoint)m_joint).CreatedObjects[(object)(int)nPos].RoleObject).Name.ToString() == "Weld#21")
                {
                    nCombiSide = ((IWeld)((IStressModuleJoint)m_joint).CreatedObjects[(object)(int)nPos]).IsCombiWelding();
                    break;
                }
            }

            if (nCombiSide != -1)
                nNoOfLines = 2;
            Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnMain"]);

            int nIdenticalConnObjs = 1;
            if ((int)Utils.getJointParameter(m_joint, "ChangeSide", (int)0) > 1)
                nIdenticalConnObjs = 2;

            WeldStrengthCheck WeldCheck = new WeldStrengthCheck(NAJoints.ShearPlate, new UnitsManager(((IStressModuleJoint)m_joint).Units), Report, m_NAStandard, m_DesignSystem, dWeldLength, dWeldSize, m_dfFEXX, nNoOfLines, dThicknessARR, dFuARR, false);
            WeldCheck.NumberOfIdenticalConnObjs = nIdenticalConnObjs;
            // The maximum weld size is not checked for the main weld.
            WeldCheck.doCheckMaxWeldSize = false;
            // The weld takes the full resultant of V and P, not the projected values.
            if (WeldCheck.Check(Math.Sqrt(m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex])) == 0)
                eJSRet = eJointStatus.eJointChecked;
            else
                eJSRet = eJointStatus.eJointFailed;

            return eJSRet;
        }

        /// <summary>
        /// Check the weld to the secondary beam flange or web
        /// </summary>
        /// <returns></returns>
        private eJointStatus checkWeldOnSecondary(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus eJSRet = eJointStatus.eJointUnchecked;
            // Size comes from WeldThickAtSecBeam. The length is always the WeldLengthIfNoBolts
            // parameter (default 100), whether or not the plate has bolts.
            double dWeldSize = (double)Utils.getJointParameter(m_joint, "WeldThickAtSecBeam", (double)Utils.getDefaultDBL("C800_Thickness"));
            double dWeldLength = (double)Utils.getJointParameter(m_joint, "WeldLengthIfNoBolts", (double)100.0);
            int nNoOfLines = 1;

            double[] dThicknessARR = new double[2];
            double[] dFuARR = new double[2];
            dThicknessARR[0] = m_dfPlateThickness;
            dThicknessARR[1] = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1]).getProfType().getGeometricalData(eProfCommonData.eWebThick);
            dFuARR[0] = m_PlateMaterial.Fu;
            dFuARR[1] = m_SecBeamMaterial.Fu;

            // Same combi-weld search as for the main weld, over four role names; the first match
            // decides.
            int nCombiSide = -1;
            for (int nPos = 0; nPos < ((IStressModuleJoint)m_joint).CreatedObjects.Count; nPos++)
            {
                if (((IRole)((IStressModuleJoint)m_joint).CreatedObjects[(object)(int)nPos].RoleObject).Name.ToString() == "Weld#16" ||
                        ((IRole)((IStressModuleJoint)m_joint).CreatedObjects[(object)(int)nPos].RoleObject).Name.ToString() == "Weld#26" ||
                            ((IRole)((IStressModuleJoint)m_joint).CreatedObjects[(object)(int)nPos].RoleObject).Name.ToString() == "Weld#17" ||
                                ((IRole)((IStressModuleJoint)m_joint).CreatedObjects[(object)(int)nPos].RoleObject).Name.ToString() == "Weld#28")
                {
                    nCombiSide = ((IWeld)((IStressModuleJoint)m_joint).CreatedObjects[(object)(int)nPos]).IsCombiWelding();
                    break;
                }
            }

            if (nCombiSide != -1)
                nNoOfLines = 2;
            Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnSecondary"]);

            // With two identical connection objects, the maximum weld size check is switched on as
            // well.
            bool doCheckMaxWeldSize = false;
            int nIdenticalConnObjs = 1;
            if ((int)Utils.getJointParameter(m_joint, "ChangeSide", (int)0) > 1)
            {
                nIdenticalConnObjs = 2;
                doCheckMaxWeldSize = true;
            }

            WeldStrengthCheck WeldCheck = new WeldStrengthCheck(NAJoints.ShearPlate, new UnitsManager(((IStressModuleJoint)m_joint).Units), Report, m_NAStandard, m_DesignSystem, dWeldLength, dWeldSize, m_dfFEXX, nNoOfLines, dThicknessARR, dFuARR, doCheckMaxWeldSize);
            WeldCheck.NumberOfIdenticalConnObjs = nIdenticalConnObjs;
            if (WeldCheck.Check(Math.Sqrt(m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex])) == 0)
                eJSRet = eJointStatus.eJointChecked;
            else
                eJSRet = eJointStatus.eJointFailed;

            return eJSRet;
        }

        /// <summary>
        /// Check the profile of the secondary beam
        /// </summary>
        /// <returns></returns>
        private void checkSecondaryBeamProfile(JointDesignReport Report)
        {
            // Uses the secondary beam's top flange width and thickness. The check writes to the
            // report, and its result is not returned.
            double dTotalWidth = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1]).getProfType().getGeometricalData(eProfCommonData.eTopWidth);
            double dFlangeThickness = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1]).getProfType().getGeometricalData(eProfCommonData.eTopThick);

            ProfileStrengthCheck ProfileCheck = new ProfileStrengthCheck(new UnitsManager(((IStressModuleJoint)m_joint).Units), Report, dTotalWidth, dFlangeThickness);
            ProfileCheck.Check();
        }

        /// <summary>
        /// Build the bolt pattern from the joint parameters
        /// </summary>
        /// <param name="BoltPattern"></param>
        /// <returns></returns>
        private void getBoltPattern(out RectangularBoltPattern BoltPattern, bool bIncreaseNumberOfRows)
        {
            // Builds the pattern from joint parameters, m_dfBoltDiameter and m_dfHoleTolerance, so
            // setDefaultValues must have run. Defaults scale with the diameter: with diameter 16
            // and tolerance 2, each horizontal edge distance defaults to 1.5 × (16 + 4) = 30.
            double dFactor = m_dfBoltDiameter;
            double dHorizEdgeDist1 = (double)Utils.getJointParameter(m_joint, "HorizEdgeDistStart", 1.5 * (dFactor + 2.0 * m_dfHoleTolerance));

            //Ändra avståndet till pläten om den sitter på samma sida
            int HorizLayout = (int)Utils.getJointParameter(m_joint, "HorizLayout", (int)0);
            double CutBack;
            // HorizLayout 1 adds the gap between the secondary beam and the main face to the first
            // edge distance; for example, 30 plus a gap of 5 gives 35.
            if (HorizLayout == 1)
            {
                CutBack = getDistBtwSecBeamAndMainFace();
                dHorizEdgeDist1 += CutBack;
            }

            int HorizNoBolts = (int)Utils.getJointParameter(m_joint, "HorizNoBolts", (int)2);
            double dRows1VertDist = (double)Utils.getJointParameter(m_joint, "Gr1VertStartDist", (double)50.0);
            double dRows2VertDist = (double)Utils.getJointParameter(m_joint, "Gr2VertStartDist", (double)50.0);
            // The default column spacing is 4.5 times the diameter, which is 72 for a diameter of
            // 16.
            double dHorizDist = (double)Utils.getJointParameter(m_joint, "HorizIntermedDist", (double)(4.5 * dFactor));
            int Gr1NoLines = (int)Utils.getJointParameter(m_joint, "Gr1NoLines", (int)2);

            // When requested, one more Gr1 row is added and written to the joint parameter, so the
            // change lasts beyond this call.
            if (bIncreaseNumberOfRows)
            {
                Gr1NoLines += 1;
                Joint.SetJointParam((object)Gr1NoLines, "Gr1NoLines");
            }
            double dRows1VertIntermedDist = (double)Utils.getJointParameter(m_joint, "Gr1VertIntermedDist", (double)100.0);
            int Gr2NoLines = (int)Utils.getJointParameter(m_joint, "Gr2NoLines", (int)0);
            double dRows2VertIntermedDist = (double)Utils.getJointParameter(m_joint, "Gr2VertIntermedDist", (double)100.0);
            double VertEndDist = (double)Utils.getJointParameter(m_joint, "VertEndDist", (double)50.0);

            double dHorizEdgeDist2 = (double)Utils.getJointParameter(m_joint, "HorizEdgeDistEnd", 1.5 * (dFactor + 2.0 * m_dfHoleTolerance));

            int SlottedPart = (int)Utils.getJointParameter(m_joint, "SlottedPart", (int)0);
            int SlotDirection = (int)Utils.getJointParameter(m_joint, "SlotDirection", (int)0);
            double SlotOffset = (double)Utils.getJointParameter(m_joint, "SlotOffset", 0.0);
            // The slot length defaults to Utils.getUnitDependentValue of 50.0 or 50.8.
            double SlotLength = (double)Utils.getJointParameter(m_joint, "SlotLength", Utils.getUnitDependentValue(m_joint, 50.0, 50.8));

            // With no columns or no rows the pattern is empty, and the method returns before any
            // spacing or hole data is set.
            if (HorizNoBolts != 0 && Gr1NoLines + Gr2NoLines != 0)
                BoltPattern = new RectangularBoltPattern(m_DesignSystem, Gr1NoLines + Gr2NoLines, HorizNoBolts, dFactor, 2);
            else
            {
                BoltPattern = new RectangularBoltPattern(m_DesignSystem, 0, 0, dFactor, 2);
                return;
            }

            // Entries 1 to Gr1−1 get the Gr1 spacing, entry Gr1 gets the Gr2 start distance, the
            // next Gr2−1 entries get the Gr2 spacing, and the last entry gets the end distance.
            // Example: with Gr1 2 and Gr2 2, entry 1 is the Gr1 spacing, 2 the Gr2 start, 3 the
            // Gr2 spacing and 4 VertEndDist.
            BoltPattern.evT = dRows1VertDist;
            for (int nCount = 1; nCount < Gr1NoLines; nCount++)
                BoltPattern.IntermedDistRows[nCount] = dRows1VertIntermedDist;
            if (Gr2NoLines > 0)
            {
                BoltPattern.IntermedDistRows[Gr1NoLines] = dRows2VertDist;
                for (int nCount = 1; nCount < Gr2NoLines; nCount++)
                    BoltPattern.IntermedDistRows[Gr1NoLines + nCount] = dRows2VertIntermedDist;
            }
            BoltPattern.IntermedDistRows[Gr1NoLines + Gr2NoLines] = VertEndDist;

            // Columns follow the same scheme: the start edge distance, spacings in entries 1 to
            // HorizNoBolts−1, and the end edge distance in the last entry.
            BoltPattern.ehL = dHorizEdgeDist1;
            for (int nCount = 1; nCount < HorizNoBolts; nCount++)
                BoltPattern.IntermedDistCols[nCount] = dHorizDist;
            BoltPattern.IntermedDistCols[HorizNoBolts] = dHorizEdgeDist2;

            // Part 0 (the plate) is slotted for SlottedPart 2 or 3, and part 1 (the secondary web)
            // for 1 or 3. SlotDirection 0 gives horizontal slots with the horizontal offset; any
            // other value gives vertical slots. The unslotted side of a hole is diameter plus
            // tolerance, 18 for 16 and 2.
            for (int nCount = 0; nCount < 2; nCount++)
            {
                if (nCount == 0 && (SlottedPart == 2 || SlottedPart == 3) || nCount == 1 && (SlottedPart == 1 || SlottedPart == 3))
                {
                    if (SlotDirection == 0)
                    {
                        BoltPattern.Hole.HorizLength[nCount] = SlotLength;
                        BoltPattern.Hole.VertLength[nCount] = dFactor + m_dfHoleTolerance;
                        BoltPattern.Hole.HorizOffset[nCount] = SlotOffset;
                        BoltPattern.Hole.VertOffset[nCount] = 0.0;
                    }
                    else
                    {
                        BoltPattern.Hole.HorizLength[nCount] = dFactor + m_dfHoleTolerance;
                        BoltPattern.Hole.VertLength[nCount] = SlotLength;
                        BoltPattern.Hole.HorizOffset[nCount] = 0.0;
                        BoltPattern.Hole.VertOffset[nCount] = SlotOffset;
                    }
                }
                else
                {
                    BoltPattern.Hole.HorizLength[nCount] = dFactor + m_dfHoleTolerance;
                    BoltPattern.Hole.VertLength[nCount] = dFactor + m_dfHoleTolerance;
                    BoltPattern.Hole.HorizOffset[nCount] = 0.0;
                    BoltPattern.Hole.VertOffset[nCount] = 0.0;
                }
            }

        }

        private double getBoltRowsStartDistOffsetToSecBeam(RectangularBoltPattern BoltPattern)
        {
            // Vertical offset of the first bolt row relative to the secondary beam, less the top
            // cope depth. VertLayout 0 uses VertSetOutDist, 1 also subtracts evT, and 2 centres
            // the Gr1 rows on the beam height; any other layout gives 0.
            double dRet = 0.0;
            int Gr1NoLines = (int)Utils.getJointParameter(m_joint, "Gr1NoLines", (int)2);
            int VertLayout = (int)Utils.getJointParameter(m_joint, "VertLayout", (int)0);
            double VertSetOutDist = (double)Utils.getJointParameter(m_joint, "VertSetOutDist", (double)Utils.getUnitDependentValue(m_joint, 30.0, 25.4));

            switch (VertLayout)
            {
                case 0:
                    dRet = VertSetOutDist - m_dfTopCopeDepth;
                    break;
                case 1:
                    dRet = VertSetOutDist - BoltPattern.evT - m_dfTopCopeDepth;
                    break;
                case 2:
                    // Example: total height 400, BoltPattern.sv 75, three Gr1 rows, evT 40 and no
                    // top cope give 200 − 75 − 40 = 85.
                    dRet = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1]).getProfType().getGeometricalData(eProfCommonData.eTotalHeight) / 2.0 - BoltPattern.sv * (Gr1NoLines - 1) / 2.0 - BoltPattern.evT - m_dfTopCopeDepth;
                    break;
            }

            return dRet;
        }

        /// <summary>
        /// Compute the height height of the plate at the main beam face
        /// </summary>
        /// <param name="plMainFace"></param>
        private void computePlateHeightAtMainFace4Check(IPlane plMainFace)
        {
            //Räknar HÖGDEN som plattan har vid balkens YTA
            IPlate plate;
            // Measures the built plate. It finds the first created object with role LugPlate#1,
            // cuts its body with plane B from getUpperAndLowerPlane, and takes the length of the
            // cut segment whose midpoint is closest to the given main face plane. Without such a
            // plate, the field keeps its previous value.
            IPlane planeFaceA = null, planeFaceB = null;

            double dDist = 0.0, dLastDist = 0.0;
            int nShorterLine = 0;

            for (int nPos = 0; nPos < ((IStressModuleJoint)m_joint).CreatedObjects.Count; nPos++)
            {
                if (((IRole)((IStressModuleJoint)m_joint).CreatedObjects[(object)(int)nPos].RoleObject).Name.ToString() == "LugPlate#1")
                {
                    plate = (IPlate)((IStressModuleJoint)m_joint).CreatedObjects[(object)(int)nPos];
                    plate.getUpperAndLowerPlane(ref planeFaceA, ref planeFaceB);
                    //Intersect plane B with the main beam web..
                    ILineSeg3dArray LineSegArray = plate.getAstModeler(eBodyContext.eAfterAllConstruction).intersectWithPlane(planeFaceB);

                    for (int mPos = 0; mPos < LineSegArray.Count; mPos++)
                    {
                        // The midpoint is the segment origin plus its direction scaled by half the
                        // segment length.
                        IVector3d vDir = LineSegArray[(object)(int)mPos].Direction;
                        vDir.Multiply(LineSegArray[(object)(int)mPos].Length * 0.5);
                        IPoint3d pMidPoint = LineSegArray[(object)(int)mPos].Origin;
                        pMidPoint.Add(vDir);

                        // The first segment seeds the minimum, and later segments replace it only
                        // when strictly closer, so a tie keeps the earlier segment.
                        if (mPos == 0)
                        {
                            dDist = plMainFace.get_DistanceTo(pMidPoint);
                            nShorterLine = mPos;
                        }
                        else
                        {
                            dLastDist = plMainFace.get_DistanceTo(pMidPoint);
                            if (dDist > dLastDist)
                            {
                                dDist = dLastDist;
                                nShorterLine = mPos;
                            }
                        }
                    }

                    m_dfPlateHeightAtMainFace = LineSegArray[(object)(int)nShorterLine].EndPoint.DistanceTo(LineSegArray[(object)(int)nShorterLine].StartPoint);
                    break;
                }
            }


        }

        private void computeCopeData()
        {
            // Measures cope depths, cope lengths and the minimum web height from the modelled
            // secondary beam, then the plate height at the main face. Results go into the shared
            // fields; a measurement whose intersections are missing keeps its previous value.
            IBeam mainBeam = (IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)0];
            IBeam secBeam = (IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1];

            ICS3d BeamCropPlaneCS = null;
            ICS3d BeamPhysicalCS = null;
            eBeamEnd BeamEnd = default(eBeamEnd);
            eBeamEnd topBeamEnd = default(eBeamEnd);

            DSCGEOMCOMLib.plane plXZ = new DSCGEOMCOMLib.plane();
            DSCGEOMCOMLib.plane plZY = new DSCGEOMCOMLib.plane();
            DSCGEOMCOMLib.plane plXY = new DSCGEOMCOMLib.plane();

            IVector3d Normalen;
            IVector3d thirdRef;

            IVector3d vSecondaryBeamVector;
            vSecondaryBeamVector = secBeam.PhysicalCSStart.XAxis;
            thirdRef = secBeam.PhysicalCSStart.XAxis;
            Normalen = secBeam.PhysicalCSStart.XAxis;
            ICS3d BeamPhysicalCSLocalCope;
            BeamPhysicalCSLocalCope = secBeam.PhysicalCSStart;
            // getCutOuterCS returns the crop plane CS, used at the end for the plate height, and
            // the beam end at the main beam, used to pick the matching shortening feature.
            secBeam.getCutOuterCS(false, mainBeam, ref BeamCropPlaneCS, ref BeamPhysicalCS, ref BeamEnd, ref topBeamEnd, true);

            //New section to try finding the correct normal of a shorten function
            for (int xx = 0; xx < ((IAstFeaturesArray)secBeam.getFeatures()).Count; xx++)
            {
                // A shortening feature at that same end replaces the beam X axis and start CS with
                // its Normal and cs as the reference for the section plane; when several match,
                // the last one wins.
                if (((IAstFeaturesArray)secBeam.getFeatures())[(object)(int)xx].Type == eFeatureType.FeatureType_BeamShortening)
                {
                    eBeamEnd xEnd;
                    xEnd = ((IBeamShortening)((IAstFeaturesArray)secBeam.getFeatures())[(object)(int)xx]).BeamEnd;
                    if (xEnd == BeamEnd)
                    {
                        Normalen = ((IBeamShortening)((IAstFeaturesArray)secBeam.getFeatures())[(object)(int)xx]).Normal;
                        BeamPhysicalCSLocalCope = ((IBeamShortening)((IAstFeaturesArray)secBeam.getFeatures())[(object)(int)xx]).cs;
                    }
                }
            }

            // At the bearing end, both the offset direction and thirdRef are reversed.
            if (BeamEnd == eBeamEnd.eBeamEnd_Bearing)
            {
                thirdRef.Multiply(-1.0);
                vSecondaryBeamVector.Multiply(-1.0);
            }

            IPoint3d point = BeamPhysicalCSLocalCope.Origin;
            // The section point is moved 0.001 along the negated beam direction, so plXZ passes
            // just off the reference origin.
            vSecondaryBeamVector.Multiply(-0.001);
            point.Add(vSecondaryBeamVector);
            // plXZ is the section plane near the connected end. plZY and plXY pass through the mid
            // origin with normals along the mid X and Z axes, and later split point differences
            // into their depth and length parts.
            plXZ.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)point, (DSCGEOMCOMLib.Vector3d)Normalen);
            plZY.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)secBeam.PhysicalCSMid.Origin, (DSCGEOMCOMLib.Vector3d)secBeam.PhysicalCSMid.XAxis);
            plXY.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)secBeam.PhysicalCSMid.Origin, (DSCGEOMCOMLib.Vector3d)secBeam.PhysicalCSMid.ZAxis);
            IPoint3d newpoint = secBeam.PhysicalCSMid.Origin;
            string BeamType = Utils.getBeamType(secBeam);
            IVector3d ReferneceLine = null;
            // W, C and U profiles use a point on the web-centre reference axis; other profiles
            // keep the mid origin.
            if (BeamType == "W" || BeamType == "C" || BeamType == "U")
            {
                secBeam.getRefAxisWCS(eProfRefAxis.eProfRefAxis_WebCenter, ref newpoint, ref ReferneceLine);
            }
            newpoint.Project((IPlane)plXZ, thirdRef);

            DSCGEOMCOMLib.Line3d SecondaryWebFace = new DSCGEOMCOMLib.Line3d();
            DSCGEOMCOMLib.Line3d SecondaryWebInMid = new DSCGEOMCOMLib.Line3d();
            IVector3d ZAxixSec;
            ZAxixSec = secBeam.PhysicalCSMid.ZAxis;
            // Both lines run along the secondary Z axis projected into the section plane: one
            // through the web point, one through the mid origin.
            ZAxixSec.Project((IPlane)plXZ);

            SecondaryWebFace.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)newpoint, (DSCGEOMCOMLib.Vector3d)ZAxixSec);
            SecondaryWebInMid.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)secBeam.PhysicalCSMid.Origin, (DSCGEOMCOMLib.Vector3d)ZAxixSec);

            IAstModeler tmpAstModeler1;
            IAstModeler ModelerCurve = secBeam.getAstModeler(eBodyContext.eIntermKeepCurving);
            tmpAstModeler1 = secBeam.getAstModeler(eBodyContext.eThoughKeepFilletsAndChamfering_NW);
            // The mid line is intersected with the eIntermKeepCurving body and the web line with
            // the eThoughKeepFilletsAndChamfering_NW body. The first set is then projected onto
            // plXZ along thirdRef so both sets lie in one plane.
            IPoint3dArray SecBeamIntersecsPts = ModelerCurve.intersectWithLine((ILine3d)SecondaryWebInMid);
            IPoint3dArray MainBeamIntersecsPts = tmpAstModeler1.intersectWithLine((ILine3d)SecondaryWebFace);

            //företa dessa då man är säker på att skärningarna kan göras...
            for (int counter = 0; counter < SecBeamIntersecsPts.Count; counter++)
            {
                SecBeamIntersecsPts[(object)(int)counter].Project((IPlane)plXZ, thirdRef);
            }

            // The minimum height is the distance between the first and last hit of the web line in
            // the order returned, before sorting. After sorting both sets along Z, the top depth
            // is the offset between their first points and the bottom depth the offset between
            // their last points, each projected onto plZY.
            if (MainBeamIntersecsPts.Count > 0 && SecBeamIntersecsPts.Count > 0)
            {
                m_dfSecBeamMinHeight = MainBeamIntersecsPts[(object)(int)0].DistanceTo(MainBeamIntersecsPts[(object)(int)(MainBeamIntersecsPts.Count - 1)]);
                Utils.SortPoints(ref MainBeamIntersecsPts, ZAxixSec);
                Utils.SortPoints(ref SecBeamIntersecsPts, ZAxixSec);

                ZAxixSec = SecBeamIntersecsPts[(object)(int)0].Subtract(MainBeamIntersecsPts[(object)(int)0]);
                ZAxixSec.Project((IPlane)plZY);
                m_dfTopCopeDepth = ZAxixSec.Length;

                ZAxixSec = SecBeamIntersecsPts[(object)(int)(SecBeamIntersecsPts.Count - 1)].Subtract(MainBeamIntersecsPts[(object)(int)(MainBeamIntersecsPts.Count - 1)]);
                ZAxixSec.Project((IPlane)plZY);
                m_dfBottomCopeDepth = ZAxixSec.Length;
            }

            // Cope lengths: from the first and last mid-line points, lines along thirdRef hit the
            // body again. The nearest hit after sorting, minus the start point and projected onto
            // plXY, gives the top or bottom length.
            if (SecBeamIntersecsPts.Count > 0)
            {
                SecondaryWebFace.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)SecBeamIntersecsPts[(object)(int)0], (DSCGEOMCOMLib.Vector3d)thirdRef);
                IPoint3dArray SecBeamIntersecsPts2 = tmpAstModeler1.intersectWithLine((ILine3d)SecondaryWebFace);
                if (SecBeamIntersecsPts2.Count > 0)
                {
                    Utils.SortPoints(ref SecBeamIntersecsPts2, thirdRef);
                    ZAxixSec = SecBeamIntersecsPts2[(object)(int)0].Subtract(SecBeamIntersecsPts[(object)(int)0]);
                    ZAxixSec.Project((IPlane)plXY);
                    m_dfTopCopeLength = ZAxixSec.Length;
                }

                SecondaryWebFace.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)SecBeamIntersecsPts[(object)(int)(SecBeamIntersecsPts.Count - 1)], (DSCGEOMCOMLib.Vector3d)thirdRef);
                IPoint3dArray SecBeamIntersecsPts3 = tmpAstModeler1.intersectWithLine((ILine3d)SecondaryWebFace);
                if (SecBeamIntersecsPts3.Count > 0)
                {
                    Utils.SortPoints(ref SecBeamIntersecsPts3, thirdRef);
                    ZAxixSec = SecBeamIntersecsPts3[(object)(int)0].Subtract(SecBeamIntersecsPts[(object)(int)(SecBeamIntersecsPts.Count - 1)]);
                    ZAxixSec.Project((IPlane)plXY);
                    m_dfBottomCopeLength = ZAxixSec.Length;
                }
            }

            //swap top and bottom cope data when the top direction is not the z axis of the beam
            if ((int)Utils.getJointParameter(m_joint, "TopDir4CopeIsSameAsZAxisBeam", (int)1) == 0)
            {
                // When TopDir4CopeIsSameAsZAxisBeam is 0, the top and bottom values are swapped so
                // that top follows the joint's top direction.
                double dTemp = m_dfBottomCopeLength;

                m_dfBottomCopeLength = m_dfTopCopeLength;
                m_dfTopCopeLength = dTemp;

                dTemp = m_dfBottomCopeDepth;
                m_dfBottomCopeDepth = m_dfTopCopeDepth;
                m_dfTopCopeDepth = dTemp;
            }

            //Set up the plane for cutout
            plXZ.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)BeamCropPlaneCS.Origin, (DSCGEOMCOMLib.Vector3d)BeamCropPlaneCS.ZAxis);
            // plXZ has just been rebuilt as the crop plane through the crop CS origin, normal to
            // its Z axis; the plate height is measured against this face.
            computePlateHeightAtMainFace4Check((IPlane)plXZ);


        }
        /// <summary>
        ///  get all contract data and set them in variables
        /// </summary>
        /// <returns></returns>
        private bool getGeneralPresizeValues(double dBeamHeight, ref double dGeneralBoltDiam, ref double dGeneralPlateThick, ref int nGeneralNoRows, ref double dTopOfSteelToFirstHole)
        {
            // Looks up bolt diameter, plate thickness, row count and top-of-steel distance for a
            // depth. Returns true only when a row was read; otherwise the ref values stay as
            // passed in.
            bool bRet = false;

            // The ? placeholder takes dBeamHeight through the ODBC parameter. Rows qualify when
            // their NominalDepth is at least that value, and the first row the reader returns is
            // used.
            string tcQuery = "SELECT " +
                                  "AISC_SettingsForShearPlate.BoltDiameter, " +
                                  "AISC_SettingsForShearPlate.Thickness, " +
                                  "AISC_SettingsForShearPlate.NumberOfRows, " +
                                  "AISC_SettingsForShearPlate.TopOfSteelToFirstHole " +
                            " FROM " +
                                  "AISC_SettingsForShearPlate " +
                            " WHERE " +
                                  "AISC_SettingsForShearPlate.NominalDepth >= ?";

            OdbcConnection DBConn = new OdbcConnection(DataSources.getDBConnectionString(eDSN.eConnectionDesignDSN));

            // Any exception, such as a failed open or a column that cannot be read as the
            // requested type, is caught and leads to false. The connection is disposed in every
            // case; the reader is closed only when no exception occurred.
            try
            {
                OdbcCommand DBCmd = new OdbcCommand(tcQuery, DBConn);
                DBCmd.Parameters.AddWithValue("NominalDepth", dBeamHeight);
                DBConn.Open();
                OdbcDataReader DBReader = DBCmd.ExecuteReader();

                while (DBReader.Read())
                {
                    dGeneralBoltDiam = DBReader.GetDouble(0);
                    dGeneralPlateThick = DBReader.GetDouble(1);
                    nGeneralNoRows = DBReader.GetInt32(2);
                    dTopOfSteelToFirstHole = DBReader.GetDouble(3);

                    bRet = true;
                    break;
                }

                DBReader.Close();
            }
            catch (Exception)
            {
            }
            finally
            {
                DBConn.Dispose();
            }

            return bRet;
        }

        private void SetPresizeValues(out RectangularBoltPattern BoltPattern)
        {
            // Prepares the presize starting point. It must run after setDefaultValues, because it
            // overwrites plate thickness and bolt diameter and uses the hole tolerance through
            // getBoltPattern.
            double BoltsDiameter = 0.0;
            double PlateThickness = 0.0;
            int NoOfRows = 0;
            double TopOfSteelToFirstHole = 0.0;

            //Check om det finns kontract
            double dBeamHeight = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1]).getProfType().getGeometricalData(eProfCommonData.eTotalHeight);
            double nMappedDBHeight = 0;
            // The table lookup uses the mapped nominal depth from Utils.getMappedNominalDepth,
            // while dBeamHeight, the actual total height, is kept for the web height.
            nMappedDBHeight = Utils.getMappedNominalDepth((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1], m_DesignSystem);

            if (getGeneralPresizeValues(nMappedDBHeight, ref BoltsDiameter, ref PlateThickness, ref NoOfRows, ref TopOfSteelToFirstHole))
            {
                // A table row sets thickness and diameter in both the joint and the fields, and
                // fixes VertLayout to 0. Example: a top-of-steel distance of 75 with
                // Gr1VertStartDist 50 gives VertSetOutDist 25; 4 rows with 1 Gr2 row give
                // Gr1NoLines 3.
                Joint.SetJointParam((object)PlateThickness, "PlateThickness");
                m_dfPlateThickness = PlateThickness;
                Joint.SetJointParam((object)BoltsDiameter, "BoltsDiameter");
                m_dfBoltDiameter = BoltsDiameter;

                double Gr1VertStartDist = (double)Utils.getJointParameter(m_joint, "Gr1VertStartDist", (double)Utils.getUnitDependentValue(m_joint, 50.0, 50.8));

                Joint.SetJointParam((object)0, "VertLayout");
                Joint.SetJointParam(TopOfSteelToFirstHole - Gr1VertStartDist, "VertSetOutDist");

                int Gr2NoLines = (int)Utils.getJointParameter(m_joint, "Gr2NoLines", (int)0);
                Joint.SetJointParam(NoOfRows - Gr2NoLines, "Gr1NoLines");
            }

            // Situation parameters are applied next, so BoltsDiameter is read again afterwards;
            // the plate thickness is not read again.
            setSituationPresizeValues();

            //Denna skall sättas dvs få samma värde då det man kollade på av hålkant på platta var denna diameter
            m_dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", m_dfBoltDiameter);

            //Beräkna Zopet
            computeCopeData4Presize();
            // Example: a total height of 450 with a top cope depth of 30 and no bottom cope leaves
            // 420.
            m_dfSecBeamMinHeight = dBeamHeight - m_dfTopCopeDepth - m_dfBottomCopeDepth;

            //Initiera BoltPatternettet
            getBoltPattern(out BoltPattern, false);

            //Denna måste beräknas med hjälp av radavstånden i BoltPattérnet
            m_dfPlateHeightAtMainFace = BoltPattern.IntermedDistRows[0];
            for (int nCount = 1; nCount < BoltPattern.IntermedDistRows.Length; nCount++)
                m_dfPlateHeightAtMainFace += BoltPattern.IntermedDistRows[nCount];

            computePlateHeightAtMainFace4Presize();
        }

        /// <summary>
        /// Presize the bolts
        /// </summary>
        /// <param name="Report"></param>
        /// <returns></returns>
        private eJointStatus presizeBolts(JointDesignReport Report, ref RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            // Starts as failed so the loop runs at least once. Each pass rebuilds the pattern from
            // the parameters and m_dfBoltDiameter and checks it into a scratch report. On failure
            // it moves to the next bolt diameter and writes it to the joint at once.
            eJointStatus eJSRet = eJointStatus.eJointFailed;
            double[] dThicknessARR = new double[2];
            double[] dFuARR = new double[2];

            int Gr1NoLines = (int)Utils.getJointParameter(m_joint, "Gr1NoLines", (int)2);
            // The original diameter and row count are kept so the joint can be restored if no size
            // passes.
            double OrginalBoltDia = m_dfBoltDiameter;

            int WHAT = (int)Utils.getJointParameter(m_joint, "BoltsAlignment", (int)0);
            string NormType = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            string BoltSet = (string)Utils.getJointParameter(m_joint, "BoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
            string Material = (string)Utils.getJointParameter(m_joint, "BoltsMaterial", Utils.getDefaultSTR("C401_Material"));

            dThicknessARR[0] = m_dfPlateThickness;
            dThicknessARR[1] = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1]).getProfType().getGeometricalData(eProfCommonData.eWebThick);
            dFuARR[0] = m_PlateMaterial.Fu;
            dFuARR[1] = m_SecBeamMaterial.Fu;

            int nIdenticalConnObjs = 1;
            if ((int)Utils.getJointParameter(m_joint, "ChangeSide", 0) > 1)
                nIdenticalConnObjs = 2;

            bool IncreaseBoltDiameter = true;

            double dFlangeForceLRFD = 0.0;
            if (WHAT == 0)//vinkelrätt anslutning
                Utils.getCombinedForcesAngleAtSecondary((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)0], (IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)1], false, m_dfP[nTorsorsIndex], m_dfV[nTorsorsIndex], out dFlangeForceLRFD);
            else
                Utils.getCombinedForcesAngleAtSecondary((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)0], (IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)1], true, m_dfP[nTorsorsIndex], m_dfV[nTorsorsIndex], out dFlangeForceLRFD);

            // The check takes the resultant of V and P; P alone decides whether the case is shear
            // only.
            double dForce = Math.Sqrt(m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex]);
            double dForce1 = m_dfP[nTorsorsIndex];

            JointDesignReport BoltReport = new JointDesignReport(new UnitsManager(((IStressModuleJoint)m_joint).Units));
            BoltReport.Name = Prompts.Instance["CurrentReport"];

            // Ends when a diameter passes or when Utils.getNextAvailableBoltDiameter reports
            // through IncreaseBoltDiameter that no next size exists. Example: 16 fails, the next
            // size returned passes, and that size stays in BoltsDiameter.
            while ((eJSRet != eJointStatus.eJointChecked) && IncreaseBoltDiameter != false)
            {
                //Initiera BoltPatternettet
                getBoltPattern(out BoltPattern, false);

                BoltReport.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
                BoltReport.ConnectionCapacity.resetValues();
                BoltStrengthCheck BoltCheck = new BoltStrengthCheck(NAJoints.ShearPlate, new UnitsManager(((IStressModuleJoint)m_joint).Units), BoltReport, m_NAStandard, m_DesignSystem, BoltPattern, dFuARR, dThicknessARR, false, dFlangeForceLRFD);
                // UsedForChecking false tells the check it is part of a presize run.
                BoltCheck.UsedForChecking = false;
                BoltCheck.BoltVerticalTopOffset[0] = 0.0;
                BoltCheck.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToSecBeam(BoltPattern);
                BoltCheck.BoltHorizontalLeftOffset[0] = 0.0;
                BoltCheck.BoltHorizontalLeftOffset[1] = - getDistBtwSecBeamAndMainFace();
                BoltCheck.ThreadCondition = m_BoltThreadCondition;
                BoltCheck.BoltStandard = NormType;
                BoltCheck.NumberOfIdenticalConnObjs = nIdenticalConnObjs;
                BoltCheck.UseElasticMethod = m_nBoltCheckMethod;

                if (dForce1 < 0 || Utils.Equals(dForce1, 0))
                    BoltCheck.OnlyShearForceExists = true;

                if (BoltCheck.Check(dForce, m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex], m_dfV[nTorsorsIndex]) == 0)
                    eJSRet = eJointStatus.eJointChecked;
                else
                    eJSRet = eJointStatus.eJointFailed;

                if (eJSRet != eJointStatus.eJointChecked)
                {
                    double BoltDiameter = m_dfBoltDiameter;
                    BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(NormType, BoltSet, Material, BoltDiameter, out IncreaseBoltDiameter);
                    Joint.SetJointParam(BoltPattern.BoltDiameter, "BoltsDiameter");
                    m_dfBoltDiameter = BoltPattern.BoltDiameter;
                }
            }

            //No bolt available, restore the original values
            if (eJSRet != eJointStatus.eJointChecked)
            {
                // When no diameter passes, the original diameter and Gr1NoLines are written back,
                // the pattern is rebuilt, and the check runs once more. The report and the
                // returned pattern then show the original design.
                Joint.SetJointParam(OrginalBoltDia, "BoltsDiameter");
                m_dfBoltDiameter = OrginalBoltDia;

                Joint.SetJointParam((object)Gr1NoLines, "Gr1NoLines");
                BoltPattern.BoltDiameter = m_dfBoltDiameter;
                getBoltPattern(out BoltPattern, false);

                BoltReport.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
                BoltReport.ConnectionCapacity.resetValues();
                BoltStrengthCheck BoltCheck = new BoltStrengthCheck(NAJoints.ShearPlate, new UnitsManager(((IStressModuleJoint)m_joint).Units), BoltReport, m_NAStandard, m_DesignSystem, BoltPattern, dFuARR, dThicknessARR, false, dFlangeForceLRFD);
                BoltCheck.UsedForChecking = false;
                BoltCheck.BoltVerticalTopOffset[0] = 0.0;
                BoltCheck.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToSecBeam(BoltPattern);
                BoltCheck.BoltHorizontalLeftOffset[0] = 0.0;
                BoltCheck.BoltHorizontalLeftOffset[1] = -getDistBtwSecBeamAndMainFace();
                BoltCheck.ThreadCondition = m_BoltThreadCondition;
                BoltCheck.BoltStandard = NormType;
                BoltCheck.NumberOfIdenticalConnObjs = nIdenticalConnObjs;
                BoltCheck.UseElasticMethod = m_nBoltCheckMethod;

                if (dForce1 < 0 || Utils.Equals(dForce1, 0))
                    BoltCheck.OnlyShearForceExists = true;

                if (BoltCheck.Check(dForce, m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex], m_dfV[nTorsorsIndex]) == 0)
                    eJSRet = eJointStatus.eJointChecked;
                else
                    eJSRet = eJointStatus.eJointFailed;
            }
            else
            {
                // On success, the field and the joint parameter hold the accepted diameter, and
                // BoltPattern is the pattern that passed.
                m_dfBoltDiameter = BoltPattern.BoltDiameter;
                Joint.SetJointParam((object)m_dfBoltDiameter, "BoltsDiameter");
            }

            // Only the capacity values and the last chapter of the scratch report are copied, so
            // the main report shows the final attempt rather than every failed size.
            Report.ConnectionCapacity.setNecessaryValuesFrom(BoltReport.ConnectionCapacity);

            Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
            // AddChapter creates the slot, which is then replaced by the scratch report's last
            // chapter.
            Report.Chapter[Report.Chapter.Length - 1] = BoltReport.Chapter[BoltReport.Chapter.Length - 1];

            return eJSRet;
        }

        /// <summary>
        /// Presize the plate
        /// </summary>
        /// <param name="Report"></param>
        /// <returns></returns>
        private eJointStatus presizePlate(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            // Raises m_dfPlateThickness until the plate check on projected V passes, with at most
            // 10 attempts.
            eJointStatus eJSRet = eJointStatus.eJointUnchecked;

            // Thickness at entry. Because the field is shared, later load cases start from
            // whatever thickness an earlier case settled on.
            double OrginalPlateThickness = m_dfPlateThickness;
            double dFlangeWidthLRFD = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1]).getProfType().getGeometricalData(eProfCommonData.eWebThick);
            double dWeldLength = 0.0;
            int HorizNoBolts = (int)Utils.getJointParameter(m_joint, "HorizNoBolts", (int)2);
            int Gr1NoLines = (int)Utils.getJointParameter(m_joint, "Gr1NoLines", (int)2);
            int Gr2NoLines = (int)Utils.getJointParameter(m_joint, "Gr2NoLines", (int)0);
            // The weld length is computed as in checkPlate.
            if ((HorizNoBolts == 0) || (Gr1NoLines + Gr2NoLines == 0))
            {
                dWeldLength = (double)Utils.getJointParameter(m_joint, "WeldLengthIfNoBolts", (double)100.0);
            }
            else
            {
                for (int nCount = 0; nCount < BoltPattern.IntermedDistRows.Length; nCount++)
                    dWeldLength += BoltPattern.IntermedDistRows[nCount];
            }


            JointDesignReport PlateReport = new JointDesignReport(new UnitsManager(((IStressModuleJoint)m_joint).Units));
            PlateReport.Name = Prompts.Instance["CurrentReport"];


            int nCount2 = 0;
            // Each failed attempt adds 1.0 in the metric system and 1.5875 otherwise. Example:
            // metric 10 failing three times and then passing ends at 13. After ten failures the
            // field has been raised ten times before the restore below.
            while ((eJSRet != eJointStatus.eJointChecked && nCount2 < 10))
            {
                PlateReport.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
                PlateReport.ConnectionCapacity.resetValues();
                PlateStrengthCheck PlateCheck = new PlateStrengthCheck(new UnitsManager(((IStressModuleJoint)m_joint).Units), PlateReport, m_NAStandard, BoltPattern, m_DesignSystem, m_dfPlateThickness, dFlangeWidthLRFD, dWeldLength, m_PlateMaterial);
                if (PlateCheck.Check(m_dfV_proj[nTorsorsIndex]) == 0)
                    eJSRet = eJointStatus.eJointChecked;
                else
                    eJSRet = eJointStatus.eJointFailed;

                if (eJSRet != eJointStatus.eJointChecked)
                {
                    if ((int)m_DesignSystem == (int)DesignSystem.Metric)
                        m_dfPlateThickness += 1.0;
                    else
                        m_dfPlateThickness += 1.5875;
                }
                nCount2++;
            }

            if (eJSRet != eJointStatus.eJointChecked)
            {
                // When no thickness passed within ten tries, the entry thickness is restored in
                // both the joint and the field and checked once more for the report.
                Joint.SetJointParam((object)OrginalPlateThickness, "PlateThickness");
                m_dfPlateThickness = OrginalPlateThickness;

                PlateReport.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
                PlateReport.ConnectionCapacity.resetValues();
                PlateStrengthCheck PlateCheck = new PlateStrengthCheck(new UnitsManager(((IStressModuleJoint)m_joint).Units), PlateReport, m_NAStandard, BoltPattern, m_DesignSystem, m_dfPlateThickness, dFlangeWidthLRFD, dWeldLength, m_PlateMaterial);
                if (PlateCheck.Check(m_dfV_proj[nTorsorsIndex]) == 0)
                    eJSRet = eJointStatus.eJointChecked;
                else
                    eJSRet = eJointStatus.eJointFailed;
            }
            else
            {
                // A passing thickness is written to the joint. If it differs from the entry value,
                // PresizeJoint repeats its whole pass so the other steps use it.
                Joint.SetJointParam((object)m_dfPlateThickness, "PlateThickness");

                if (!Utils.Equals(m_dfPlateThickness, OrginalPlateThickness))
                    m_bRedoAllChecking = true;
            }

            Report.ConnectionCapacity.setNecessaryValuesFrom(PlateReport.ConnectionCapacity);

            Report.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
            Report.Chapter[Report.Chapter.Length - 1] = PlateReport.Chapter[PlateReport.Chapter.Length - 1];

            return eJSRet;
        }

        /// <summary>
        /// Presize the weld to the main beam flange
        /// </summary>
        /// <param name="Report"></param>
        /// <returns></returns>
        private eJointStatus presizeWeldOnMain(JointDesignReport Report, int nTorsorsIndex)
        {
            // Searches for a main weld size that passes: it starts from an estimate based on the
            // force, then tries up to ten fixed steps.
            eJointStatus eJSRet = eJointStatus.eJointUnchecked;
            double dWeldSize = (double)Utils.getJointParameter(m_joint, "WeldThickMainWeb", (double)Utils.getDefaultDBL("C800_Thickness"));
            double originalWeldSize = dWeldSize;

            double dWeldLength = m_dfPlateHeightAtMainFace;

            int nNoOfLines = 1;

            double[] dThicknessARR = new double[2];
            double[] dFuARR = new double[2];
            dThicknessARR[0] = m_dfPlateThickness;
            dThicknessARR[1] = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)0]).getProfType().getGeometricalData(eProfCommonData.eWebThick);
            dFuARR[0] = m_PlateMaterial.Fu;
            dFuARR[1] = m_MainBeamMaterial.Fu;

            double dDFElastic = 0.0;
            double dPhi, dD;
            // Estimate = resultant / (factor × lines × 0.6 × FEXX × cos 45° × length), with factor
            // 0.75 under LRFD and effectively 0.5 under ASD through the division by dD. Example
            // for LRFD: a resultant of 100000, FEXX 413.685, length 200 and one line give about
            // 3.8.
            if ((int)m_NAStandard == (int)NAStandard.LRFD)
            {
                dPhi = 0.75;
                dDFElastic = Math.Sqrt(m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex]) / (dPhi * nNoOfLines * 0.6 * m_dfFEXX * Math.Cos(45.0 * (Math.PI / 180.0)) * dWeldLength);
            }
            else
            {
                dD = 2.0;
                dDFElastic = Math.Sqrt(m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex]) / (nNoOfLines * 0.6 * m_dfFEXX * Math.Cos(45.0 * (Math.PI / 180.0)) * dWeldLength / dD);
            }

            // The starting size is the larger of the parameter value and the estimate.
            if (dWeldSize < dDFElastic)
                dWeldSize = dDFElastic;

            int nCount = 0;
            JointDesignReport WeldReport = new JointDesignReport(new UnitsManager(((IStressModuleJoint)m_joint).Units));
            WeldReport.Name = Prompts.Instance["CurrentReport"];
            // Each failure adds 1.0 in the metric system and 1.5875 otherwise, and each attempt
            // writes a chapter to the scratch report.
            while (eJSRet != eJointStatus.eJointChecked && nCount < 10)
            {
                WeldReport.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnMain"]);
                WeldReport.ConnectionCapacity.resetValues();
                WeldStrengthCheck WeldCheck = new WeldStrengthCheck(NAJoints.ShearPlate, new UnitsManager(((IStressModuleJoint)m_joint).Units), WeldReport, m_NAStandard, m_DesignSystem, dWeldLength, dWeldSize, m_dfFEXX, nNoOfLines, dThicknessARR, dFuARR, false);
                int nIdenticalConnObjs = 1;
                if ((int)Utils.getJointParameter(m_joint, "ChangeSide", 0) > 1)
                    nIdenticalConnObjs = 2;

                WeldCheck.NumberOfIdenticalConnObjs = nIdenticalConnObjs;
                WeldCheck.doCheckMaxWeldSize = false;
                if (WeldCheck.Check(Math.Sqrt(m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex])) == 0)
                    eJSRet = eJointStatus.eJointChecked;
                else
                    eJSRet = eJointStatus.eJointFailed;

                if (eJSRet != eJointStatus.eJointChecked)
                {
                    if ((int)m_DesignSystem == (int)DesignSystem.Metric)
                        dWeldSize += 1.0;
                    else
                        dWeldSize += 1.5875;
                }
                nCount++;
            }

            // If no size passes, the original size is written back and checked once more;
            // otherwise the passing size is written to WeldThickMainWeb. A size change here does
            // not set m_bRedoAllChecking.
            if (eJSRet != eJointStatus.eJointChecked)
            {
                Joint.SetJointParam((object)originalWeldSize, "WeldThickMainWeb");

                WeldReport.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnMain"]);
                WeldReport.ConnectionCapacity.resetValues();
                WeldStrengthCheck WeldCheck = new WeldStrengthCheck(NAJoints.ShearPlate, new UnitsManager(((IStressModuleJoint)m_joint).Units), WeldReport, m_NAStandard, m_DesignSystem, dWeldLength, originalWeldSize, m_dfFEXX, nNoOfLines, dThicknessARR, dFuARR, false);
                int nIdenticalConnObjs = 1;
                if ((int)Utils.getJointParameter(m_joint, "ChangeSide", 0) > 1)
                    nIdenticalConnObjs = 2;

                WeldCheck.NumberOfIdenticalConnObjs = nIdenticalConnObjs;
                WeldCheck.doCheckMaxWeldSize = false;
                if (WeldCheck.Check(Math.Sqrt(m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex])) == 0)
                    eJSRet = eJointStatus.eJointChecked;
                else
                    eJSRet = eJointStatus.eJointFailed;
            }
            else
                Joint.SetJointParam((object)dWeldSize, "WeldThickMainWeb");


            // As with the bolts and plate, only the capacity values and the final chapter reach
            // the main report.
            Report.ConnectionCapacity.setNecessaryValuesFrom(WeldReport.ConnectionCapacity);

            Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnMain"]);
            Report.Chapter[Report.Chapter.Length - 1] = WeldReport.Chapter[WeldReport.Chapter.Length - 1];

            return eJSRet;
        }

        /// <summary>
        /// Presize the weld to the secondary beam flange or web
        /// </summary>
        /// <param name="Report"></param>
        /// <returns></returns>
        private eJointStatus presizeWeldOnSecondary(JointDesignReport Report, int nTorsorsIndex)
        {
            // Same search as presizeWeldOnMain, applied to the weld on the secondary beam: the
            // length is WeldLengthIfNoBolts, the second part is the secondary web, and the result
            // goes to WeldThickAtSecBeam.
            eJointStatus eJSRet = eJointStatus.eJointUnchecked;
            double dWeldSize = (double)Utils.getJointParameter(m_joint, "WeldThickAtSecBeam", (double)Utils.getDefaultDBL("C800_Thickness"));
            double originalWeldSize = dWeldSize;
            double dWeldLength = (double)Utils.getJointParameter(m_joint, "WeldLengthIfNoBolts", (double)100.0);

            int nNoOfLines = 1;

            double[] dThicknessARR = new double[2];
            double[] dFuARR = new double[2];
            dThicknessARR[0] = m_dfPlateThickness;
            dThicknessARR[1] = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1]).getProfType().getGeometricalData(eProfCommonData.eWebThick);
            dFuARR[0] = m_PlateMaterial.Fu;
            dFuARR[1] = m_SecBeamMaterial.Fu;


            double dDFElastic = 0.0;
            double dPhi, dD;
            if ((int)m_NAStandard == (int)NAStandard.LRFD)
            {
                dPhi = 0.75;
                dDFElastic = Math.Sqrt(m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex]) / (dPhi * nNoOfLines * 0.6 * m_dfFEXX * Math.Cos(45.0 * (Math.PI / 180.0)) * dWeldLength);
            }
            else
            {
                dD = 2.0;
                dDFElastic = Math.Sqrt(m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex]) / (nNoOfLines * 0.6 * m_dfFEXX * Math.Cos(45.0 * (Math.PI / 180.0)) * dWeldLength / dD);
            }

            if (dWeldSize < dDFElastic)
                dWeldSize = dDFElastic;


            int nCount = 0;

            // Two identical connection objects also switch on the maximum weld size check for
            // every attempt.
            bool doCheckMaxWeldSize = false;
            int nIdenticalConnObjs = 1;
            if ((int)Utils.getJointParameter(m_joint, "ChangeSide", (int)0) > 1)
            {
                nIdenticalConnObjs = 2;
                doCheckMaxWeldSize = true;
            }

            JointDesignReport WeldReport = new JointDesignReport(new UnitsManager(((IStressModuleJoint)m_joint).Units));
            WeldReport.Name = Prompts.Instance["CurrentReport"];
            // Same ten-attempt loop and step sizes as for the main weld.
            while ((eJSRet != eJointStatus.eJointChecked && nCount < 10))
            {
                WeldReport.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnSecondary"]);
                WeldReport.ConnectionCapacity.resetValues();
                WeldStrengthCheck WeldCheck = new WeldStrengthCheck(NAJoints.ShearPlate, new UnitsManager(((IStressModuleJoint)m_joint).Units), WeldReport, m_NAStandard, m_DesignSystem, dWeldLength, dWeldSize, m_dfFEXX, nNoOfLines, dThicknessARR, dFuARR, doCheckMaxWeldSize);
                WeldCheck.NumberOfIdenticalConnObjs = nIdenticalConnObjs;
                if (WeldCheck.Check(Math.Sqrt(m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex])) == 0)
                    eJSRet = eJointStatus.eJointChecked;
                else
                    eJSRet = eJointStatus.eJointFailed;

                if (eJSRet != eJointStatus.eJointChecked)
                {
                    if ((int)m_DesignSystem == (int)DesignSystem.Metric)
                        dWeldSize += 1.0;
                    else
                        dWeldSize += 1.5875;
                }
                nCount++;
            }

            // On failure, the original size is restored in the joint and checked once more; on
            // success, the passing size is written.
            if (eJSRet != eJointStatus.eJointChecked)
            {
                Joint.SetJointParam((object)originalWeldSize, "WeldThickAtSecBeam");

                WeldReport.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnSecondary"]);
                WeldReport.ConnectionCapacity.resetValues();
                WeldStrengthCheck WeldCheck = new WeldStrengthCheck(NAJoints.ShearPlate, new UnitsManager(((IStressModuleJoint)m_joint).Units), WeldReport, m_NAStandard, m_DesignSystem, dWeldLength, originalWeldSize, m_dfFEXX, nNoOfLines, dThicknessARR, dFuARR, doCheckMaxWeldSize);
                WeldCheck.NumberOfIdenticalConnObjs = nIdenticalConnObjs;
                if (WeldCheck.Check(Math.Sqrt(m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex])) == 0)
                    eJSRet = eJointStatus.eJointChecked;
                else
                    eJSRet = eJointStatus.eJointFailed;
            }
            else
                Joint.SetJointParam((object)dWeldSize, "WeldThickAtSecBeam");

            Report.ConnectionCapacity.setNecessaryValuesFrom(WeldReport.ConnectionCapacity);

            Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnSecondary"]);
            Report.Chapter[Report.Chapter.Length - 1] = WeldReport.Chapter[WeldReport.Chapter.Length - 1];

            return eJSRet;
        }
        /// <summary>
        /// 
        /// </summary>
        public int RecalculateSimpleMaxTorsor
        {
            // Plain storage for m_nRecalculateSimpleMaxTorsor.
            set { m_nRecalculateSimpleMaxTorsor = value; }
            get { return m_nRecalculateSimpleMaxTorsor; }
        }

        /// <summary>
        /// Set default variables
        /// </summary>
        private void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName)
        {
            //hämta ej sparad data från loogen
            string tcValueStrFromLogg;
            // Loads everything a check needs into the fields; CheckJoint and PresizeJoint both
            // call it first. Values from Utils.getConfigurationData serve as fallbacks for the
            // module-specific data stored on the joint.
            int nValueINTFromLogg;
            int nValueINTUSEDLOAD;
            int nValueINTUFLType;
            int nValueINT;
            Utils.getConfigurationData(out tcValueStrFromLogg, out nValueINTFromLogg, out m_nDefaultUniformLoad, out nValueINTUFLType, out nValueINTUSEDLOAD, out m_nBoltCheckMethod);

            //initialisera med värden sparad huvudmodulen
            nValueINTFromLogg = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultNAStandard", (object)nValueINTFromLogg);
            m_nDefaultUniformLoad = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultUniformLoad", (object)m_nDefaultUniformLoad);
            nValueINTUFLType = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "UFLType", (object)nValueINTUFLType);
            tcValueStrFromLogg = (string)Utils.getJointNSAModuleSpecificData(m_joint, this, "WeldElectrode", (object)tcValueStrFromLogg);
            // The thread condition has no configuration fallback and defaults to 0.
            nValueINT = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", (object)0);
            nValueINTUSEDLOAD = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "MomentType", (object)nValueINTUSEDLOAD);
            m_nBoltCheckMethod = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltCheckMethod", (object)m_nBoltCheckMethod);
            int nDetailedReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
            // Mappings: BoltThreadCondition 0 gives N and any other value X; DefaultNAStandard 0
            // gives LRFD and any other value ASD; ReportFormat 0 gives RTF and any other value
            // HTML.
            if (nValueINT == 0)
                m_BoltThreadCondition = eBoltThreadCondition.N;
            else
                m_BoltThreadCondition = eBoltThreadCondition.X;
            if (nValueINTFromLogg == 0)
                m_NAStandard = NAStandard.LRFD;
            else
                m_NAStandard = NAStandard.ASD;
            if (nDetailedReportFormat == 0)
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
            else
                m_DetailedReportFormat = eDetailedReportFormat.HTML;

            // Metric is the fallback, and Utils.getDesignSystem receives the field by reference to
            // set it from the joint.
            m_DesignSystem = DesignSystem.Metric;
            //set the default unit use to be the same as the joint.. 
            Utils.getDesignSystem(m_joint, ref m_DesignSystem);

            // The electrode string, taken from configuration or the stored WeldElectrode entry,
            // sets the FEXX used by all weld checks.
            m_dfFEXX = Utils.getFEXXValue(tcValueStrFromLogg);

            // AutomaticValues defaults to 0 when the joint uses detailed torsors and to 1
            // otherwise; a stored value overrides both.
            int nUsedAutomValues = 1;
            if (m_joint.UseDetailedTorsors)
                nUsedAutomValues = 0;

            nUsedAutomValues = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "AutomaticValues", (object)nUsedAutomValues);

            double TRPlastic, TRElastic, VR, PuorVu, VuorPu;
            // Uniform-load values are computed on every run, whether or not the automatic mode
            // uses them.
            Utils.getBeamUniformLoadEffort((IStraightBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)0], (IStraightBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1], m_NAStandard, out TRPlastic, out TRElastic, out VR, out PuorVu, out VuorPu);

            m_dfTRPlastic = TRPlastic;
            m_dfTRElastic = TRElastic;
            m_dfVR = VR;

            // Automatic mode gives one case with a null name and P of zero. V is VR when
            // DefaultUniformLoad is 0; otherwise it is TR plastic for UFLType 0 and TR elastic for
            // any other value.
            if (nUsedAutomValues == 1) // 0 = no, 1 = yes
            {
                bShowLoadCaseName = false;
                m_dfV = new double[1] { 0.0 };
                m_dfP = new double[1] { 0.0 };
                m_dfP_proj = new double[1] { 0.0 };
                m_dfV_proj = new double[1] { 0.0 };
                m_sCaseName = new string[1];

                if (m_nDefaultUniformLoad == 0) // 0 = VR, 1 = TR
                    m_dfV[0] = VR;
                else // TR
                {
                    if (nValueINTUFLType == 0) // 0 = plastic, 1 = elastic
                        m_dfV[0] = TRPlastic;
                    else
                        m_dfV[0] = TRElastic;
                }

                m_dfP[0] = 0.0;
            }
            else // tagit värden från forcen...
            {
                // In load-case mode, Utils.computeTheEfforts replaces m_dfP, m_dfV and m_sCaseName
                // with per-case arrays. The projection arrays are then sized to match, keeping all
                // the arrays parallel.
                bShowLoadCaseName = true;
                double[] dMu;
                Utils.computeTheEfforts(m_joint, m_joint.GetJointNSAModuleLoadingCases(this), m_joint.UseDetailedTorsors, out dMu, out m_dfP, out m_dfV, out m_sCaseName, /*1=Vmax,2=Pmax,Mumax*/1);

                m_dfP_proj = new double[m_sCaseName.Length];
                m_dfV_proj = new double[m_sCaseName.Length];

                // A single case whose name starts with SimpleMax is treated like the automatic
                // case and is not named in the report.
                if (m_sCaseName.Length == 1 && m_sCaseName[0].StartsWith("SimpleMax"))
                    bShowLoadCaseName = false;
            }

            double dummyVal1, dummyVal2, dummyVal3, dummyVal4;
            // Projects each case's P and V at the main beam with the two extra force inputs set to
            // zero; the other four outputs are discarded.
            for (int xx = 0; xx < m_sCaseName.Length; xx++)
            {
                Utils.getCombinedForcesDataAtMain((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)0], (IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1],
                    null,//Parent
                    m_dfP[xx], m_dfV[xx], 0.0, 0.0,
                    out m_dfP_proj[xx], out m_dfV_proj[xx], out dummyVal1, out dummyVal2, out dummyVal3, out dummyVal4);
            }



            // Beam materials are built from the parts' material names.
            m_MainBeamMaterial = new Material(((IEqualPartObject)(((IStressModuleJoint)m_joint).InputObjects[(object)(int)0])).Material.ToString());
            m_SecBeamMaterial = new Material(((IEqualPartObject)(((IStressModuleJoint)m_joint).InputObjects[(object)(int)1])).Material.ToString());
            //datan plate material ska endast tillämpas vid check
            if (bUsedForChecking)
            {
                // For checking, the plate material comes from the first created LugPlate#1 object,
                // with a fixed default material name when none exists. Presizing uses the
                // C300_Material default instead.
                string plateMaterial = "ASTMA36";
                for (int nPos = 0; nPos < ((IStressModuleJoint)m_joint).CreatedObjects.Count; nPos++)
                {
                    if (((IRole)((IStressModuleJoint)m_joint).CreatedObjects[(object)(int)nPos].RoleObject).Name.ToString() == "LugPlate#1")
                    {
                        plateMaterial = ((IEqualPartObject)(((IStressModuleJoint)m_joint).CreatedObjects[(object)(int)nPos])).Material.ToString();
                        break;
                    }
                }
                m_PlateMaterial = new Material(plateMaterial);
            }
            else
                m_PlateMaterial = new Material(Utils.getDefaultSTR("C300_Material"));

            // Defaults are read first, then overridden by the PlateThickness and BoltsDiameter
            // joint parameters; the hole tolerance has no joint parameter.
            m_dfHoleTolerance = (double)Utils.getDefaultDBL("C401_HoleTolerance");
            m_dfPlateThickness = (double)Utils.getDefaultDBL("C300_Thickness");
            m_dfBoltDiameter = (double)Utils.getDefaultDBL("C401_Diameter");


            m_dfPlateThickness = (double)Utils.getJointParameter(m_joint, "PlateThickness", (double)m_dfPlateThickness);
            m_dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", (double)m_dfBoltDiameter);
        }

        /// <summary>
        /// beräkna Copepresize.
        /// </summary>
        private void computeCopeData4Presize()
        {

            // Derives cope sizes from parameters and profile data for presizing, without any
            // modelled geometry. A flag other than 0 or 1 always zeroes that cope; 0 zeroes it
            // unless both rotation tests are true.
            int TopCope = (int)Utils.getJointParameter(m_joint, "TopCope", (int)0);
            int BottomCope = (int)Utils.getJointParameter(m_joint, "BottomCope", (int)0);


            //Beräkna Primary Beam Data
            IBeam mainBeam = (IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)0];
            IBeam secBeam = (IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1];

            // PrimTF holds the main beam's total height, PrimTW its top width, PrimTFT its web
            // thickness and PrimTFW its top flange thickness. SecTF, SecTFW and SecBotTFW hold the
            // secondary beam's total height and its top and bottom flange thicknesses.
            double PrimTF = mainBeam.getProfType().getGeometricalData(eProfCommonData.eTotalHeight);
            double PrimTW = mainBeam.getProfType().getGeometricalData(eProfCommonData.eTopWidth);
            double PrimTFT = mainBeam.getProfType().getGeometricalData(eProfCommonData.eWebThick);
            double PrimTFW = mainBeam.getProfType().getGeometricalData(eProfCommonData.eTopThick);

            double CutBack = getDistBtwSecBeamAndMainFace();

            double SecTF = secBeam.getProfType().getGeometricalData(eProfCommonData.eTotalHeight);
            double SecTFW = secBeam.getProfType().getGeometricalData(eProfCommonData.eTopThick);
            double SecBotTFW = secBeam.getProfType().getGeometricalData(eProfCommonData.eBotThick);

            // Nominal cope sizes default to a length of 5 and a depth of 10 before the setting
            // adjustments.
            m_dfTopCopeLength = (double)Utils.getJointParameter(m_joint, "TopCopeLength", (double)5.0);
            m_dfTopCopeDepth = (double)Utils.getJointParameter(m_joint, "TopCopeDepth", (double)10.0);
            m_dfBottomCopeLength = (double)Utils.getJointParameter(m_joint, "BottomCopeLength", (double)5.0);
            m_dfBottomCopeDepth = (double)Utils.getJointParameter(m_joint, "BottomCopeDepth", (double)10.0);

            int TopCopeSetting4Length = (int)Utils.getJointParameter(m_joint, "TopCopeSetting4Length", (int)1);
            int TopCopeSetting4Depth = (int)Utils.getJointParameter(m_joint, "TopCopeSetting4Depth", (int)1);
            int BottomCopeSetting4Length = (int)Utils.getJointParameter(m_joint, "BottomCopeSetting4Length", (int)1);
            int BottomCopeSetting4Depth = (int)Utils.getJointParameter(m_joint, "BottomCopeSetting4Depth", (int)1);

            bool isBeamRotated;
            // Rotation is tested in both directions, and the depth adjustments require both
            // results to be true.
            Utils.isMainBeamRotated(mainBeam, secBeam, out isBeamRotated, true);
            bool isBeamRotated2;
            Utils.isMainBeamRotated(secBeam, mainBeam, out isBeamRotated2, true);
            double H; //mittendjupet

            // Length setting 1 adds (PrimTW − PrimTFT)/2 − CutBack, setting 2 subtracts PrimTFT/2
            // + CutBack, and other settings keep the raw length. Example: length 5, top width 200,
            // web 10 and gap 12 with setting 1 give 5 + 95 − 12 = 88.
            switch (TopCopeSetting4Length)
            {
                case 1: //1/2 av validitet
                    m_dfTopCopeLength += ((PrimTW - PrimTFT) * .5) - CutBack;
                    break;
                case 2: //Avser kopens längd retning längd
                    m_dfTopCopeLength -= PrimTFT * .5 + CutBack;
                    break;
            }
            switch (BottomCopeSetting4Length)
            {
                case 1: //1/2 av validitet
                    m_dfBottomCopeLength += ((PrimTW - PrimTFT) * .5) - CutBack;
                    break;
                case 2: //Avser kopens längd retning längd
                    m_dfBottomCopeLength -= PrimTFT * .5 + CutBack;
                    break;
            }

            // H stays 0, so it has no effect on the depths.
            H = 0.0;
            // Inside this block the inner test reduces to isBeamRotated2. Setting 0 subtracts half
            // the height difference, setting 1 also adds the main top flange thickness, setting 3
            // replaces the depth with both secondary flange thicknesses, and other settings keep
            // it. Example with setting 1: 10 − (500 − 400)/2 + 16 = −24, later clamped to 0.
            if (isBeamRotated)
            {
                if (!isBeamRotated || isBeamRotated2)
                {
                    switch (TopCopeSetting4Depth)
                    {
                        case 0:
                            m_dfTopCopeDepth += -((PrimTF - SecTF) * .5) - H;
                            break;
                        case 1:
                            m_dfTopCopeDepth += -((PrimTF - SecTF) * .5) + PrimTFW - H;
                            break;
                        case 3:
                            m_dfTopCopeDepth = SecTFW + SecBotTFW;
                            break;
                    }
                }
            }
            if (isBeamRotated)
            {
                if (!isBeamRotated || isBeamRotated2)
                {
                    switch (BottomCopeSetting4Depth)
                    {
                        case 0:
                            m_dfBottomCopeDepth += -((PrimTF - SecTF) * .5) - H;
                            break;
                        case 1:
                            m_dfBottomCopeDepth += -((PrimTF - SecTF) * .5) + PrimTFW - H;
                            break;
                        case 3:
                            m_dfBottomCopeDepth = SecTFW + SecBotTFW;
                            break;
                    }
                }
            }

            // Unless both rotation tests are true, a cope flag of 0 clears that cope.
            if (!isBeamRotated || (isBeamRotated && !isBeamRotated2))
            {
                if (TopCope == 0)
                {
                    m_dfTopCopeLength = 0.0;
                    m_dfTopCopeDepth = 0.0;
                }
                if (BottomCope == 0)
                {
                    m_dfBottomCopeLength = 0.0;
                    m_dfBottomCopeDepth = 0.0;
                }
            }

            //om man ska ta reda på SHort
            if (TopCope != 0 && TopCope != 1)
            {
                m_dfTopCopeLength = 0.0;
                m_dfTopCopeDepth = 0.0;
            }
            if (BottomCope != 0 && BottomCope != 1)
            {
                m_dfBottomCopeLength = 0.0;
                m_dfBottomCopeDepth = 0.0;
            }

            // Negative results from the adjustments are clamped to zero.
            if (m_dfTopCopeLength < 0)
                m_dfTopCopeLength = 0.0;
            if (m_dfTopCopeDepth < 0)
                m_dfTopCopeDepth = 0.0;
            if (m_dfBottomCopeLength < 0)
                m_dfBottomCopeLength = 0.0;
            if (m_dfBottomCopeDepth < 0)
                m_dfBottomCopeDepth = 0.0;
        }

        /// <summary>
        /// Compute the height height of the plate at the main beam face
        /// </summary>
        private void computePlateHeightAtMainFace4Presize()
        {
            //höjd på plattan i förhållande till yttan på balken...
            double PrimTF = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)0]).getProfType().getGeometricalData(eProfCommonData.eTotalHeight);
            // Here PrimTFT is the main beam's top flange thickness. The setback comes from the
            // CornerSize parameter, defaulting to a unit-dependent 20.0 or 25.4.
            double PrimTFT = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)0]).getProfType().getGeometricalData(eProfCommonData.eTopThick);
            double dSetback = (double)Utils.getJointParameter(m_joint, "CornerSize", (double)Utils.getUnitDependentValue(m_joint, 20.0, 25.4));

            double VertSetOutDist = (double)Utils.getJointParameter(m_joint, "VertSetOutDist", (double)Utils.getUnitDependentValue(m_joint, 30.0, 25.4));
            double Gr1VertStartDist = (double)Utils.getJointParameter(m_joint, "Gr1VertStartDist", (double)Utils.getUnitDependentValue(m_joint, 50.0, 50.8));

            int PlateType = (int)Utils.getJointParameter(m_joint, "PlateType", (int)0);
            int VertLayout = (int)Utils.getJointParameter(m_joint, "VertLayout", (int)0);

            // The incoming value is the sum of row distances from SetPresizeValues. PlateType 1
            // adds set-out terms to it, type 2 replaces it using the beam height, types 3 and 4
            // use the full height less both flange zones, and other types leave it unchanged.
            // Example for type 3: 500 − 2 × (16 + 20) = 428.
            switch (PlateType)
            {
                default:
                    break;
                case 1://ovanför
                    switch (VertLayout)
                    {
                        default:
                            break;
                        case 0:
                            m_dfPlateHeightAtMainFace += VertSetOutDist - (PrimTFT + dSetback);
                            break;
                        case 1:
                            m_dfPlateHeightAtMainFace += -Gr1VertStartDist + VertSetOutDist - (PrimTFT + dSetback);
                            break;
                        case 2:
                            // Centred layout: half the bolt group height plus half the main beam
                            // height, minus one flange zone.
                            m_dfPlateHeightAtMainFace = (m_dfPlateHeightAtMainFace / 2.0) + (PrimTF / 2.0) - (PrimTFT + dSetback);
                            break;
                    }
                    break;
                case 2://underför
                    switch (VertLayout)
                    {
                        default:
                            break;
                        case 0:
                            m_dfPlateHeightAtMainFace = -VertSetOutDist + PrimTF - (PrimTFT + dSetback);
                            break;
                        case 1:
                            m_dfPlateHeightAtMainFace = Gr1VertStartDist - VertSetOutDist + PrimTF - (PrimTFT + dSetback);
                            break;
                        case 2:
                            m_dfPlateHeightAtMainFace = (m_dfPlateHeightAtMainFace / 2.0) + (PrimTF / 2.0) - (PrimTFT + dSetback);
                            break;
                    }
                    break;
                case 3://jämnt
                    m_dfPlateHeightAtMainFace = PrimTF - 2.0 * (PrimTFT + dSetback);
                    break;
                case 4://kap
                    m_dfPlateHeightAtMainFace = PrimTF - 2.0 * (PrimTFT + dSetback);
                    break;
            }

        }
        /// <summary>
        /// 
        /// </summary>
        private void setSituationPresizeValues()
        {
            // Applies situation values to the bolt, plate and cut-back parameters through
            // Utils.useSituationParameter; SetPresizeValues reads BoltsDiameter again right after.
            Utils.useSituationParameter(m_joint, "BoltsStandard");
            Utils.useSituationParameter(m_joint, "BoltsMaterial");
            Utils.useSituationParameter(m_joint, "BoltsSet");
            Utils.useSituationParameter(m_joint, "BoltsDiameter");
            Utils.useSituationParameter(m_joint, "ChangeSide");
            Utils.useSituationParameter(m_joint, "PlateType");
            Utils.useSituationParameter(m_joint, "CreateStiffener");
            Utils.useSituationParameter(m_joint, "CutBack");
        }
        /// <summary>
        /// 
        /// </summary>
        /// <param name="Report"></param>
        /// <param name="BoltPattern"></param>
        /// <returns></returns>
        private eJointStatus checkAxialLoad(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus eJSRet = eJointStatus.eJointUnchecked;
            // dMainObjectFu receives the secondary beam web thickness and goes to the last
            // constructor argument; the same pattern object is passed for both parts.
            double dMainObjectFu = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1]).getProfType().getGeometricalData(eProfCommonData.eWebThick);
            string NormType = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));

            AxialLoadCheck ALCheck = new AxialLoadCheck(new UnitsManager(((IStressModuleJoint)m_joint).Units), Report, m_NAStandard, BoltPattern, BoltPattern, m_DesignSystem, m_dfPlateThickness, m_PlateMaterial, NormType, dMainObjectFu);

            // No prying check is made; the plate's own strength under axial load is checked.
            ALCheck.PryingCheck = false;
            ALCheck.ObjectStrengthOnAxialLoad = true;
            ALCheck.ObjectIsPlate = true;

            int nIdenticalConnObjs = 1;
            if ((int)Utils.getJointParameter(m_joint, "ChangeSide", (int)0) > 1)
                nIdenticalConnObjs = 2;

            ALCheck.NumberOfIdenticalConnObjs = nIdenticalConnObjs;

            // Checked against the projected P value.
            if (ALCheck.Check(m_dfP_proj[nTorsorsIndex]) == 0)
                eJSRet = eJointStatus.eJointChecked;
            else
                eJSRet = eJointStatus.eJointFailed;


            return eJSRet;
        }


        private void setInputBeamData(JointDesignReport Report)
        {
            //Hämta upp metod för sättningar och det benutzade materialet
            m_UnitFormattableString = new UnitFormattableString(new UnitsManager(((IStressModuleJoint)m_joint).Units));
            // The formatter is created before any use of GenericString. The standard chapter added
            // here is the first chapter of a new report, and setConnectionCappacity later writes
            // into it.
            if ((int)m_NAStandard == (int)NAStandard.LRFD)
                Report.AddChapter(Prompts.Instance["Standard_LRFD"]);
            else
                Report.AddChapter(Prompts.Instance["Standard_ASD"]);

            //Lägg till inputbalkarna...
            string BeamRef = "";
            string BeamName = "";
            // Each beam section shows the profile run name, the joint's ID for the beam and the
            // material run name, main beam first.
            BeamName = Utils.GetAstID(m_joint, (IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)0]);
            BeamRef = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)0]).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["MainBeam"], new object[] { BeamRef, BeamName, m_MainBeamMaterial.MaterialRunName }));
            BeamName = Utils.GetAstID(m_joint, (IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1]);
            BeamRef = ((IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1]).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["SecondaryBeam"], new object[] { BeamRef, BeamName, m_SecBeamMaterial.MaterialRunName }));
        }

        private void setConnectionCappacity(JointDesignReport Report)
        {
            // Adds the capacity title section to the first chapter; the paragraphs below go into
            // this section, which is then the last one.
            Report.Chapter[0].AddSection(Prompts.Instance["ConnectionCapacity_Title"]);

            string StrLRFD_Text;
            string StrASD_Text;

            // A maximum is listed only when it is positive and not within tolerance of zero,
            // together with the name of the chapter that produced it.
            if (Report.ConnectionCapacity.MaxP > 0 && !Utils.Equals(Report.ConnectionCapacity.MaxP, 0))
            {
                StrLRFD_Text = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxP"], new object[] { Report.ConnectionCapacity.MaxP, Report.ConnectionCapacity.ChapterNameForMaxP });
                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(StrLRFD_Text, ParagraphStatus.eNormal);
            }

            if (Report.ConnectionCapacity.MaxV > 0 && !Utils.Equals(Report.ConnectionCapacity.MaxV, 0))
            {
                StrASD_Text = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxV"], new object[] { Report.ConnectionCapacity.MaxV, Report.ConnectionCapacity.ChapterNameForMaxV });
                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(StrASD_Text, ParagraphStatus.eNormal);
            }
        }

        private double getDistBtwSecBeamAndMainFace()
        {
            // Starts from the CutBack parameter (default 10.0 or 12.7 by units) and adjusts it by
            // CutBackLayout and by whether the main beam counts as rotated. The result can be
            // negative; callers negate it for the horizontal bolt offset.
            double CutBack = 0;
            CutBack = (double)Utils.getJointParameter(m_joint, "CutBack", (double)Utils.getUnitDependentValue(m_joint, 10.0, 12.7));

            IBeam mainBeam = (IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)0];
            IBeam secBeam = (IBeam)((IStressModuleJoint)m_joint).InputObjects[(object)(int)1];
            double dHeight = mainBeam.getProfType().getGeometricalData(eProfCommonData.eTotalHeight);
            double dTopWidth = mainBeam.getProfType().getGeometricalData(eProfCommonData.eTopWidth);
            double dWidth = mainBeam.getProfType().getGeometricalData(eProfCommonData.eWebThick);

            int CutBackLayout = (int)Utils.getJointParameter(m_joint, "CutBackLayout", (int)1);
            bool RotatedXXX;
            Utils.isMainBeamRotated(mainBeam, secBeam, out RotatedXXX, true);
            // Layout 2 adds half the difference between top width and web thickness when rotated,
            // layout 1 keeps the cut back, and any other layout subtracts half the web thickness
            // when rotated or half the height otherwise. Examples with a cut back of 10: layout 2
            // with width 200 and web 10 gives 105; layout 0, unrotated, with height 300 gives
            // −140.
            switch (CutBackLayout)
            {
                case 2://längst ut
                    if (RotatedXXX)
                        CutBack += (dTopWidth - dWidth) / 2.0;
                    break;
                case 1://centrerad
                    break;
                default://längst in

                    if (RotatedXXX)
                        CutBack -= dWidth / 2.0;
                    else
                        CutBack -= dHeight / 2.0;
                    break;
            }
            return CutBack;
        }
        #endregion

    }
}
