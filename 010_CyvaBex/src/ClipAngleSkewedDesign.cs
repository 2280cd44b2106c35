/*
 * Designs and checks a clip angle connection between two beams that may meet at a skew, and
 * exposes it to the host as a COM joint module. The host calls CheckJoint to verify the current
 * layout, or PresizeJoint to try gauge values, bolt diameters and weld sizes and write the chosen
 * ones back as joint parameters. Both paths first call setDefaultValues, which loads the standard,
 * materials, angle sizes, bolt data and per-load-case forces into shared fields. They then build
 * one bolt pattern per leg from joint parameters, run the strength checks that WeldedAt selects
 * for each load case into one JointDesignReport, and write a short text report plus an RTF or HTML
 * detailed report. Dialog pages are created when the host asks for them and kept in fields until
 * the matching Free method disposes them.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;
using System.Runtime.CompilerServices;
using System.IO;
using AstDocReport;

namespace CyvaBex
{
    /// <summary>
    ///  FUNCTIONAL DESCRIPTION: Class used only for module joint behaviour
    ///  declaration; it contains just general available resources implementation
    ///  from interfaces which are common for all joints
    /// </summary>
    [ComVisible(true),
    Guid("C620A08B-3B3C-451e-B4E9-2D04B256A9DE")]
    public class  ClipAngleSkewedDesign: INodeStressAppModule,
                                             INodeStressAppAutoConnection,
                                             INodeStressAppModuleExtension
    { //begin ClipAngleSkewed

        // =============================================================================
        #region ModuleDataMembers
        // =============================================================================
        #region Declarations

        [DllImport("kernel32.dll")]
        private static extern IntPtr LoadLibraryEx(string lpFileName, IntPtr hFile, uint dwFlags);
        /// <summary>
        /// Releases the module handle that AddJointPicture gets from LoadLibraryEx, once the bitmap
        /// has been read from it and saved.
        /// </summary>
        [DllImport("kernel32.dll")]
        private static extern bool FreeLibrary(IntPtr hModule);
        /// <summary>
        /// Win32 flag for LoadLibraryEx that maps the DLL as a data file, so its bitmap resources
        /// can be read without running any of its code.
        /// </summary>
        private const int LOAD_LIBRARY_AS_DATAFILE = 0x00000002;
        /// <summary>
        /// Host joint that supplies the two input beams (index 0 is handled as the main beam, index
        /// 1 as the secondary), the joint parameters, the units and the output file base name.
        /// Nearly every method dereferences it without a null test, so the host must set it before
        /// any design or page call.
        /// </summary>
        private StressModuleJoint m_joint;
        /// <summary>
        /// Report string formatter. It stays null until setInputBeamData builds it from the joint
        /// units, so GenericString must not be used before that call.
        /// </summary>
        private UnitFormattableString m_UnitFormattableString;
        /// <summary>
        /// The settings and torsors pages live from GetUserSettingsPages or GetUserPages until
        /// FreeUserPages disposes them. The simple torsors page below is freed separately, by
        /// FreeUserTorsorsPage.
        /// </summary>
        private NAStandardDlg m_pSettingsPage;
        private TorsorsDlg m_pTorsorsPage;
        private SimpleTorsorsDlg m_SimpleTorsorsPage;
        /// <summary>
        /// Only stored and returned here; the constructor starts it at 0.
        /// </summary>
        public int RecalculateSimpleMaxTorsor
        {
            get { return m_nRecalculateSimpleMaxTorsor; }
            set { m_nRecalculateSimpleMaxTorsor = value; }
        }
        private int m_nRecalculateSimpleMaxTorsor;
        /// <summary>
        /// LRFD when the stored standard setting is 0, ASD otherwise. It selects the minimum weld
        /// formula in presizeWeld and the standard chapter in setInputBeamData, and it is passed to
        /// every strength check.
        /// </summary>
        private NAStandard m_NAStandard;
        /// <summary>
        /// Passed to every check and bolt pattern. setDefaultValues first sets Metric and then lets
        /// Utils.getDesignSystem replace it from the joint.
        /// </summary>
        private DesignSystem m_DesignSystem;
        /// <summary>
        /// N when the joint's BoltThreadCondition data is 0, X for any other value; handed to every
        /// bolt check.
        /// </summary>
        private eBoltThreadCondition m_BoltThreadCondition;
        /// <summary>
        /// Picks the .rtf or .html detailed report and the picture format (.jpg for RTF, .bmp
        /// otherwise). Both GetLastReportFilename and setDefaultValues refresh it from the
        /// ReportFormat data, so the file name given to the host and the file written agree.
        /// </summary>
        private eDetailedReportFormat m_DetailedReportFormat;
        /// <summary>
        /// Read from configuration, then overridden by joint data. It is passed as UseElasticMethod
        /// only to checks of bolts on the secondary beam.
        /// </summary>
        private int m_nBoltCheckMethod;
        /// <summary>
        /// Efforts filled by Utils.getBeamUniformLoadEffort. With automatic values, one of these
        /// three becomes the single design shear.
        /// </summary>
        private double m_dfTRPlastic;
        private double m_dfTRElastic;
        private double m_dfVR;
        /// <summary>
        /// Weld electrode strength from Utils.getFEXXValue. It is used by every weld check and by
        /// the minimum weld size estimate in presizeWeld.
        /// </summary>
        private double m_dfFEXX;
        /// <summary>
        /// Added to the bolt diameter to size every round hole and the narrow side of each slot.
        /// </summary>
        private double m_dfHoleTolerance;
        /// <summary>
        /// Current bolt diameter read by both bolt pattern builders. presizeBolts and
        /// SetPresizeValues change it, so a pattern built earlier must be rebuilt after it moves.
        /// </summary>
        private double m_dfBoltDiameter;

        /// <summary>
        /// The load case arrays share one index: m_sCaseName[i] names case i, m_dfV and m_dfP hold
        /// its shear and axial force, and the _proj arrays hold those forces projected at the main
        /// beam by Utils.getCombinedForcesDataAtMain. Loops run over m_sCaseName.Length, so the
        /// other arrays must be at least that long.
        /// </summary>
        private string[] m_sCaseName;
        private double[] m_dfV;
        private double[] m_dfP;
        private double[] m_dfP_proj;
        private double[] m_dfV_proj;

        /// <summary>
        /// The two beam materials come from the input objects. The angle material comes from a
        /// created FoldedCleat part when checking, or from the C200_Material default when
        /// presizing.
        /// </summary>
        private Material m_MainBeamMaterial;
        private Material m_SecBeamMaterial;
        private Material m_AngleMaterial;
        /// <summary>
        /// 0 makes m_dfVR the automatic design shear; any other value selects one of the uniform
        /// load efforts instead.
        /// </summary>
        private int m_nDefaultUniformLoad;
        /// <summary>
        /// BoltsStagger value. The one-less options drop one bolt from the first vertical group on
        /// the main or the secondary leg, and the gauge options add half a vertical spacing per
        /// group to the computed angle length.
        /// </summary>
        private int m_nBoltStagger;

        /// <summary>
        /// Web depth left after copes, passed to the beam check. computeCopeData measures it from
        /// the modelled bodies, while computeCopeData4Presize and SetPresizeValues take profile
        /// height minus both cope depths.
        /// </summary>
        private double m_dfSecBeamMinHeight;
        /// <summary>
        /// Cope sizes are shared by the beam check, the coped web check and the secondary bolt row
        /// offset. checkCopedBeamWebStrength can zero them, and that change persists into later
        /// load cases.
        /// </summary>
        private double m_dfTopCopeLength;
        private double m_dfTopCopeDepth;
        private double m_dfBottomCopeLength;
        private double m_dfBottomCopeDepth;
        /// <summary>
        /// Leg lengths and thickness come from getAngleData. The leg lengths bound the far edge
        /// distance ehR of each bolt pattern and enter the weld lengths.
        /// </summary>
        private double m_dfLegLengthOnMain;
        private double m_dfLegLengthOnSec;
        /// <summary>
        /// Angle length along the beam depth. computeAngleLength sets it before any angle or weld
        /// check reads it.
        /// </summary>
        private double m_dfAngleLength;
        private double m_dfAngleThickness;
        /// <summary>
        /// Gap between the secondary beam end and the main beam. It shifts the secondary bolts
        /// horizontally, shortens the secondary weld and enters the cope length settings.
        /// </summary>
        private double m_dfCutBack;

        #endregion Declarations

        /// <summary>
        /// Constructor
        /// </summary>
        public ClipAngleSkewedDesign()
        {

            // Defaults let the host query the module before a design call. setDefaultValues and
            // the cope routines replace these from joint parameters and configuration at the start
            // of each design.
            m_DetailedReportFormat = eDetailedReportFormat.RTF;
            m_nRecalculateSimpleMaxTorsor = 0;
            m_dfLegLengthOnMain = 75;
            m_dfLegLengthOnSec = 75;
            m_dfAngleThickness = 10;
            m_dfAngleLength = 50;
            m_dfTopCopeLength = 0;
            m_dfTopCopeDepth = 0;
            m_dfBottomCopeLength = 0;
            m_dfBottomCopeDepth = 0;
            // One-element arrays keep the load-case loops valid with a single case until real
            // forces are read.
            m_dfV = new double[1];
            m_dfP = new double[1];
            m_dfP_proj = new double[1];
            m_dfV_proj = new double[1];
            m_sCaseName = new string[1];

            m_dfCutBack = 10;
            m_nBoltCheckMethod = 0;
        }

        // -------------------------------------------------------------------------
        /// <summary>
        /// Destructor
        /// </summary>
        ~ClipAngleSkewedDesign()
        {
        }

        // -------------------------------------------------------------------------
        /// <summary>
        /// Joint property
        /// </summary>
        public StressModuleJoint Joint
        {
            // Set by the host before any design or page call, since the methods below dereference
            // m_joint without checks.
            get { return m_joint; }
            set { m_joint = value; }
        }

        #endregion

        // =============================================================================
        #region ModuleAdditionalProperty

        /// <summary>
        /// Getting information about module implemented
        /// </summary>
        public string ModuleName
        {
            // Fixed module name reported to the host.
            get { return "NA Design"; }
        }

        /// <summary>
        /// Setting used standard
        /// </summary>
        public string Standard { get { return "Standard"; } set { } }

        #endregion

        // =============================================================================
        #region INodeStressAppModule Members

        // ----------------------------------------------------------------------
        /// <summary>
        /// Check if the design engine is available.
        /// </summary>
        public bool DesignEngineAvailable()
        {
            // The engine is reported as always available; no precondition is tested.
            return true;
        }

        // ----------------------------------------------------------------------
        /// <summary>
        /// Export joint to productive model
        /// </summary>
        public eJointStatus ExportJoint()
        {
            // Export does nothing and reports pass; GetProcessingModes also declares export
            // unavailable.
            return eJointStatus.ejsPass;
        }

        // ----------------------------------------------------------------------
        /// <summary>
        /// Free UserPages
        /// </summary>
        ///
        public void FreeUserPages()
        {
            // Each page is disposed and its field cleared, so a second call, or a call before the
            // pages exist, does nothing.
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
        /// Counterpart of GetUserTorsorsPage. FreeUserPages does not release this page, so the host
        /// must call both.
        /// </summary>
        public void FreeUserTorsorsPage()
        {
            if (m_SimpleTorsorsPage != null)
            {
                m_SimpleTorsorsPage.Dispose();
                m_SimpleTorsorsPage = null;
            }
        }

        // ----------------------------------------------------------------------
        /// <summary>
        /// Get feature name for Auto and Design
        /// </summary>
        public bool GetFeatureName(ref string FeatureName)
        {
            // Fixed feature name used for both auto connection and design.
            FeatureName = "JOINT_DESIGN_NA";
            return true;
        }

        // ----------------------------------------------------------------------
        public void InvalidFeature(int reserved)
        {
        }

        // ----------------------------------------------------------------------
        /// <summary>
        /// Import joint returns macro file name.
        /// </summary>
        public string GetExportName()
        {
            // No macro file name is supplied; import and export are declared unavailable in
            // GetProcessingModes.
            return "";
        }

        // ----------------------------------------------------------------------
        /// <summary>
        /// Import joint returns macro file name.
        /// </summary>
        public string GetImportName()
        {
            return "";
        }

        // ----------------------------------------------------------------------
        /// <summary>
        /// Get last generated report filename.
        /// </summary>
        public string GetLastReportFilename(bool bQuickReportFilename)
        {
            // The quick report name matches the .txt file that CheckJoint and doJointPresize write
            // through GenerateShortReport.
            if (bQuickReportFilename)
            {
                // quick report
                return m_joint.GetModuleOutputFileName(this) + ".txt";
            }

            // Reads the same ReportFormat data as setDefaultValues: 0 gives RTF and any other
            // value HTML. The field is updated as well, so a later report and picture use the
            // format whose name is returned here.
            int nDetailedReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
            if (nDetailedReportFormat == 0)
            {
                // detailed RTF report
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
                return m_joint.GetModuleOutputFileName(this) + ".rtf";
            }
            else
            {
                // detailed HTML report
                m_DetailedReportFormat = eDetailedReportFormat.HTML;
                return m_joint.GetModuleOutputFileName(this) + ".html";
            }
        }

        // ----------------------------------------------------------------------
        /// <summary>
        /// Get the processing modes the module supports
        /// </summary>
        public void GetProcessingModes(out bool bCheckAvailable, out bool bPresizeAvailable,
            out bool bImportAvailable, out bool bExportAvailable, out bool bUseLoadCasesAvailable)
        {
            bCheckAvailable = true;
            bPresizeAvailable = true;
            bImportAvailable = false;
            bExportAvailable = false;
            // Load cases are offered only when AutomaticValues is 0. setDefaultValues reads
            // loading cases for any value other than 1, and its default of 1 gives one computed
            // uniform-load case.
            bUseLoadCasesAvailable = (int)Joint.GetJointNSAModuleSpecificData(this, "AutomaticValues") == 0;
        }
        public void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData)
        {
            // Constructing torsors page
            m_pTorsorsPage = new TorsorsDlg(false);
            // The dialog is bound to this module through setJoint, wrapped in a host rule page,
            // and its window handle is narrowed to int for the page. It is kept in m_pTorsorsPage
            // until FreeUserPages disposes it.
            m_pTorsorsPage.setJoint(this);
            RulePage pPage = m_joint.CreateRulePage();
            pPage.title = 88136;
            pPage.hWnd = m_pTorsorsPage.Handle.ToInt32();
            pagesRet.Add(pPage);
        }

        // ----------------------------------------------------------------------
        /// <summary>
        /// This function gets module's pages settings
        /// </summary>
        public void GetUserSettingsPages(RulePageArray pagesSettingsRet, PropertySheetData pPropSheetData)
        {
            // Set the sheet prompt
            pPropSheetData.SheetPrompt = 88140;

            // Constructing settings page
            m_pSettingsPage = new NAStandardDlg(false);
            // Same pattern as the torsors page: the dialog is bound to this module, its handle is
            // placed in a new rule page, and it is kept in m_pSettingsPage until FreeUserPages.
            m_pSettingsPage.setJoint(this);
            RulePage pPage = m_joint.CreateRulePage();
            pPage.title = 88140;
            pPage.hWnd = m_pSettingsPage.Handle.ToInt32();
            pagesSettingsRet.Add(pPage);
        }

        // ----------------------------------------------------------------------
        public void GetUserTorsorsPage(RulePage pageRet)
        {
            // The host supplies the page object, and only its window handle is filled here. The
            // dialog is kept until FreeUserTorsorsPage.
            m_SimpleTorsorsPage = new SimpleTorsorsDlg(false);
            m_SimpleTorsorsPage.setJoint(this);
            pageRet.hWnd = m_SimpleTorsorsPage.Handle.ToInt32();
        }

        // ----------------------------------------------------------------------
        /// <summary>
        /// This function imports the joint. The module can take the joint from the
        /// productive model or from its own joint database. It can utilize the interface
        /// IStressModuleJoint which includes the connected objects.
        /// </summary>
        public eJointStatus ImportJoint()
        {
            // Import does nothing. The design reads the beams and parameters straight from m_joint
            // when it runs.
            return eJointStatus.ejsPass;
        }

        // ----------------------------------------------------------------------
        /// <summary>
        /// Check the joint. The module can check the given resources or the values it has
        /// imported from the productive model. (see iStressModuleJoint).
        /// </summary>
        public eJointStatus CheckJoint()
        {
            // When the joint does not have exactly two input objects, nothing is designed and
            // ejsPass is returned. Otherwise the status becomes ejsOK, and a failed check below
            // turns it into ejsFailed without stopping the remaining checks, so the report lists
            // each result.
            eJointStatus nJointStatus = eJointStatus.ejsPass;
            // verify if there are 2 objects connected
            if (m_joint.InputObjects.Count != 2)
                return eJointStatus.ejsPass;

            nJointStatus = eJointStatus.ejsOK;
            bool bShowLoadCaseName;
            // Must come first. It fills the load arrays, materials, standard, design system, bolt
            // diameter, stagger and cut back that every later step reads. The out flag hides
            // per-case headings for a single automatic case or a single SimpleMax case.
            setDefaultValues(true, out bShowLoadCaseName);

            // setInputBeamData adds the standard chapter first; it becomes Chapter[0], where
            // setConnectionCappacity later writes the capacity summary.
            JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));

            // reports beam data
            Report.Name = Prompts.Instance["ClipAngleSkewed_ReportTitle"];
            setInputBeamData(Report);

            // A missing bitmap or a failed save only loses the picture. The exception is swallowed
            // so the design still runs.
            try
            {
                AddJointPicture(Report);
            }
            catch (Exception) { }
            Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
            checkSecondaryBeamProfile(Report);

            // Cope sizes are first measured from the modelled secondary beam bodies. If that
            // geometric route throws, they are derived from the cope parameters instead, as in
            // presize.
            try
            {
                computeCopeData();
            }
            catch (Exception)
            {
                computeCopeData4Presize();
            }

            // The angle length must be set before the angle and weld checks in the loop read it.
            computeAngleLength();
            // check bolts, welds and angles
            int nWelded = (int)Utils.getJointParameter(m_joint, "WeldedAt", 0);
            RectangularBoltPattern BoltPatternOnMain;
            // Both patterns are built once from the current joint parameters and bolt diameter and
            // reused for every load case. A pattern for a welded leg has its bolt counts set to
            // zero.
            getBoltPatternOnMainBeam(out BoltPatternOnMain);
            RectangularBoltPattern BoltPatternOnSec;
            getBoltPatternOnSecBeam(out BoltPatternOnSec);
            // i indexes m_sCaseName and the parallel force arrays filled by setDefaultValues; each
            // case adds its own chapters to the same report.
            for (int i = 0; i < m_sCaseName.Length; i++)
            {
                if (bShowLoadCaseName)
                    Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[i]));

                if (nWelded == 0 || nWelded == 2)
                {
                    if (checkBoltsOnMain(Report, BoltPatternOnMain, i) == eJointStatus.ejsFailed)
                        nJointStatus = eJointStatus.ejsFailed;
                }

                if (nWelded == 0 || nWelded == 1)
                {
                    if (checkBoltsOnSec(Report, BoltPatternOnSec, i) == eJointStatus.ejsFailed)
                        nJointStatus = eJointStatus.ejsFailed;
                }

                if (checkAngleOnMain(Report, BoltPatternOnMain, i) == eJointStatus.ejsFailed)
                    nJointStatus = eJointStatus.ejsFailed;

                if (checkAngleOnSec(Report, BoltPatternOnSec, i) == eJointStatus.ejsFailed)
                    nJointStatus = eJointStatus.ejsFailed;

                if (checkBeam(Report, BoltPatternOnSec, i) == eJointStatus.ejsFailed)
                    nJointStatus = eJointStatus.ejsFailed;

                if (checkCopedBeamWebStrength(Report, i) == eJointStatus.ejsFailed)
                    nJointStatus = eJointStatus.ejsFailed;

                if (nWelded == 1 || nWelded == 3)
                {
                    if (checkWeldOnMain(Report, i) == eJointStatus.ejsFailed)
                        nJointStatus = eJointStatus.ejsFailed;
                }

                if (nWelded == 2 || nWelded == 3)
                {
                    if (checkWeldOnSec(Report, i) == eJointStatus.ejsFailed)
                        nJointStatus = eJointStatus.ejsFailed;
                }

                // Prying is not checked when the main leg is welded (WeldedAt 1 or 3), and the
                // angle's own axial strength is skipped when the secondary leg is welded (WeldedAt
                // 2 or 3).
                bool bPryingChck = true;
                bool bAngleStrengthOnAxialLoad = true;
                if (nWelded == 1 || nWelded == 3)
                {
                    bPryingChck = false;
                }
                if (nWelded == 2 || nWelded == 3)
                {
                    bAngleStrengthOnAxialLoad = false;
                }

                // Axial checks run only for a positive projected axial force. Utils.Equals also
                // excludes values it treats as zero, so a tiny positive force counts as none.
                if (m_dfP_proj[i] > 0 && !Utils.Equals(m_dfP_proj[i], 0))
                {
                    if (checkAxialLoad(Report, BoltPatternOnMain, BoltPatternOnSec, bPryingChck, bAngleStrengthOnAxialLoad, i) == eJointStatus.ejsFailed)
                        nJointStatus = eJointStatus.ejsFailed;
                }
            }

            // Capacity values gathered by the checks are stored on the joint, then summarized
            // under Chapter[0] before the report files are written.
            Utils.SetParametersConnectionCapacity(m_joint, this, Report);
            setConnectionCappacity(Report);
            Report.SetSupportMathMl(true);
            Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");
            // The detailed format follows m_DetailedReportFormat, which setDefaultValues set from
            // ReportFormat at the start of this call.
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
            {
                Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
            }
            else
            {
                Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");
            }
            return nJointStatus;
        }

        // -------------------------------------------------------------------------
        /// <summary>
        /// This function presizes the resources used for the joint. The module can
        /// read in the joint table the set of resources that should be considered
        /// for looking the workable ones. (see iStressModuleJoint)
        /// </summary>
        public eJointStatus PresizeJoint()
        {
            // As in CheckJoint, a joint without exactly two input objects returns ejsPass and
            // nothing is changed.
            eJointStatus nJointStatus = eJointStatus.ejsOK;
            // verify if there are 2 objects connected
            if (m_joint.InputObjects.Count != 2)
                return eJointStatus.ejsPass;

            bool bColumnBeamSitation = false;
            DSCGEOMCOMLib.Vector3d zAxis = new DSCGEOMCOMLib.Vector3dClass();
            zAxis.Create(0, 0, 1);
            // The main beam counts as a column when its X axis is parallel to global Z within a
            // tolerance of 0.1. This chooses the starting gauge type and turns on the
            // available-width test in verifySituation4Presize.
            bColumnBeamSitation = zAxis.IsParallelTo((DSCGEOMCOMLib.Vector3d)((IBeam)m_joint.InputObjects[0]).PhysicalCSMid.XAxis, 1e-1);
            int gaugeType = Utils.GetGaugeType4ClipAngles(bColumnBeamSitation);
            bool bFound = true;

            // Gauge types are tried in increasing order, from the starting one up to 2. Each try
            // writes its gauge values to the joint before testing, so when none fits, the last
            // written set stays. For example, starting at 0, a failing type 0 and a fitting type 1
            // stop the loop with the values of type 1 written.
            do
            {
                setGaugeValues(gaugeType, bColumnBeamSitation);
                bFound = verifySituation4Presize(bColumnBeamSitation);
                gaugeType++;
            } while (!bFound && gaugeType <= 2);

            // Presize runs even when no gauge type fits; the checks then report the failure.
            nJointStatus = doJointPresize();
            return nJointStatus;
        }

        /// <summary>
        /// Follows the same sequence as CheckJoint, except that bolts and welds are sized instead
        /// of only checked, cope sizes come from parameters only, and the angle material is the
        /// default one. The bolt patterns are passed by ref, so the angle, beam and axial checks
        /// use the pattern presizeBolts returns.
        /// </summary>
        eJointStatus doJointPresize()
        {
            int nJointStatus = (int)eJointStatus.ejsOK;
            bool bShowLoadCaseName;
            // false selects the default angle material rather than the material of the created
            // parts.
            setDefaultValues(false, out bShowLoadCaseName);
            RectangularBoltPattern BoltPatternOnMain;
            RectangularBoltPattern BoltPatternOnSec;
            // Writes presize bolt diameter and vertical layout to the joint, derives cope sizes
            // and builds both patterns. It must follow setDefaultValues because it uses the cut
            // back, hole tolerance, stagger and bolt diameter loaded there.
            SetPresizeValues(out BoltPatternOnMain, out BoltPatternOnSec);
            computeAngleLength();
            JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));

            // reports beam data
            Report.Name = Prompts.Instance["ClipAngleSkewed_ReportTitle"];
            setInputBeamData(Report);

            try
            {
                AddJointPicture(Report);
            }
            catch (Exception) { }
            Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
            checkSecondaryBeamProfile(Report);

            // presize bolts, welds and angles
            int nWelded = (int)Utils.getJointParameter(m_joint, "WeldedAt", 0);
            for (int i = 0; i < m_sCaseName.Length; i++)
            {
                if (bShowLoadCaseName)
                    Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[i]));

                if (nWelded == 0 || nWelded == 2)
                {
                    // Main bolts are sized before secondary bolts. Both calls move the shared
                    // BoltsDiameter parameter and m_dfBoltDiameter, so the secondary pass, and
                    // each later load case, starts from the diameter left by the previous one.
                    if (presizeBolts(Report, ref BoltPatternOnMain, true, i) == eJointStatus.ejsFailed)
                        nJointStatus = (int)eJointStatus.ejsFailed;
                }

                if (nWelded == 0 || nWelded == 1)
                {
                    if (presizeBolts(Report, ref BoltPatternOnSec, false, i) == eJointStatus.ejsFailed)
                        nJointStatus = (int)eJointStatus.ejsFailed;
                }

                if (checkAngleOnMain(Report, BoltPatternOnMain, i) == eJointStatus.ejsFailed)
                    nJointStatus = (int)eJointStatus.ejsFailed;

                if (checkAngleOnSec(Report, BoltPatternOnSec, i) == eJointStatus.ejsFailed)
                    nJointStatus = (int)eJointStatus.ejsFailed;

                if (checkBeam(Report, BoltPatternOnSec, i) == eJointStatus.ejsFailed)
                    nJointStatus = (int)eJointStatus.ejsFailed;

                if (checkCopedBeamWebStrength(Report, i) == eJointStatus.ejsFailed)
                    nJointStatus = (int)eJointStatus.ejsFailed;

                if (nWelded == 1 || nWelded == 3)
                {
                    // presizeWeld writes the chosen size to WeldSizeMain or WeldSizeSec.
                    if (presizeWeld(Report, true, i) == eJointStatus.ejsFailed)
                        nJointStatus = (int)eJointStatus.ejsFailed;
                }

                if (nWelded == 2 || nWelded == 3)
                {
                    if (presizeWeld(Report, false, i) == eJointStatus.ejsFailed)
                        nJointStatus = (int)eJointStatus.ejsFailed;
                }
                bool bPryingChck = true;
                bool bAngleStrengthOnAxialLoad = true;
                if (nWelded == 1 || nWelded == 3)
                {
                    bPryingChck = false;
                }
                if (nWelded == 2 || nWelded == 3)
                {
                    bAngleStrengthOnAxialLoad = false;
                }

                if (m_dfP_proj[i] > 0 && !Utils.Equals(m_dfP_proj[i], 0))
                {
                    if (checkAxialLoad(Report, BoltPatternOnMain, BoltPatternOnSec, bPryingChck, bAngleStrengthOnAxialLoad, i) == eJointStatus.ejsFailed)
                        nJointStatus = (int)eJointStatus.ejsFailed;
                }
            }
            Utils.SetParametersConnectionCapacity(m_joint, this, Report);
            setConnectionCappacity(Report);
            Report.SetSupportMathMl(true);
            Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");

            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
            {
                Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
            }
            else
            {
                Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");
            }
            // The status is kept as an int and cast back; only ejsOK or ejsFailed reach this
            // point.
            return (eJointStatus)nJointStatus;
        }

        // ----------------------------------------------------------------------
        /// <summary>
        /// Show User Interface for Situation Pages.
        /// </summary>
        /// <param name="bReadOnly"></param>
        public void ShowAutoConnectionSituationPages(bool bReadOnly)
        {
            // Shown modally; the dialog gets this module and the read-only flag.
            ClipAngleSkewedParametersDlg frm = new ClipAngleSkewedParametersDlg();
            frm.setJoint(this, bReadOnly);
            frm.ShowDialog();
        }

        // ----------------------------------------------------------------------
        /// <summary>
        /// Returns the names of the joint parameters used by the module.
        /// </summary>
        public void GetUsedParameters(ref System.Array pUsedParams)
        {
            // Parameter names returned to the host as the ones this module uses.
            string[] usedParams = new string[]
            {
                "AlignToSlope",
                "AngleLength",
                "AngleThickness",
                "BoltsDiameter",
                "BoltsStagger",
                "BottomCope",
                "BottomCopeDepth",
                "BottomCopeLength",
                "BottomCopeSetting4Depth",
                "BottomCopeSetting4Length",
                "CopeAlignment",
                "CutBack",
                "HorizSetOutMain",
                "HorizSetOutSec",
                "MainHorizBackMark",
                "MainHorizSpacing",
                "MainLegLength",
                "MainSlotDirection",
                "MainSlotLength",
                "MainSlotOffset",
                "MainSlottedParts",
                "NoAngles",
                "NoBoltsMainHoriz",
                "NoBoltsSecHoriz",
                "SecClearance",
                "SecHorizBackMark",
                "SecHorizSpacing",
                "SecLegLength",
                "SecSlotDirection",
                "SecSlotLength",
                "SecSlotOffset",
                "SecSlottedParts",
                "TopCope",
                "TopCopeDepth",
                "TopCopeLength",
                "TopCopeSetting4Depth",
                "TopCopeSetting4Length",
                "VertDistToFirstGr",
                "VertEdgeDist",
                "VertEndDist",
                "VertNoBoltsGr1",
                "VertNoBoltsGr2",
                "VertSetOut",
                "VertSetOutDist",
                "VertSpacingGr1",
                "VertSpacingGr2",
                "WeldedAt",
                "WeldSizeMain",
                "WeldSizeSec"
            };
            pUsedParams = usedParams;
        }
        #endregion

        // =============================================================================
        #region Additional methods

        private UnitFormattableString GenericString
        {
            // Null until setInputBeamData runs.
            get { return m_UnitFormattableString; }
        }

        /// <summary>
        /// Get the angles formed by axes in horizontal plan
        /// </summary>
        /// <param name="dAngleLeft"></param>
        /// <param name="dAngleRight"></param>
        /// <returns></returns>
        private double getAngles(out double dAngleLeft, out double dAngleRight)
        {
            // Returns the skew between the two beam axes: the main-to-secondary angle is the left
            // side and its supplement the right. Axes at 1.2 rad give left 1.2, right 1.94 and a
            // result of 1.2. With only a right angle (NoAngles eRight) the result is 1.94 and the
            // left side is zeroed; with both angles the smaller side is returned.
            double dAngle = 0;
            dAngleLeft = 0;
            dAngleRight = 0;
            IBeam mainBeam = (IBeam)m_joint.InputObjects[0];
            IBeam secBeam = (IBeam)m_joint.InputObjects[1];
            IVector3d zAxis = secBeam.PhysicalCSMid.YAxis;
            IVector3d mainBeamXAxis = mainBeam.PhysicalCSMid.XAxis;
            IVector3d secBeamXAxis = secBeam.PhysicalCSMid.XAxis;
            dAngleLeft = mainBeamXAxis.GetAngle(secBeamXAxis);
            dAngleRight = System.Math.PI - dAngleLeft;
            dAngle = System.Math.Min(dAngleLeft, dAngleRight);
            int nNoAngles = (int)Utils.getJointParameter(m_joint, "NoAngles", 0);
            if (nNoAngles == (int)eNoAngles.eLeft)
            {
                dAngleRight = 0;
                dAngle = dAngleLeft;
            }
            else if (nNoAngles == (int)eNoAngles.eRight)
            {
                dAngleLeft = 0;
                dAngle = dAngleRight;
            }
            return dAngle;
        }
        void setSituationPresizeValues()
        {
            // Passes bolt, angle and layout parameter names to Utils.useSituationParameter.
            // SetPresizeValues rereads BoltsDiameter right after this call, so the patterns use
            // whatever value this leaves.
            Utils.useSituationParameter(m_joint, "BoltsStandard");
            Utils.useSituationParameter(m_joint, "BoltsMaterial");
            Utils.useSituationParameter(m_joint, "BoltsSet");
            Utils.useSituationParameter(m_joint, "BoltsDiameter");
            Utils.useSituationParameter(m_joint, "NoAngles");
            Utils.useSituationParameter(m_joint, "WeldedAt");
            Utils.useSituationParameter(m_joint, "BoltsStagger");
            Utils.useSituationParameter(m_joint, "CutBack");
        }
        void SetPresizeValues(out RectangularBoltPattern BoltPatternOnMain, out RectangularBoltPattern BoltPatternOnSec)
        {
            // get a situation with specified bolts standard, material and set
            // if a matched situation couldn't be found will use the standard defaults
            double dfDiameter = 0;
            // Uncoped profile height, kept for the minimum web height computed at the end.
            double dfSecBeamHeight = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.epcdHeight);
            double dfBeamHeight;
            {
                int nVertNoBoltsGr1 = 0;
                double dfVertSetOutDist;

                // Presize defaults are looked up by the secondary beam's mapped nominal depth.
                // When the lookup finds nothing, the current parameters stay.
                dfBeamHeight = Utils.getMappedNominalDepth((IBeam)m_joint.InputObjects[1], m_DesignSystem);
                if (DbUtils.getGeneralPresizeValues(dfBeamHeight, out dfDiameter, out nVertNoBoltsGr1, out dfVertSetOutDist))
                {
                    m_joint.SetJointParam(dfDiameter, "BoltsDiameter");
                    m_dfBoltDiameter = dfDiameter;
                    int nVertNoBoltsGr2 = (int)Utils.getJointParameter(m_joint, "VertNoBoltsGr2", 0);
                    // The looked-up count covers both vertical groups, so the second group's
                    // current count is subtracted for the first. For example, 5 looked up with
                    // VertNoBoltsGr2 at 2 gives 3 in group 1.
                    m_joint.SetJointParam(nVertNoBoltsGr1 - nVertNoBoltsGr2, "VertNoBoltsGr1");
                    m_joint.SetJointParam(1, "VertSetOut");
                    m_joint.SetJointParam(dfVertSetOutDist, "VertSetOutDist");
                }
            }

            setSituationPresizeValues();
            m_dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", m_dfBoltDiameter);
            computeCopeData4Presize();
            // For example, a height of 400 with a 30 top cope and no bottom cope leaves 370.
            m_dfSecBeamMinHeight = dfSecBeamHeight - m_dfTopCopeDepth - m_dfBottomCopeDepth;
            getBoltPatternOnMainBeam(out BoltPatternOnMain);
            getBoltPatternOnSecBeam(out BoltPatternOnSec);
        }
        eJointStatus presizeBolts(JointDesignReport Report, ref RectangularBoltPattern BoltPattern, bool bBoltsOnMain, int nTorsorsIndex)
        {
            // Starts as failed so the sizing loop runs at least once.
            eJointStatus nJointStatus = eJointStatus.ejsFailed;

            // Two plies per bolt: index 0 is the angle and index 1 the beam it is bolted to. The
            // thickness and ultimate strength arrays follow the same order.
            double[] loadedPlatesThickness = new double[2];
            double[] loadedPlatesFu = new double[2];
            string strChapter = "JCheck_BoltCheckingOnMain";

            if (bBoltsOnMain == false)
                strChapter = "JCheck_BoltCheckingOnSecondary";

            int nVertNoBoltsGr1 = (int)Utils.getJointParameter(m_joint, "VertNoBoltsGr1", 3);
            double dfBoltDiameter = m_dfBoltDiameter;
            string BoltsStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            string SetComponents = (string)Utils.getJointParameter(m_joint, "BoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
            string BoltMaterial = (string)Utils.getJointParameter(m_joint, "BoltsMaterial", Utils.getDefaultSTR("C401_Material"));

            loadedPlatesThickness[0] = m_dfAngleThickness;
            if (bBoltsOnMain)
            {
                bool bRotated;
                // On the main beam the bolts pass through its web when it is rotated and through
                // its flange otherwise.
                Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bRotated, true);
                if (bRotated)
                    loadedPlatesThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.epcdWebThickness);
                else
                    loadedPlatesThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.epcdFlangeThickness);
            }
            else
                loadedPlatesThickness[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.epcdWebThickness);
            loadedPlatesFu[0] = m_AngleMaterial.Fu;
            if (bBoltsOnMain)
                loadedPlatesFu[1] = m_MainBeamMaterial.Fu;
            else
                loadedPlatesFu[1] = m_SecBeamMaterial.Fu;
            double dfAngle = 0;

            // Only bolts on the secondary beam get a combined force angle. AlignToSlope only
            // switches the flag passed to Utils.getCombinedForcesAngleAtSecondary, and main-leg
            // bolts keep an angle of 0.
            if (!bBoltsOnMain)
            {
                int nAlignTo = (int)Utils.getJointParameter(m_joint, "AlignToSlope", 0);
                if (nAlignTo == 0)
                {
                    Utils.getCombinedForcesAngleAtSecondary((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], false, m_dfP[nTorsorsIndex], m_dfV[nTorsorsIndex], out dfAngle);
                }
                else
                {
                    Utils.getCombinedForcesAngleAtSecondary((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], true, m_dfP[nTorsorsIndex], m_dfV[nTorsorsIndex], out dfAngle);
                }
            }

            // Each failed attempt asks for the next bolt diameter. The loop ends on success, or
            // when that call reports false through bReducedEdge. Every attempt writes a chapter
            // into the scratch report, and only its last chapter is copied to the caller's report,
            // so the output shows the final attempt.
            bool bReducedEdge = true;
            JointDesignReport CurrentReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            CurrentReport.Name = Prompts.Instance["CurrentReport"];
            while (nJointStatus != eJointStatus.ejsOK && bReducedEdge != false) // min required bolt diameter hasn't been reached yet
            {
                // The pattern is rebuilt on every attempt from the joint parameters and
                // m_dfBoltDiameter, so a new diameter takes effect through the field rather than
                // through BoltPattern.BoltDiameter.
                if (bBoltsOnMain)
                    getBoltPatternOnMainBeam(out BoltPattern);
                else
                    getBoltPatternOnSecBeam(out BoltPattern);

                CurrentReport.AddChapter(Prompts.Instance[strChapter]);
                CurrentReport.ConnectionCapacity.resetValues();
                BoltStrengthCheck BoltStrength = new BoltStrengthCheck(NAJoints.ClipAngleSkewed, new UnitsManager(m_joint.Units), CurrentReport, m_NAStandard, m_DesignSystem,
                                                        BoltPattern, loadedPlatesFu, loadedPlatesThickness, bBoltsOnMain, dfAngle);
                BoltStrength.UsedForChecking = false;
                // Two angles when NoAngles is eBoth, otherwise one; the same rule is used
                // throughout the class.
                BoltStrength.NumberOfIdenticalConnObjs = (int)Utils.getJointParameter(m_joint, "NoAngles", 0) == (int)eNoAngles.eBoth ? 2 : 1;
                BoltStrength.BoltVerticalTopOffset[0] = 0;
                // Secondary bolt rows are offset from the top of the coped beam. Main-leg bolts
                // get their offset only after VerifyConditions below.
                if (!bBoltsOnMain)
                    BoltStrength.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToBeam(BoltPattern, bBoltsOnMain);
                else
                    BoltStrength.BoltVerticalTopOffset[1] = 0;

                BoltStrength.BoltHorizontalLeftOffset[0] = 0;
                if (bBoltsOnMain)
                    BoltStrength.BoltHorizontalLeftOffset[1] = 0;
                else
                {
                    // Secondary bolts sit beyond the cut back gap, so their horizontal reference
                    // is shifted by minus the cut back, for example −10 for a cut back of 10.
                    BoltStrength.BoltHorizontalLeftOffset[1] = -m_dfCutBack;
                    BoltStrength.UseElasticMethod = m_nBoltCheckMethod;
                }

                BoltStrength.ThreadCondition = m_BoltThreadCondition;
                BoltStrength.BoltStandard = BoltsStandard;

                if (bBoltsOnMain)
                {
                    // A zero or compressive projected axial force leaves only shear on the
                    // main-leg bolts.
                    if (m_dfP_proj[nTorsorsIndex] < 0 || Utils.Equals(m_dfP_proj[nTorsorsIndex], 0))
                    {
                        BoltStrength.OnlyShearForceExists = true;
                    }
                    BoltStrength.VerfiyConditions = false;
                    // VerifyConditions runs with a zero top offset, and the real offset is set
                    // afterwards for the strength checks. If the conditions fail, Check still runs
                    // so its chapter appears, but the failure stands.
                    nJointStatus = BoltStrength.VerifyConditions() == 0 ? eJointStatus.ejsOK : eJointStatus.ejsFailed;
                    BoltStrength.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToBeam(BoltPattern, bBoltsOnMain);
                    if (nJointStatus == eJointStatus.ejsOK)
                        nJointStatus = BoltStrength.Check(m_dfV_proj[nTorsorsIndex], 0, 0, 0) == 0 ? eJointStatus.ejsOK : eJointStatus.ejsFailed;
                    else
                        BoltStrength.Check(m_dfV_proj[nTorsorsIndex], 0, 0, 0);
                    // Tension at the main leg adds a combined shear and tension check. It also
                    // runs after a failure, for the same reporting reason.
                    if (m_dfP_proj[nTorsorsIndex] > 0 && !Utils.Equals(m_dfP_proj[nTorsorsIndex], 0))
                    {
                        if (nJointStatus == eJointStatus.ejsOK)
                            nJointStatus = BoltStrength.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == 0 ? eJointStatus.ejsOK : eJointStatus.ejsFailed;
                        else
                            BoltStrength.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]);
                    }
                }
                else//bolt on second
                {
                    if (m_dfP_proj[nTorsorsIndex] < 0 || Utils.Equals(m_dfP_proj[nTorsorsIndex], 0))
                    {
                        BoltStrength.OnlyShearForceExists = true;
                    }
                    // Secondary bolts are checked for the resultant of shear and axial force (V
                    // 120 and P 50 give 130), together with both projected forces and the raw
                    // shear.
                    nJointStatus = BoltStrength.Check(Math.Sqrt((m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex]) + (m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex])), m_dfP_proj[nTorsorsIndex],
                        m_dfV_proj[nTorsorsIndex], m_dfV[nTorsorsIndex]) == 0 ? eJointStatus.ejsOK : eJointStatus.ejsFailed;
                }
                // On failure, the next available diameter for the bolt standard, set and material
                // is written to the pattern, the joint and the field before the next attempt.
                if (nJointStatus != eJointStatus.ejsOK)
                {
                    double dfBoltDiameter2 = m_dfBoltDiameter;
                    BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(BoltsStandard, SetComponents, BoltMaterial, dfBoltDiameter2, out bReducedEdge);
                    m_joint.SetJointParam(BoltPattern.BoltDiameter, "BoltsDiameter");
                    m_dfBoltDiameter = BoltPattern.BoltDiameter;
                }
            }
            // When no diameter passed, the starting diameter and first-group bolt count are
            // written back and the check is repeated once with them. The joint and the reported
            // result then both reflect the starting layout.
            if (nJointStatus != eJointStatus.ejsOK)
            {
                m_joint.SetJointParam(dfBoltDiameter, "BoltsDiameter");
                m_dfBoltDiameter = dfBoltDiameter;
                m_joint.SetJointParam(nVertNoBoltsGr1, "VertNoBoltsGr1");
                BoltPattern.BoltDiameter = dfBoltDiameter;

                if (bBoltsOnMain)
                    getBoltPatternOnMainBeam(out BoltPattern);
                else
                    getBoltPatternOnSecBeam(out BoltPattern);

                CurrentReport.AddChapter(Prompts.Instance[strChapter]);
                CurrentReport.ConnectionCapacity.resetValues();
                BoltStrengthCheck BoltStrength = new BoltStrengthCheck(NAJoints.ClipAngleSkewed, new UnitsManager(m_joint.Units), CurrentReport, m_NAStandard, m_DesignSystem,
                                                        BoltPattern, loadedPlatesFu, loadedPlatesThickness, bBoltsOnMain, dfAngle);
                BoltStrength.UsedForChecking = false;
                BoltStrength.NumberOfIdenticalConnObjs = (int)Utils.getJointParameter(m_joint, "NoAngles", 0) == (int)eNoAngles.eBoth ? 2 : 1;
                BoltStrength.BoltVerticalTopOffset[0] = 0;
                if (!bBoltsOnMain)
                    BoltStrength.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToBeam(BoltPattern, bBoltsOnMain);
                else
                    BoltStrength.BoltVerticalTopOffset[1] = 0;
                BoltStrength.BoltHorizontalLeftOffset[0] = 0;
                if (bBoltsOnMain)
                    BoltStrength.BoltHorizontalLeftOffset[1] = 0;
                else
                {
                    BoltStrength.BoltHorizontalLeftOffset[1] = -m_dfCutBack;
                    BoltStrength.UseElasticMethod = m_nBoltCheckMethod;
                }
                BoltStrength.ThreadCondition = m_BoltThreadCondition;
                BoltStrength.BoltStandard = BoltsStandard;

                if (bBoltsOnMain)
                {
                    if (m_dfP_proj[nTorsorsIndex] < 0 || Utils.Equals(m_dfP_proj[nTorsorsIndex], 0))
                    {
                        BoltStrength.OnlyShearForceExists = true;
                    }
                    BoltStrength.VerfiyConditions = false;
                    nJointStatus = BoltStrength.VerifyConditions() == 0 ? eJointStatus.ejsOK : eJointStatus.ejsFailed;
                    BoltStrength.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToBeam(BoltPattern, bBoltsOnMain);
                    if (nJointStatus == eJointStatus.ejsOK)
                        nJointStatus = BoltStrength.Check(m_dfV_proj[nTorsorsIndex], 0, 0, 0) == 0 ? eJointStatus.ejsOK : eJointStatus.ejsFailed;
                    else
                        BoltStrength.Check(m_dfV_proj[nTorsorsIndex], 0, 0, 0);
                    if (m_dfP_proj[nTorsorsIndex] > 0 && !Utils.Equals(m_dfP_proj[nTorsorsIndex], 0))
                    {
                        if (nJointStatus == eJointStatus.ejsOK)
                            nJointStatus = BoltStrength.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == 0 ? eJointStatus.ejsOK : eJointStatus.ejsFailed;
                        else
                            BoltStrength.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]);
                    }
                }
                else//bolt on second
                {
                    if (m_dfP_proj[nTorsorsIndex] < 0 || Utils.Equals(m_dfP_proj[nTorsorsIndex], 0))
                    {
                        BoltStrength.OnlyShearForceExists = true;
                    }
                    nJointStatus = BoltStrength.Check(Math.Sqrt((m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex]) + (m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex])), m_dfP_proj[nTorsorsIndex],
                        m_dfV_proj[nTorsorsIndex], m_dfV[nTorsorsIndex]) == 0 ? eJointStatus.ejsOK : eJointStatus.ejsFailed;
                }
            }
            else
            {
                // On success the passing diameter is kept in the field and written to the joint.
                m_dfBoltDiameter = BoltPattern.BoltDiameter;
                m_joint.SetJointParam(m_dfBoltDiameter, "BoltsDiameter");
            }
            // Only the capacity values and the final chapter of the scratch report reach the
            // caller's report.
            Report.ConnectionCapacity.setNecessaryValuesFrom(CurrentReport.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance[strChapter]);
            Report.Chapter[Report.Chapter.Length - 1] = CurrentReport.Chapter[CurrentReport.Chapter.Length - 1];
            return nJointStatus;
        }
        eJointStatus presizeWeld(JointDesignReport Report, bool bWeldOnMain, int nTorsorsIndex)
        {
            eJointStatus nJointStatus = eJointStatus.ejsPass;
            // The starting weld size is WeldSizeMain or WeldSizeSec, defaulting to the configured
            // C800_Thickness value.
            double dfWeldLength1 = Utils.getDefaultDBL("C800_Thickness");
            double dfWeldLength;

            // The weld runs along the angle length and both leg returns. An angle length of 230
            // and a main leg of 75 give 380. On the secondary, each leg is reduced by the cut
            // back, so a 75 leg with a cut back of 10 gives 230 + 130 = 360.
            if (bWeldOnMain)
                dfWeldLength = m_dfAngleLength + 2 * m_dfLegLengthOnMain;
            else
                dfWeldLength = m_dfAngleLength + 2 * (m_dfLegLengthOnSec - m_dfCutBack);

            int nCriticalLoad = 1;//just shear
            double[] dfThickness = new double[2];
            double[] dfFu = new double[2];
            double dFdMin;
            double R;

            dfThickness[0] = m_dfAngleThickness; //connected material thickness
            dfThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.epcdWebThickness);

            // With two angles, the secondary weld is treated as two pieces; the main weld never
            // is.
            int nNbAngles = (int)Utils.getJointParameter(m_joint, "NoAngles", 0) == (int)eNoAngles.eBoth ? 2 : 1;
            bool bIn2Pieces = false;
            string strChapter;

            if (bWeldOnMain)//weld on main
            {
                dfFu[0] = m_AngleMaterial.Fu;
                dfFu[1] = m_MainBeamMaterial.Fu;
                strChapter = "JCheck_WeldCheckingOnMain";
                dfWeldLength1 = (double)Utils.getJointParameter(m_joint, "WeldSizeMain", dfWeldLength1);
            }
            else
            {
                dfFu[0] = m_AngleMaterial.Fu;
                dfFu[1] = m_SecBeamMaterial.Fu;
                strChapter = "JCheck_WeldCheckingOnSecondary";
                dfWeldLength1 = (double)Utils.getJointParameter(m_joint, "WeldSizeSec", dfWeldLength1);
                if (nNbAngles == 2)
                    bIn2Pieces = true;
            }

            double dfWeldLength2 = dfWeldLength1;
            double dfWeldLengthMin = 0;
            // Minimum size estimate from the resultant force R. LRFD divides R by 0.75 × 0.6 ×
            // FEXX × cos 45° × length; ASD divides it by 0.6 × FEXX × cos 45° × length / 2. For
            // example, R 100000, FEXX 482 and length 200 give about 3.26 under LRFD. The larger of
            // this and the starting size is tried first.
            if (m_NAStandard == NAStandard.LRFD)
            {
                R = 0.75;
                dfWeldLengthMin = Math.Sqrt(m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex]) / (R * nCriticalLoad * 0.60 * m_dfFEXX * Math.Cos(Math.PI / 4) * dfWeldLength);
            }
            else
            {
                dFdMin = 2.0;
                dfWeldLengthMin = Math.Sqrt(m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex] + m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex]) / (nCriticalLoad * 0.60 * m_dfFEXX * Math.Cos(Math.PI / 4) * dfWeldLength / dFdMin);
            }
            if (dfWeldLength2 < dfWeldLengthMin)
                dfWeldLength2 = dfWeldLengthMin;

            // Up to ten attempts, each growing the size by 1 when metric and by 1.5875 otherwise,
            // stopping at the first pass. Starting from 3.26, the metric tries are 3.26, 4.26 and
            // so on up to 12.26.
            int nMaxWeldTries = 10;
            int n = 0;
            JointDesignReport CurrentReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            CurrentReport.Name = Prompts.Instance["CurrentReport"];
            for (; nJointStatus != eJointStatus.ejsOK && n < nMaxWeldTries; ++n)
            {
                CurrentReport.AddChapter(Prompts.Instance[strChapter]);

                CurrentReport.ConnectionCapacity.resetValues();
                WeldStrengthCheck WeldStrength = new WeldStrengthCheck(NAJoints.ClipAngleSkewed, new UnitsManager(m_joint.Units), CurrentReport, m_NAStandard,
                        m_DesignSystem, dfWeldLength, dfWeldLength2, m_dfFEXX, nCriticalLoad, dfThickness, dfFu, bIn2Pieces);
                WeldStrength.NumberOfIdenticalConnObjs = nNbAngles;
                nJointStatus = WeldStrength.Check(Math.Sqrt((m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex]) + (m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex]))) == 0 ?
                    eJointStatus.ejsOK : eJointStatus.ejsFailed;
                if (nJointStatus != eJointStatus.ejsOK)
                {
                    if (m_DesignSystem == DesignSystem.Metric)
                        dfWeldLength2 += 1;
                    else
                        dfWeldLength2 += 1.5875;
                }
            }
            // If every try fails, the starting size is checked again and written back, so the
            // joint keeps its original weld size and the report shows that result.
            if (nJointStatus != eJointStatus.ejsOK)
            {
                CurrentReport.AddChapter(Prompts.Instance[strChapter]);

                CurrentReport.ConnectionCapacity.resetValues();
                WeldStrengthCheck WeldStrength = new WeldStrengthCheck(NAJoints.ClipAngleSkewed, new UnitsManager(m_joint.Units), CurrentReport, m_NAStandard,
                    m_DesignSystem, dfWeldLength, dfWeldLength1, m_dfFEXX, nCriticalLoad, dfThickness, dfFu, bIn2Pieces);
                WeldStrength.NumberOfIdenticalConnObjs = nNbAngles;
                nJointStatus = WeldStrength.Check(Math.Sqrt((m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex]) + (m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex]))) == 0 ?
                    eJointStatus.ejsOK : eJointStatus.ejsFailed;
                if (bWeldOnMain)
                    m_joint.SetJointParam(dfWeldLength1, "WeldSizeMain");
                else
                    m_joint.SetJointParam(dfWeldLength1, "WeldSizeSec");
            }
            else
            {
                // On success, the passing size is written to the parameter for the welded leg.
                if (bWeldOnMain)
                    m_joint.SetJointParam(dfWeldLength2, "WeldSizeMain");
                else
                    m_joint.SetJointParam(dfWeldLength2, "WeldSizeSec");
            }
            // As in presizeBolts, only the last scratch chapter and the capacity values move into
            // the caller's report.
            Report.ConnectionCapacity.setNecessaryValuesFrom(CurrentReport.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance[strChapter]);
            Report.Chapter[Report.Chapter.Length - 1] = CurrentReport.Chapter[CurrentReport.Chapter.Length - 1];
            return nJointStatus;
        }
        private void setInputBeamData(JointDesignReport Report)
        {
            // Builds the formatter that GenericString returns; both report paths call this before
            // formatting any prompt. The standard chapter added next is the report's first
            // chapter.
            m_UnitFormattableString = new UnitFormattableString(new UnitsManager(m_joint.Units));

            //Add the NA standard
            if (m_NAStandard == NAStandard.LRFD)
            {
                Report.AddChapter(Prompts.Instance["Standard_LRFD"]);
            }
            else
            {
                Report.AddChapter(Prompts.Instance["Standard_ASD"]);
            }
            string strProfileName = "", strID = "";
            // reports main beam data
            strID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[0]);
            // Each beam line gives the profile run name, the ID from Utils.GetAstID and the
            // material run name.
            strProfileName = ((IBeam)m_joint.InputObjects[0]).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["MainBeam"], strProfileName, strID, m_MainBeamMaterial.MaterialRunName));

            // reports secondary beam data
            strID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[1]);
            strProfileName = ((IBeam)m_joint.InputObjects[1]).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["SecondaryBeam"], strProfileName, strID, m_SecBeamMaterial.MaterialRunName));
        }
        private void checkSecondaryBeamProfile(JointDesignReport Report)
        {
            // Passes the secondary profile's flange width and flange thickness to
            // ProfileStrengthCheck, which reports into the current report.
            double dfWebHeight = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.epcdFlangeWidth);
            double dfBeamThickness = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.epcdFlangeThickness);
            ProfileStrengthCheck ProfileCheck = new ProfileStrengthCheck(new UnitsManager(m_joint.Units), Report, dfWebHeight, dfBeamThickness);
            ProfileCheck.Check();
        }
        private eJointStatus checkBoltsOnMain(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus nJointCheckStatus;
            double[] loadedPlatesThickness = new double[2];
            double[] loadedPlatesFu = new double[2];
            // Ply thicknesses: the angle first, then the main beam web if the main beam is
            // rotated, or its flange otherwise. The ultimate strengths follow the same order.
            loadedPlatesThickness[0] = m_dfAngleThickness;
            bool bRotated;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bRotated, true);
            if (bRotated)
            {
                loadedPlatesThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.epcdWebThickness);
            }
            else
            {
                loadedPlatesThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.epcdFlangeThickness);
            }
            loadedPlatesFu[0] = m_AngleMaterial.Fu;
            loadedPlatesFu[1] = m_MainBeamMaterial.Fu;

            Report.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnMain"]);
            // Main-leg bolts get a force angle of 0 and zero offsets. The vertical offset is
            // filled in only after VerifyConditions, as in presizeBolts.
            BoltStrengthCheck BoltStrength = new BoltStrengthCheck(NAJoints.ClipAngleSkewed, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem,
                                                    BoltPattern, loadedPlatesFu, loadedPlatesThickness, true, 0);
            BoltStrength.NumberOfIdenticalConnObjs = (int)Utils.getJointParameter(m_joint, "NoAngles", 0) == (int)eNoAngles.eBoth ? 2 : 1;
            BoltStrength.BoltVerticalTopOffset[0] = 0;
            BoltStrength.BoltVerticalTopOffset[1] = 0;
            BoltStrength.BoltHorizontalLeftOffset[0] = 0;
            BoltStrength.BoltHorizontalLeftOffset[1] = 0;
            BoltStrength.ThreadCondition = m_BoltThreadCondition;
            BoltStrength.BoltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            BoltStrength.VerfiyConditions = false;

            nJointCheckStatus = BoltStrength.VerifyConditions() == 0 ? eJointStatus.ejsOK : eJointStatus.ejsFailed;
            BoltStrength.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToBeam(BoltPattern, true);
            // A zero or compressive projected axial force marks the bolts as loaded in shear only.
            if (m_dfP_proj[nTorsorsIndex] < 0 || Utils.Equals(m_dfP_proj[nTorsorsIndex], 0))
            {
                BoltStrength.OnlyShearForceExists = true;
            }
            // A failed condition check still runs Check so its chapter is written, but the failure
            // stands.
            if (nJointCheckStatus == eJointStatus.ejsOK)
                nJointCheckStatus = BoltStrength.Check(m_dfV_proj[nTorsorsIndex], 0, 0, 0) == 0 ? eJointStatus.ejsOK : eJointStatus.ejsFailed;
            else
                BoltStrength.Check(m_dfV_proj[nTorsorsIndex], 0, 0, 0);
            if (m_dfP_proj[nTorsorsIndex] > 0 && !Utils.Equals(m_dfP_proj[nTorsorsIndex], 0))
            {
                if (nJointCheckStatus == eJointStatus.ejsOK)
                    nJointCheckStatus = BoltStrength.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == 0 ? eJointStatus.ejsOK : eJointStatus.ejsFailed;
                else
                    BoltStrength.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]);
            }
            return nJointCheckStatus;
        }
        private eJointStatus checkBoltsOnSec(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus nJointCheckStatus;
            double[] loadedPlatesThickness = new double[2];
            double[] loadedPlatesFu = new double[2];
            loadedPlatesThickness[0] = m_dfAngleThickness;
            loadedPlatesThickness[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.epcdWebThickness);
            loadedPlatesFu[0] = m_AngleMaterial.Fu;
            loadedPlatesFu[1] = m_SecBeamMaterial.Fu;
            double dfAngle = 0;
            // The combined force angle goes into the constructor. dfAngle is then reused for the
            // beam skew from getAngles when the horizontal offset is set.
            int nAlignTo = (int)Utils.getJointParameter(m_joint, "AlignToSlope", 0);
            if (nAlignTo == 0)
            {
                Utils.getCombinedForcesAngleAtSecondary((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], false, m_dfP[nTorsorsIndex], m_dfV[nTorsorsIndex], out dfAngle);
            }
            else
            {
                Utils.getCombinedForcesAngleAtSecondary((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], true, m_dfP[nTorsorsIndex], m_dfV[nTorsorsIndex], out dfAngle);
            }
            Report.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnSecondary"]);
            BoltStrengthCheck BoltStrength = new BoltStrengthCheck(NAJoints.ClipAngleSkewed, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem,
                                                    BoltPattern, loadedPlatesFu, loadedPlatesThickness, false, dfAngle);
            BoltStrength.NumberOfIdenticalConnObjs = (int)Utils.getJointParameter(m_joint, "NoAngles", 0) == (int)eNoAngles.eBoth ? 2 : 1;
            BoltStrength.BoltVerticalTopOffset[0] = 0;
            BoltStrength.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToBeam(BoltPattern, false);
            BoltStrength.BoltHorizontalLeftOffset[0] = 0;
            double dfAngleLeft, dfAngleRight;
            dfAngle = getAngles(out dfAngleLeft, out dfAngleRight);
            // The cut back offset is divided by the sine of the skew: a cut back of 10 at 60°
            // gives −10 / 0.866 ≈ −11.55.
            BoltStrength.BoltHorizontalLeftOffset[1] = -m_dfCutBack * (1 / System.Math.Sin(dfAngle));
            BoltStrength.ThreadCondition = m_BoltThreadCondition;
            BoltStrength.BoltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            // Only secondary-leg bolts get the configured bolt check method.
            BoltStrength.UseElasticMethod = m_nBoltCheckMethod;
            if (m_dfP_proj[nTorsorsIndex] < 0 || Utils.Equals(m_dfP_proj[nTorsorsIndex], 0))
            {
                BoltStrength.OnlyShearForceExists = true;
            }
            nJointCheckStatus = BoltStrength.Check(Math.Sqrt((m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex]) + (m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex])), m_dfP_proj[nTorsorsIndex],
                m_dfV_proj[nTorsorsIndex], m_dfV[nTorsorsIndex]) == 0 ? eJointStatus.ejsOK : eJointStatus.ejsFailed;
            return nJointCheckStatus;
        }

        private eJointStatus checkAngleOnMain(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus nJointCheckStatus = eJointStatus.ejsPass;
            double dfAngleThickness;
            double dfAngleFy;

            dfAngleThickness = m_AngleMaterial.Fu;
            dfAngleFy = m_AngleMaterial.Fy;
            double dfAngleLength = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.epcdHeight);
            // bNonCoped stays true unless the main leg is welded (WeldedAt 1 or 3). The angle
            // thickness and length fields, the angle material strengths and the main leg's pattern
            // are passed as well.
            bool bNonCoped = true;
            int nWelded = (int)Utils.getJointParameter(m_joint, "WeldedAt", 0);
            if (nWelded == 1 || nWelded == 3)
            {
                bNonCoped = false;
            }
            Report.AddChapter(Prompts.Instance["JCheck_AngleCheckingOnMainBeam"]);
            AngleStrengthCheck AngleStrength = new AngleStrengthCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPattern, m_DesignSystem,
                                m_dfAngleThickness, dfAngleLength, bNonCoped, m_dfAngleLength, dfAngleThickness, dfAngleFy, true);
            AngleStrength.NumberOfIdenticalConnObjs = (int)Utils.getJointParameter(m_joint, "NoAngles", 0) == (int)eNoAngles.eBoth ? 2 : 1;

            // Both angle checks use the projected shear m_dfV_proj, not the resultant used by the
            // secondary bolts and the welds.
            nJointCheckStatus = AngleStrength.Check(m_dfV_proj[nTorsorsIndex]) == 0 ? eJointStatus.ejsOK : eJointStatus.ejsFailed;
            return nJointCheckStatus;
        }
        private eJointStatus checkAngleOnSec(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus nJointCheckStatus = eJointStatus.ejsPass;
            double dfAngleThickness;
            double dfAngleFy;

            dfAngleThickness = m_AngleMaterial.Fu;
            dfAngleFy = m_AngleMaterial.Fy;
            AstSTEELAUTOMATIONLib.IProfType secProfType = ((IBeam)m_joint.InputObjects[1]).getProfType();
            double dfAngleLength = secProfType.getGeometricalData(eProfCommonData.epcdHeight);
            bool bNonCoped = true;
            int nWelded = (int)Utils.getJointParameter(m_joint, "WeldedAt", 0);
            // For the secondary leg, the flag is cleared when that leg is welded (WeldedAt 2 or
            // 3).
            if (nWelded == 2 || nWelded == 3)
            {
                bNonCoped = false;
            }
            Report.AddChapter(Prompts.Instance["JCheck_AngleCheckingOnSecBeam"]);
            AngleStrengthCheck AngleStrength = new AngleStrengthCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPattern, m_DesignSystem,
                                m_dfAngleThickness, dfAngleLength, bNonCoped, m_dfAngleLength, dfAngleThickness, dfAngleFy, false);
            AngleStrength.NumberOfIdenticalConnObjs = (int)Utils.getJointParameter(m_joint, "NoAngles", 0) == (int)eNoAngles.eBoth ? 2 : 1;

            nJointCheckStatus = AngleStrength.Check(m_dfV_proj[nTorsorsIndex]) == 0 ? eJointStatus.ejsOK : eJointStatus.ejsFailed;
            return nJointCheckStatus;
        }
        private eJointStatus checkBeam(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus nJointCheckStatus = eJointStatus.ejsPass;
            // Uses the secondary web thickness and the coped height m_dfSecBeamMinHeight, so the
            // cope data must be computed before this check.
            double dfBeamThickness = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.epcdWebThickness);
            double dfSecBeamFu = m_SecBeamMaterial.Fu;
            double dfSecBeamFy = m_SecBeamMaterial.Fy;
            bool bNonCoped = true;
            int nWelded = (int)Utils.getJointParameter(m_joint, "WeldedAt", 0);
            if (nWelded == 2 || nWelded == 3)
            {
                bNonCoped = false;
            }
            Report.AddChapter(Prompts.Instance["JCheck_BeamChecking"]);
            BeamStrengthCheck BeamStrength = new BeamStrengthCheck(NAJoints.ClipAngleSkewed, new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPattern, m_DesignSystem
                , dfBeamThickness, m_dfAngleThickness, m_dfSecBeamMinHeight, m_SecBeamMaterial, bNonCoped);

            // The offsets place the first bolt row below the top cope and the bolts beyond the cut
            // back, as in the secondary bolt checks.
            BeamStrength.BoltVerticalTopOffset = getBoltRowsStartDistOffsetToBeam(BoltPattern, false);
            BeamStrength.BoltHorizontalLeftOffset = -m_dfCutBack;
            nJointCheckStatus = BeamStrength.Check(m_dfV_proj[nTorsorsIndex]) == 0 ? eJointStatus.ejsOK : eJointStatus.ejsFailed;
            return nJointCheckStatus;
        }
        private eJointStatus checkCopedBeamWebStrength(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus nJointCheckStatus = eJointStatus.ejsPass;
            string BeamMaterial = m_SecBeamMaterial.MaterialName;
            double dfWebHeight = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.epcdHeight);
            double dfWebThickness = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.epcdWebThickness);

            // A cope type above eCopeLength zeroes that cope's sizes. The change is kept in the
            // shared fields, so later load cases and methods also see zero.
            int nTopCope = (int)Utils.getJointParameter(m_joint, "TopCope", (int)eCopes.eNoCope);
            int nBottomCope = (int)Utils.getJointParameter(m_joint, "BottomCope", (int)eCopes.eNoCope);
            if (nTopCope > (int)eCopes.eCopeLength)
            {
                m_dfTopCopeDepth = 0;
                m_dfTopCopeLength = 0;
            }
            if (nBottomCope > (int)eCopes.eCopeLength)
            {
                m_dfBottomCopeDepth = 0;
                m_dfBottomCopeLength = 0;
            }
            // When neither cope has both a positive depth and a positive length, the check does
            // not apply and passes without adding a chapter.
            if (nTopCope > (int)eCopes.eCopeLength || m_dfTopCopeDepth < 0 || Utils.Equals(m_dfTopCopeDepth, 0) || m_dfTopCopeLength < 0 || Utils.Equals(m_dfTopCopeLength, 0))
            {
                if (nBottomCope > (int)eCopes.eCopeLength || m_dfBottomCopeDepth < 0 || Utils.Equals(m_dfBottomCopeDepth, 0) || m_dfBottomCopeLength < 0 || Utils.Equals(m_dfBottomCopeLength, 0))
                {
                    return eJointStatus.ejsOK;
                }
            }
            Report.AddChapter(Prompts.Instance["JCheck_CopedBeamWebStrengthChecking"]);
            CopedBeamWebStrengthCheck CopedBeamWebStrength = new CopedBeamWebStrengthCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BeamMaterial,
                m_dfCutBack, m_dfTopCopeLength, m_dfBottomCopeLength, m_dfTopCopeDepth, m_dfBottomCopeDepth, dfWebHeight, dfWebThickness);
            // Net section modulus of the secondary beam, reduced by both cope depths.
            CopedBeamWebStrength.Snet = Utils.getSectionModulus((IBeam)m_joint.InputObjects[1], m_dfTopCopeDepth, m_dfBottomCopeDepth);
            nJointCheckStatus = CopedBeamWebStrength.Check(m_dfV_proj[nTorsorsIndex]) == 0 ? eJointStatus.ejsOK : eJointStatus.ejsFailed;
            return nJointCheckStatus;
        }
        private eJointStatus checkWeldOnMain(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus nJointCheckStatus = eJointStatus.ejsPass;
            // The existing WeldSizeMain is checked as it is, without resizing.
            double dfWeld1Size = (double)Utils.getJointParameter(m_joint, "WeldSizeMain", Utils.getDefaultDBL("C800_Thickness"));
            // Same length rule as presizeWeld: the angle length plus both main leg returns.
            double dfWeldLength = m_dfAngleLength + 2 * m_dfLegLengthOnMain;
            int nNbWelds = 1;
            double[] dfThickness = new double[2];
            double[] dfFu = new double[2];
            dfThickness[0] = m_dfAngleThickness;
            dfThickness[1] = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.epcdWebThickness);
            dfFu[0] = m_AngleMaterial.Fu;
            dfFu[1] = m_MainBeamMaterial.Fu;
            Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnMain"]);
            WeldStrengthCheck WeldStrength = new WeldStrengthCheck(NAJoints.ClipAngleSkewed, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem,
                                                dfWeldLength, dfWeld1Size, m_dfFEXX, nNbWelds, dfThickness, dfFu, false);
            WeldStrength.NumberOfIdenticalConnObjs = (int)Utils.getJointParameter(m_joint, "NoAngles", 0) == (int)eNoAngles.eBoth ? 2 : 1;
            // Welds are checked for the resultant of shear and axial force for the case.
            nJointCheckStatus = WeldStrength.Check(Math.Sqrt((m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex]) + (m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex]))) == 0 ?
                eJointStatus.ejsOK : eJointStatus.ejsFailed;
            return nJointCheckStatus;
        }
        private eJointStatus checkWeldOnSec(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus nJointCheckStatus = eJointStatus.ejsPass;
            double dfWeld1Size = (double)Utils.getJointParameter(m_joint, "WeldSizeSec", Utils.getDefaultDBL("C800_Thickness"));
            // The secondary leg returns are each shortened by the cut back, as in presizeWeld.
            double dfWeldLength = m_dfAngleLength + 2 * (m_dfLegLengthOnSec - m_dfCutBack);
            int nNbWelds = 1;
            double[] dfThickness = new double[2];
            double[] dfFu = new double[2];
            dfThickness[0] = m_dfAngleThickness;
            dfThickness[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.epcdWebThickness);
            dfFu[0] = m_AngleMaterial.Fu;
            dfFu[1] = m_SecBeamMaterial.Fu;
            int nNbAngles = (int)Utils.getJointParameter(m_joint, "NoAngles", 0) == (int)eNoAngles.eBoth ? 2 : 1;
            bool bIn2Pieces = false;
            // With two angles, the secondary weld is checked as two pieces.
            if (nNbAngles == 2)
            {
                bIn2Pieces = true;
            }
            Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnSecondary"]);
            WeldStrengthCheck WeldStrength = new WeldStrengthCheck(NAJoints.ClipAngleSkewed, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem,
                                                dfWeldLength, dfWeld1Size, m_dfFEXX, nNbWelds, dfThickness, dfFu, bIn2Pieces);
            WeldStrength.NumberOfIdenticalConnObjs = nNbAngles;
            nJointCheckStatus = WeldStrength.Check(Math.Sqrt((m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex]) + (m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex]))) == 0 ?
                eJointStatus.ejsOK : eJointStatus.ejsFailed;
            return nJointCheckStatus;
        }
        private eJointStatus checkAxialLoad(JointDesignReport Report, RectangularBoltPattern BoltPatternOnMain, RectangularBoltPattern BoltPatternOnSec, bool bPryingChck, bool bAngleStrengthOnAxialLoad, int nTorsorsIndex)
        {
            eJointStatus nJointCheckStatus = eJointStatus.ejsPass;

            string BoltsStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            // Builds a signed angular coefficient, half the angle thickness times the tangent of
            // the acute skew, and passes it with both patterns to AxialLoadCheck for the projected
            // axial force. The caller's flags switch prying and the angle's own axial strength on
            // or off.
            double dfANGLE = 0;
            double dfAngleLeft, dfAngleRight;
            getAngles(out dfAngleLeft, out dfAngleRight);
            //Math tangent of the angle..........Slope
            double dfTanAng = 0;

            //Angle corresponding: 
            int nNoAngles = (int)Utils.getJointParameter(m_joint, "NoAngles", 0);
            // A square joint, with the left angle at π/2, gives a coefficient of 0.
            if (Utils.Equals(dfAngleLeft, Math.PI / 2))
            {
                dfANGLE = 0;
            }
            //only one angle exists that it will be placed on the side where the angle is minimum 
            else if (nNoAngles == (int)eNoAngles.eLeft)
            {
                // With one left angle, the acute form of the skew is used when it is under 85°, so
                // 120° uses tan 60° = 1.732. A side within 5° of square leaves the tangent at 0.
                if (dfAngleLeft > Math.PI / 2 && !Utils.Equals(dfAngleLeft, Math.PI / 2) && (Math.PI - dfAngleLeft) < 85 * (Math.PI / 180))
                {
                    dfTanAng = Math.Tan(Math.PI - dfAngleLeft);
                }
                else if (dfAngleLeft < Math.PI / 2 && !Utils.Equals(dfAngleLeft, Math.PI / 2) && dfAngleLeft < 85 * (Math.PI / 180))
                {
                    dfTanAng = Math.Tan(dfAngleLeft);
                }
                // With a thickness of 10 and a 60° skew the size is 8.66. It is negated when the
                // left angle itself is acute, so 60° gives −8.66 and 120° gives +8.66.
                dfANGLE = Math.Abs(dfTanAng * m_dfAngleThickness / 2);
                if (dfAngleLeft < Math.PI / 2 && !Utils.Equals(dfAngleLeft, Math.PI / 2) && dfAngleLeft < 85 * (Math.PI / 180))
                {
                    dfANGLE *= -1;
                }
            }
            else if (nNoAngles == (int)eNoAngles.eRight)
            {
                // A single right angle is handled the same way, using the right side of the skew.
                if (dfAngleRight > Math.PI / 2 && !Utils.Equals(dfAngleRight, Math.PI / 2) && (Math.PI - dfAngleRight) < 85 * (Math.PI / 180))
                {
                    dfTanAng = Math.Tan(Math.PI - dfAngleRight);
                }
                else if (dfAngleRight < Math.PI / 2 && !Utils.Equals(dfAngleRight, Math.PI / 2) && dfAngleRight < 85 * (Math.PI / 180))
                {
                    dfTanAng = Math.Tan(dfAngleRight);
                }
                dfANGLE = Math.Abs(dfTanAng * m_dfAngleThickness / 2);
                if (dfAngleRight < Math.PI / 2 && !Utils.Equals(dfAngleRight, Math.PI / 2) && dfAngleRight < 85 * (Math.PI / 180))
                {
                    dfANGLE *= -1;
                }
            }
            else
            {
                // With both angles, the tangent comes from whichever side is acute and under 85°,
                // and the coefficient is always zero or negative.
                if (dfAngleLeft < Math.PI / 2 && !Utils.Equals(dfAngleLeft, Math.PI / 2) && dfAngleLeft < 85 * (Math.PI / 180))
                {
                    dfTanAng = Math.Tan(dfAngleLeft);
                }
                else if (dfAngleRight < Math.PI / 2 && !Utils.Equals(dfAngleRight, Math.PI / 2) && dfAngleRight < 85 * (Math.PI / 180))
                {
                    dfTanAng = Math.Tan(dfAngleRight);
                }
                dfANGLE = -1 * (Math.Abs(dfTanAng) * m_dfAngleThickness / 2);
            }

            // The secondary web thickness is passed to the axial check along with the angle
            // thickness, material and bolt standard.
            double dfSecBeamWebThickness = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.epcdWebThickness);

            AxialLoadCheck AxialLoadStrength = new AxialLoadCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPatternOnMain, BoltPatternOnSec,
                    m_DesignSystem, m_dfAngleThickness, m_AngleMaterial, BoltsStandard, dfSecBeamWebThickness);
            AxialLoadStrength.PryingCheck = bPryingChck;
            AxialLoadStrength.ObjectStrengthOnAxialLoad = bAngleStrengthOnAxialLoad;
            AxialLoadStrength.AngularCoefficient = dfANGLE;
            //number of identical objects 
            if (nNoAngles == (int)eNoAngles.eBoth)
            {
                // Set only for two angles; otherwise AxialLoadCheck keeps its own count.
                AxialLoadStrength.NumberOfIdenticalConnObjs = 2;
            }
            // Checked against the projected axial force of the case.
            nJointCheckStatus = AxialLoadStrength.Check(m_dfP_proj[nTorsorsIndex]) == 0 ? eJointStatus.ejsOK : eJointStatus.ejsFailed;
            return nJointCheckStatus;
        }
        private double getBoltRowsStartDistOffsetToBeam(RectangularBoltPattern BoltPattern, bool bMainBeam)
        {
            // VertSetOut chooses the reference: 0 uses VertSetOutDist as the offset, 1 subtracts
            // the top edge distance, and 2 centres the first group on the beam height. A height of
            // 400, spacing 75, three bolts and edge distance 50 give 200 − 75 − 50 = 75. Other
            // values leave 0.
            double dfOffset = 0;
            int nVertNoBoltsGr1 = (int)Utils.getJointParameter(m_joint, "VertNoBoltsGr1", 3);
            int nVertSetOut = (int)Utils.getJointParameter(m_joint, "VertSetOut", 0);
            double dfVertSetOutDist = (double)Utils.getJointParameter(m_joint, "VertSetOutDist", Utils.getUnitDependentValue(m_joint, 75, 76.2));
            if (bMainBeam)
            {
                switch (nVertSetOut)
                {
                    case 0:
                        dfOffset = dfVertSetOutDist;
                        break;
                    case 1:
                        dfOffset = dfVertSetOutDist - BoltPattern.evT;
                        break;
                    case 2:
                        dfOffset = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.epcdHeight) / 2 - BoltPattern.sv * (nVertNoBoltsGr1 - 1) / 2 - BoltPattern.evT;
                        break;
                }
                // On the main beam, the offset is shifted by the distance between the two beam
                // tops from Utils.
                dfOffset += Utils.getOffsetDistBtwSecBeamTopAndMainBeamTop((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], m_dfCutBack);
            }
            else
            {
                switch (nVertSetOut)
                {
                    case 0:
                        // On the secondary beam, the top cope depth is removed from each form of
                        // the offset.
                        dfOffset = dfVertSetOutDist - m_dfTopCopeDepth;
                        break;
                    case 1:
                        dfOffset = dfVertSetOutDist - BoltPattern.evT - m_dfTopCopeDepth;
                        break;
                    case 2:
                        dfOffset = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.epcdHeight) / 2 - BoltPattern.sv * (nVertNoBoltsGr1 - 1) / 2 - BoltPattern.evT - m_dfTopCopeDepth;
                        break;
                }
            }
            return dfOffset;
        }
        private void getBoltPatternOnMainBeam(out RectangularBoltPattern BoltPattern)
        {
            int nNbRows;
            double ehL, ehR;
            double dfAngleLeft, dfAngleRight;
            // The skew angle projects the secondary web thickness and clearance onto the main leg
            // below.
            double dfAngle = getAngles(out dfAngleLeft, out dfAngleRight);

            // set the rectangular pattern properties according to the off tighten method;
            // get the bolts properties
            double dfDiameter = m_dfBoltDiameter;
            ehL = (double)Utils.getJointParameter(m_joint, "MainHorizBackMark", Utils.getUnitDependentValue(m_joint, 100, 101.6));
            // With HorizSetOutMain 1, the back mark becomes half of itself less the web thickness
            // divided by the sine of the skew: 100 with an 8 web at 90° gives 46.
            if (1 == (int)Utils.getJointParameter(m_joint, "HorizSetOutMain", 1))
            {
                ehL = 0.5 * (ehL - ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.epcdWebThickness) * (1 / System.Math.Sin(dfAngle)));
            }
            double dfCutBack = (double)Utils.getJointParameter(m_joint, "SecClearance", 0.0);
            // A nonzero SecClearance reduces the edge distance by the clearance divided by the
            // sine of the skew.
            if (!Utils.Equals(dfCutBack, 0))
            {
                ehL -= dfCutBack / System.Math.Sin(dfAngle);
            }
            nNbRows = (int)Utils.getJointParameter(m_joint, "NoBoltsMainHoriz", 1);
            double dfevT = (double)Utils.getJointParameter(m_joint, "VertEdgeDist", Utils.getUnitDependentValue(m_joint, 50, 50.8));
            double dfvt = (double)Utils.getJointParameter(m_joint, "VertDistToFirstGr", Utils.getUnitDependentValue(m_joint, 75, 76.2));
            double dfsvL = (double)Utils.getJointParameter(m_joint, "MainHorizSpacing", Utils.getUnitDependentValue(m_joint, 50, 50.8));
            int nNbColsFirstGroup = (int)Utils.getJointParameter(m_joint, "VertNoBoltsGr1", 3);
            // The one-less stagger on the main leg drops one bolt from the first vertical group.
            if (m_nBoltStagger == (int)eStaggerType.eOneLessOnMain)
            {
                --nNbColsFirstGroup;
            }
            double dfsv = (double)Utils.getJointParameter(m_joint, "VertSpacingGr1", Utils.getUnitDependentValue(m_joint, 75, 76.2));

            int nNbCols2ndGroup = (int)Utils.getJointParameter(m_joint, "VertNoBoltsGr2", 0);
            double dfsv2ndGr = (double)Utils.getJointParameter(m_joint, "VertSpacingGr2", Utils.getUnitDependentValue(m_joint, 75, 76.2));

            double dfevB = (double)Utils.getJointParameter(m_joint, "VertEndDist", Utils.getUnitDependentValue(m_joint, 50, 50.8));
            // Remaining leg beyond the last bolt column: a leg of 75, ehL 46 and one column give
            // 29.
            ehR = m_dfLegLengthOnMain - ehL - dfsvL * (nNbRows - 1);

            int nMainBeamSlottedParts = (int)Utils.getJointParameter(m_joint, "MainSlottedParts", 0);
            int nMainSlotDirection = (int)Utils.getJointParameter(m_joint, "MainSlotDirection", 0);
            double dfMainSlotOffset = (double)Utils.getJointParameter(m_joint, "MainSlotOffset", 0.0);
            double dfMainSlotLength = (double)Utils.getJointParameter(m_joint, "MainSlotLength", Utils.getUnitDependentValue(m_joint, 50, 50.8));

            // The vertical count covers both groups and the horizontal count comes from
            // NoBoltsMainHoriz. The 2 matches the two hole entries filled below.
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, nNbCols2ndGroup + nNbColsFirstGroup, nNbRows, dfDiameter, 2);
            BoltPattern.evT = dfevT;
            // IntermedDistRows layout: indexes 1 to n1−1 hold the group-one spacing, index n1 the
            // gap to group two, the next indexes the group-two spacing, and the last index the
            // bottom end distance. Three bolts in group one and none in group two give 75, 75, 50
            // at indexes 1 to 3.
            for (int i = 1; i < nNbColsFirstGroup; ++i)
                BoltPattern.IntermedDistRows[i] = dfsv;
            if (nNbCols2ndGroup > 0)
            {
                BoltPattern.IntermedDistRows[nNbColsFirstGroup] = dfvt;
                for (int i = 1; i < nNbCols2ndGroup; ++i)
                {
                    BoltPattern.IntermedDistRows[nNbColsFirstGroup + i] = dfsv2ndGr;
                }
            }
            BoltPattern.IntermedDistRows[nNbColsFirstGroup + nNbCols2ndGroup] = dfevB;
            BoltPattern.ehL = ehL;
            // IntermedDistCols follows the same scheme: the spacing between columns, then ehR at
            // index nNbRows.
            for (int i = 1; i < nNbRows; ++i)
                BoltPattern.IntermedDistCols[i] = dfsvL;
            BoltPattern.IntermedDistCols[nNbRows] = ehR;
            // For each hole index, SlottedParts 3 slots both, 2 only index 0, 1 only index 1, and
            // other values none. A horizontal slot takes the slot length across and the hole size
            // up, a vertical slot the reverse, and the offset goes in the slot direction.
            for (int i = 0; i < 2; ++i)
            {
                if ((i == 0 && (nMainBeamSlottedParts == 2 || nMainBeamSlottedParts == 3))
                    || (i == 1 && (nMainBeamSlottedParts == 1 || nMainBeamSlottedParts == 3)))
                {
                    if (nMainSlotDirection == (int)eSlotDirection.eHoriz)
                    {
                        BoltPattern.Hole.HorizLength[i] = dfMainSlotLength;//lenca
                        BoltPattern.Hole.VertLength[i] = dfDiameter + m_dfHoleTolerance;//le
                        BoltPattern.Hole.HorizOffset[i] = dfMainSlotOffset;
                        BoltPattern.Hole.VertOffset[i] = 0;
                    }
                    else
                    {
                        BoltPattern.Hole.HorizLength[i] = dfDiameter + m_dfHoleTolerance;
                        BoltPattern.Hole.VertLength[i] = dfMainSlotLength;
                        BoltPattern.Hole.HorizOffset[i] = 0;
                        BoltPattern.Hole.VertOffset[i] = dfMainSlotOffset;
                    }
                }
                else
                {
                    BoltPattern.Hole.HorizLength[i] = dfDiameter + m_dfHoleTolerance;//le
                    BoltPattern.Hole.VertLength[i] = dfDiameter + m_dfHoleTolerance;//le
                    BoltPattern.Hole.HorizOffset[i] = 0;
                    BoltPattern.Hole.VertOffset[i] = 0;
                }
            }

            int nWelded = (int)Utils.getJointParameter(m_joint, "WeldedAt", 0);
            // A welded main leg (WeldedAt 1 or 3) gets zero bolt counts, so the checks that use
            // this pattern see no bolts.
            if (nWelded == 1 || nWelded == 3)
            {
                BoltPattern.nv = 0;
                BoltPattern.nh = 0;
            }
        }
        private void getBoltPatternOnSecBeam(out RectangularBoltPattern BoltPattern)
        {
            int nNbRows;
            double ehL, ehR;

            // set the rectangular pattern properties according to the off tighten method;
            // get the bolts properties
            double dfDiameter = m_dfBoltDiameter;
            // With HorizSetOutSec 1, the cut back is added to the secondary back mark.
            ehL = (double)Utils.getJointParameter(m_joint, "SecHorizBackMark", Utils.getUnitDependentValue(m_joint, 65, 63.5));
            if (1 == (int)Utils.getJointParameter(m_joint, "HorizSetOutSec", 0))
            {
                ehL += m_dfCutBack;
            }
            nNbRows = (int)Utils.getJointParameter(m_joint, "NoBoltsSecHoriz", 1);
            // The local names are swapped relative to the main pattern, but VertEdgeDist still
            // becomes evT and VertEndDist the last row distance. VertDistToFirstGr defaults to 50
            // here, against 75 on the main leg.
            double dfevB = (double)Utils.getJointParameter(m_joint, "VertEdgeDist", Utils.getUnitDependentValue(m_joint, 50, 50.8));
            double dfvt = (double)Utils.getJointParameter(m_joint, "VertDistToFirstGr", Utils.getUnitDependentValue(m_joint, 50, 50.8));
            double dfsvL = (double)Utils.getJointParameter(m_joint, "SecHorizSpacing", Utils.getUnitDependentValue(m_joint, 75, 76.2));
            int nNbColsFirstGroup = (int)Utils.getJointParameter(m_joint, "VertNoBoltsGr1", 3);
            // The one-less stagger on the secondary leg drops one bolt from the first vertical
            // group.
            if (m_nBoltStagger == (int)eStaggerType.eOneLessOnSec)
            {
                --nNbColsFirstGroup;
            }
            double dfsv = (double)Utils.getJointParameter(m_joint, "VertSpacingGr1", Utils.getUnitDependentValue(m_joint, 75, 76.2));

            int nNbCols2ndGroup = (int)Utils.getJointParameter(m_joint, "VertNoBoltsGr2", 0);
            double dfsv2ndGr = (double)Utils.getJointParameter(m_joint, "VertSpacingGr2", Utils.getUnitDependentValue(m_joint, 75, 76.2));

            double dfevT = (double)Utils.getJointParameter(m_joint, "VertEndDist", Utils.getUnitDependentValue(m_joint, 50, 50.8));
            ehR = m_dfLegLengthOnSec - ehL - dfsvL * (nNbRows - 1);

            int nSecBeamSlottedParts = (int)Utils.getJointParameter(m_joint, "SecSlottedParts", 0);
            int nSecSlotDirection = (int)Utils.getJointParameter(m_joint, "SecSlotDirection", 0);
            double dfSecSlotOffset = (double)Utils.getJointParameter(m_joint, "SecSlotOffset", 0.0);
            double dfSecSlotLength = (double)Utils.getJointParameter(m_joint, "SecSlotLength", Utils.getUnitDependentValue(m_joint, 50, 50.8));

            BoltPattern = new RectangularBoltPattern(m_DesignSystem, nNbCols2ndGroup + nNbColsFirstGroup, nNbRows, dfDiameter, 2);
            BoltPattern.evT = dfevB;
            for (int i = 1; i < nNbColsFirstGroup; ++i)
                BoltPattern.IntermedDistRows[i] = dfsv;
            if (nNbCols2ndGroup > 0)
            {
                BoltPattern.IntermedDistRows[nNbColsFirstGroup] = dfvt;
                for (int i = 1; i < nNbCols2ndGroup; ++i)
                {
                    BoltPattern.IntermedDistRows[nNbColsFirstGroup + i] = dfsv2ndGr;
                }
            }
            BoltPattern.IntermedDistRows[nNbColsFirstGroup + nNbCols2ndGroup] = dfevT;
            BoltPattern.ehL = ehL;
            for (int i = 1; i < nNbRows; ++i)
                BoltPattern.IntermedDistCols[i] = dfsvL;
            BoltPattern.IntermedDistCols[nNbRows] = ehR;
            for (int i = 0; i < 2; ++i)
            {
                if ((i == 0 && (nSecBeamSlottedParts == 2 || nSecBeamSlottedParts == 3))
                    || (i == 1 && (nSecBeamSlottedParts == 1 || nSecBeamSlottedParts == 3)))
                {
                    if (nSecSlotDirection == (int)eSlotDirection.eHoriz)
                    {
                        BoltPattern.Hole.HorizLength[i] = dfSecSlotLength;//lenca
                        BoltPattern.Hole.VertLength[i] = dfDiameter + m_dfHoleTolerance;//le
                        BoltPattern.Hole.HorizOffset[i] = dfSecSlotOffset;
                        BoltPattern.Hole.VertOffset[i] = 0;
                    }
                    else
                    {
                        BoltPattern.Hole.HorizLength[i] = dfDiameter + m_dfHoleTolerance;
                        BoltPattern.Hole.VertLength[i] = dfSecSlotLength;
                        BoltPattern.Hole.HorizOffset[i] = 0;
                        BoltPattern.Hole.VertOffset[i] = dfSecSlotOffset;
                    }
                }
                else
                {
                    BoltPattern.Hole.HorizLength[i] = dfDiameter + m_dfHoleTolerance;//le
                    BoltPattern.Hole.VertLength[i] = dfDiameter + m_dfHoleTolerance; //le
                    BoltPattern.Hole.HorizOffset[i] = 0;
                    BoltPattern.Hole.VertOffset[i] = 0;
                }
            }

            int nWelded = (int)Utils.getJointParameter(m_joint, "WeldedAt", 0);
            // A welded secondary leg (WeldedAt 2 or 3) gets zero bolt counts.
            if (nWelded == 2 || nWelded == 3)
            {
                BoltPattern.nv = 0;
                BoltPattern.nh = 0;
            }
        }
        private void getAngleData()
        {
            // Called from setDefaultValues and verifySituation4Presize. The defaults depend on the
            // joint units.
            m_dfLegLengthOnMain = (double)Utils.getJointParameter(m_joint, "MainLegLength", (double)Utils.getUnitDependentValue(m_joint, 75, 76.2));
            m_dfLegLengthOnSec = (double)Utils.getJointParameter(m_joint, "SecLegLength", (double)Utils.getUnitDependentValue(m_joint, 75, 76.2));
            m_dfAngleThickness = (double)Utils.getJointParameter(m_joint, "AngleThickness", (double)Utils.getUnitDependentValue(m_joint, 10, 12.7));
        }
        private void computeAngleLength()
        {
            m_dfAngleLength = (double)Utils.getJointParameter(m_joint, "AngleLength", (double)0);
            int nWelded = (int)Utils.getJointParameter(m_joint, "WeldedAt", 0);
            // A stored AngleLength is used only when it is positive and WeldedAt is eBothLegs.
            // Otherwise the length is computed from the vertical bolt layout.
            if (m_dfAngleLength < 1e-06 || nWelded != (int)eAngleWeldedAt.eBothLegs)
            {

                double dfevT = (double)Utils.getJointParameter(m_joint, "VertEdgeDist", (double)Utils.getUnitDependentValue(m_joint, 50, 50.8));
                double dfvt = (double)Utils.getJointParameter(m_joint, "VertDistToFirstGr", (double)Utils.getUnitDependentValue(m_joint, 75, 76.2));
                int nNbColsFirstGroup = (int)Utils.getJointParameter(m_joint, "VertNoBoltsGr1", 3);
                double dfsv = (double)Utils.getJointParameter(m_joint, "VertSpacingGr1", (double)Utils.getUnitDependentValue(m_joint, 75, 76.2));

                int nNbCols2ndGroup = (int)Utils.getJointParameter(m_joint, "VertNoBoltsGr2", 0);
                double dfsv2ndGr = (double)Utils.getJointParameter(m_joint, "VertSpacingGr2", (double)Utils.getUnitDependentValue(m_joint, 75, 76.2));

                double dfevB = (double)Utils.getJointParameter(m_joint, "VertEndDist", (double)Utils.getUnitDependentValue(m_joint, 50, 50.8));


                // Three bolts at 75 with edge and end distances of 50 give 50 + 150 + 50 = 250. A
                // second group adds its spacings plus the gap to it.
                m_dfAngleLength = dfevB;
                if (nNbColsFirstGroup > 0)
                {
                    m_dfAngleLength += (nNbColsFirstGroup - 1) * dfsv + dfevT;
                }
                if (nNbCols2ndGroup > 0)
                {
                    m_dfAngleLength += (nNbCols2ndGroup - 1) * dfsv2ndGr + dfvt;
                }
                // A gauge stagger adds half a spacing per non-empty group, so the 250 example
                // becomes 287.5.
                if (m_nBoltStagger == (int)eStaggerType.e100mmGauge || m_nBoltStagger == (int)eStaggerType.e150mmGauge)
                {
                    if (nNbColsFirstGroup > 0)
                    {
                        m_dfAngleLength += dfsv / 2;
                    }
                    if (nNbCols2ndGroup > 0)
                    {
                        m_dfAngleLength += dfsv2ndGr / 2;
                    }
                }
            }
        }
        private void computeCopeData()
        {
            IBeam mainBeam = (IBeam)m_joint.InputObjects[0];
            IBeam secBeam = (IBeam)m_joint.InputObjects[1];
            // Both modelers come from the secondary beam, one for its full body and one for its
            // body after cuts. Comparing where the same line meets each body gives how much
            // material the copes removed.
            IAstModeler mainBeamModeler = secBeam.getAstModeler(eBodyContext.ebcPartFull);
            IAstModeler astModeler = secBeam.getAstModeler(eBodyContext.ebcPartCut);
            ICS3d CutCS = null;
            ICS3d mainBeamCS = null;
            ICS3d CS;
            eBeamEnd eShorteningEnd = default(eBeamEnd);
            eBeamEnd eCutEnd = default(eBeamEnd);
            DSCGEOMCOMLib.plane pInclined = new DSCGEOMCOMLib.planeClass();
            DSCGEOMCOMLib.plane pNormalTop = new DSCGEOMCOMLib.planeClass();
            DSCGEOMCOMLib.plane pNormalSide = new DSCGEOMCOMLib.planeClass();
            IVector3d CSOri_normal, CSBeam_normal, vDirection;
            IVector3d XAxis = secBeam.PhysicalCSStart.XAxis;
            vDirection = secBeam.PhysicalCSStart.XAxis;
            CSOri_normal = secBeam.PhysicalCSStart.XAxis;
            CS = secBeam.PhysicalCSStart;
            // Finds the secondary end cut against the main beam. A shortening feature at that end
            // then supplies the end-plane normal and system.
            secBeam.getCutOuterCS(true, mainBeam, ref CutCS, ref mainBeamCS, ref eShorteningEnd, ref eCutEnd, true);
            int k = 0;

            for (k = 0; k < secBeam.getFeatures().Count; k++)
            {
                if (secBeam.getFeatures()[k].Type == eFeatureType.efcBeamShortening)
                {
                    if (((IBeamShortening)secBeam.getFeatures()[k]).BeamEnd == eShorteningEnd)
                    {
                        CSOri_normal = ((IBeamShortening)secBeam.getFeatures()[k]).Normal;
                        CS = ((IBeamShortening)secBeam.getFeatures()[k]).cs;
                    }
                }
            }
            // For a cut at the end, both vectors are reversed. This flips the direction of
            // projection onto the inclined plane and of the small origin shift below.
            if (eShorteningEnd == eBeamEnd.eEnd)
            {
                vDirection.Multiply(-1);
                XAxis.Multiply(-1);
            }

            //The inclined pointed origin of the coped beam
            IPoint3d beamOrigin = CS.Origin;
            // The origin is shifted by 0.001 against XAxis before the inclined plane is built
            // through it.
            XAxis.Multiply(-.001);

            //Add the offset to the z value to not get a 3d point
            beamOrigin.Add(XAxis);

            // Three planes: the inclined end plane, a plane normal to the beam axis, and one
            // normal to its Z axis. Distances are projected onto the latter two to separate cope
            // depth from cope length.
            pInclined.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)beamOrigin, (DSCGEOMCOMLib.Vector3d)CSOri_normal);
            pNormalTop.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)secBeam.PhysicalCSMid.Origin, (DSCGEOMCOMLib.Vector3d)secBeam.PhysicalCSMid.XAxis);
            pNormalSide.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)secBeam.PhysicalCSMid.Origin, (DSCGEOMCOMLib.Vector3d)secBeam.PhysicalCSMid.ZAxis);
            IPoint3d ptIntersection = secBeam.PhysicalCSMid.Origin;
            string strBeamType = Utils.getBeamType(secBeam);
            IVector3d xVector = null;
            // For W, C and U profiles, the start point moves to the flange reference axis before
            // it is projected onto the end plane.
            if (strBeamType == "W" || strBeamType == "C" || strBeamType == "U")
            {
                secBeam.getRefAxisWCS(eProfRefAxis.epraFlange, ref ptIntersection, ref xVector);
            }
            ptIntersection.Project((IPlane)pInclined, vDirection);

            DSCGEOMCOMLib.Line3d lnSide = new DSCGEOMCOMLib.Line3dClass();
            DSCGEOMCOMLib.Line3d lnTop = new DSCGEOMCOMLib.Line3dClass();
            CSBeam_normal = secBeam.PhysicalCSMid.ZAxis;
            CSBeam_normal.Project((IPlane)pInclined);
            // lnSide, through the projected point, and lnTop, through the beam centre, both run
            // along the beam Z axis projected into the end plane.
            lnSide.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)ptIntersection, (DSCGEOMCOMLib.Vector3d)CSBeam_normal);
            lnTop.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)secBeam.PhysicalCSMid.Origin, (DSCGEOMCOMLib.Vector3d)CSBeam_normal);
            IPoint3dArray pAstCont = mainBeamModeler.intersectWithLine((ILine3d)lnTop);
            IPoint3dArray pCutCont = astModeler.intersectWithLine((ILine3d)lnSide);
            for (int i = 0; i < pAstCont.Count; ++i) pAstCont[i].Project((IPlane)pInclined, vDirection);
            // Depths need hits on both bodies. The remaining height is the distance between the
            // first and last cut-body hits. After sorting, the first hits give the top cope depth
            // and the last the bottom, each measured in the plane normal to the beam axis.
            if (pCutCont.Count > 0 && pAstCont.Count > 0)
            {
                m_dfSecBeamMinHeight = pCutCont[0].DistanceTo(pCutCont[pCutCont.Count - 1]);
                Utils.SortPoints(ref pCutCont, CSBeam_normal);
                Utils.SortPoints(ref pAstCont, CSBeam_normal);
                CSBeam_normal = pAstCont[0].Subtract(pCutCont[0]);
                CSBeam_normal.Project((IPlane)pNormalTop);
                m_dfTopCopeDepth = CSBeam_normal.Length;
                CSBeam_normal = pAstCont[pAstCont.Count - 1].Subtract(pCutCont[pCutCont.Count - 1]);
                CSBeam_normal.Project((IPlane)pNormalTop);
                m_dfBottomCopeDepth = CSBeam_normal.Length;
            }
            // Lengths: from each outermost full-body hit, a line along the beam finds the nearest
            // cut-body face, and that distance in the side plane is the cope length.
            if (pAstCont.Count > 0)
            {
                lnTop.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)pAstCont[0], (DSCGEOMCOMLib.Vector3d)vDirection);
                IPoint3dArray pCutContLength = astModeler.intersectWithLine((ILine3d)lnTop);
                if (pCutContLength.Count > 0)
                {
                    Utils.SortPoints(ref pCutContLength, vDirection);
                    CSBeam_normal = pCutContLength[0].Subtract(pAstCont[0]);
                    CSBeam_normal.Project((IPlane)pNormalSide);
                    m_dfTopCopeLength = CSBeam_normal.Length;
                }
                lnTop.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)pAstCont[pAstCont.Count - 1], (DSCGEOMCOMLib.Vector3d)vDirection);
                IPoint3dArray pCutContLength2 = astModeler.intersectWithLine((ILine3d)lnTop);
                if (pCutContLength2.Count > 0)
                {
                    Utils.SortPoints(ref pCutContLength2, vDirection);
                    CSBeam_normal = pCutContLength2[0].Subtract(pAstCont[pAstCont.Count - 1]);
                    CSBeam_normal.Project((IPlane)pNormalSide);
                    m_dfBottomCopeLength = CSBeam_normal.Length;
                }
            }
            // When TopDir4CopeIsSameAsZAxisBeam is 0, the top and bottom results are swapped.
            if ((int)Utils.getJointParameter(m_joint, "TopDir4CopeIsSameAsZAxisBeam", 1) == 0)
            {
                double dfAux;
                dfAux = m_dfBottomCopeLength;
                m_dfBottomCopeLength = m_dfTopCopeLength;
                m_dfTopCopeLength = dfAux;
                dfAux = m_dfBottomCopeDepth;
                m_dfBottomCopeDepth = m_dfTopCopeDepth;
                m_dfTopCopeDepth = dfAux;
            }
        }
        private void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName)
        {
            string strWeldElectrode;
            int nNAStandard, nThreadCondition, forceType, nReportFormat;
            // Configuration defaults come first, and each is then overridden by the joint's module
            // data of the same meaning.
            Utils.getConfigurationData(out strWeldElectrode, out nNAStandard, out m_nDefaultUniformLoad, out forceType, out nReportFormat, out m_nBoltCheckMethod);
            nNAStandard = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultNAStandard", nNAStandard);
            m_nDefaultUniformLoad = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultUniformLoad", m_nDefaultUniformLoad);
            forceType = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "UFLType", forceType);
            strWeldElectrode = (string)Utils.getJointNSAModuleSpecificData(m_joint, this, "WeldElectrode", strWeldElectrode);
            // The thread condition has no configuration default and falls back to 0.
            nThreadCondition = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", 0);
            m_nBoltCheckMethod = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltCheckMethod", m_nBoltCheckMethod);
            int nDetailedReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
            if (nThreadCondition == 0)
                m_BoltThreadCondition = eBoltThreadCondition.N;
            else
                m_BoltThreadCondition = eBoltThreadCondition.X;
            if (nNAStandard == 0)
                m_NAStandard = NAStandard.LRFD;
            else
                m_NAStandard = NAStandard.ASD;
            if (nDetailedReportFormat == 0)
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
            else
                m_DetailedReportFormat = eDetailedReportFormat.HTML;

            // Metric unless Utils.getDesignSystem reports otherwise for the joint.
            m_DesignSystem = DesignSystem.Metric;
            Utils.getDesignSystem(m_joint, ref m_DesignSystem);

            m_dfFEXX = Utils.getFEXXValue(strWeldElectrode);
            int autoValues = 1;
            autoValues = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "AutomaticValues", autoValues);

            double dfV2R;
            double dfMR;
            // The uniform load efforts are computed on every call, even when loading cases replace
            // them as design forces.
            Utils.getBeamUniformLoadEffort((IStraightBeam)m_joint.InputObjects[0], (IStraightBeam)m_joint.InputObjects[1], m_NAStandard, out m_dfTRPlastic, out m_dfTRElastic, out m_dfVR, out dfV2R, out dfMR);
            // AutomaticValues 1, the default, gives one unnamed case with zero axial force and a
            // computed shear.
            if (autoValues == 1)
            {
                bShowLoadCaseName = false;
                m_dfV = new double[1];
                m_dfP = new double[1];
                m_dfP_proj = new double[1];
                m_dfV_proj = new double[1];
                m_sCaseName = new string[1];
                // DefaultUniformLoad 0 uses m_dfVR. Otherwise UFLType 0 picks the plastic effort
                // and any other value the elastic one.
                if (m_nDefaultUniformLoad == 0)
                    m_dfV[0] = m_dfVR;
                else
                    if (forceType == 0)
                        m_dfV[0] = m_dfTRPlastic;
                    else
                        m_dfV[0] = m_dfTRElastic;
                m_dfP[0] = 0;
            }
            else
            {
                bShowLoadCaseName = true;
                double[] foo1;
                // Otherwise, the loading cases fill m_dfP, m_dfV and the case names, and the
                // projected arrays are sized to match. A single case whose name starts with
                // SimpleMax gets no heading.
                Utils.computeTheEfforts(m_joint, (IJointLoadingCases)m_joint.GetJointNSAModuleLoadingCases(this), m_joint.UseDetailedTorsors, out foo1, out m_dfP, out m_dfV, out m_sCaseName, 1);
                m_dfP_proj = new double[m_sCaseName.Length];
                m_dfV_proj = new double[m_sCaseName.Length];
                if (m_sCaseName.Length == 1 && m_sCaseName[0].StartsWith("SimpleMax"))
                    bShowLoadCaseName = false;
            }
            double dfVProj, dfAux2, dfPProj, dfAux1, dfAux3, dfAux4;
            int i;
            // Projects each case's forces at the main beam. The projected values drive the main
            // bolts, angles, beam, coped web and axial checks.
            for (i = 0; i < m_sCaseName.Length; ++i)
            {
                Utils.getCombinedForcesDataAtMain((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1],
                null, m_dfP[i], m_dfV[i], 0, 0, out dfPProj, out dfVProj, out dfAux1, out dfAux2, out dfAux3, out dfAux4);
                m_dfP_proj[i] = dfPProj;
                m_dfV_proj[i] = dfVProj;
            }
            getAngleData();
            m_MainBeamMaterial = new Material(((IEqualPartObject)m_joint.InputObjects[0]).Material.ToString());
            m_SecBeamMaterial = new Material(((IEqualPartObject)m_joint.InputObjects[1]).Material.ToString());
            // When checking, the angle material is read from the first created part whose role is
            // FoldedCleat#1 or FoldedCleat#2. It falls back to ASTMA36 when no such part exists.
            if (bUsedForChecking)
            {
                string strAngleMaterial = "ASTMA36";
                for (int i1 = 0; i1 < m_joint.CreatedObjects.Count; ++i1)
                {
                    if (((IRole)m_joint.CreatedObjects[i1].RoleObject).Name.ToString() == "FoldedCleat#1" || ((IRole)m_joint.CreatedObjects[i1].RoleObject).Name.ToString() == "FoldedCleat#2")
                    {
                        strAngleMaterial = ((IEqualPartObject)m_joint.CreatedObjects[i1]).Material.ToString();
                        break;
                    }
                }
                m_AngleMaterial = new Material(strAngleMaterial);
            }
            else
            {
                m_AngleMaterial = new Material(Utils.getDefaultSTR("C200_Material"));

            }
            // These last four feed the bolt patterns and the cope sizing that the callers run
            // next.
            m_dfHoleTolerance = Utils.getDefaultDBL("C401_HoleTolerance");
            m_dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter"));
            m_nBoltStagger = (int)Utils.getJointParameter(m_joint, "BoltsStagger", 0);
            m_dfCutBack = (double)Utils.getJointParameter(m_joint, "CutBack", Utils.getUnitDependentValue(m_joint, 10, 12.7));
        }
        private void computeCopeData4Presize()
        {
            double dfMainBeamHeight = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.epcdHeight);
            double dfMainBeamFlangeWidth = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.epcdFlangeWidth);
            double dfMainBeamWebThickness = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.epcdWebThickness);
            double dfMainBeamFlangeThickness = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.epcdFlangeThickness);
            double dfSecBeamWebHeight = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.epcdHeight);
            double dfSecBeamFlangeThickness = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.epcdFlangeThickness);
            double dfSecBeamClearDepth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.epcdClearDepth);
            double dfSecBeamFlangeWidth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.epcdFlangeWidth);

            // Cope sizes from parameters, defaulting to length 5 and depth 10, are then adjusted
            // by their reference settings.
            m_dfTopCopeLength = (double)Utils.getJointParameter(m_joint, "TopCopeLength", 5.0);
            m_dfTopCopeDepth = (double)Utils.getJointParameter(m_joint, "TopCopeDepth", 10.0);
            m_dfBottomCopeLength = (double)Utils.getJointParameter(m_joint, "BottomCopeLength", 5.0);
            m_dfBottomCopeDepth = (double)Utils.getJointParameter(m_joint, "BottomCopeDepth", 10.0);

            int nTopLengthSetting = (int)Utils.getJointParameter(m_joint, "TopCopeSetting4Length", (int)eSetting.eLeftCenterline);
            int nTopDepthSetting = (int)Utils.getJointParameter(m_joint, "TopCopeSetting4Depth", (int)eSetting.eLeftCenterline);
            int nBottomLengthSetting = (int)Utils.getJointParameter(m_joint, "BottomCopeSetting4Length", (int)eSetting.eLeftCenterline);
            int nBottomDepthSetting = (int)Utils.getJointParameter(m_joint, "BottomCopeSetting4Depth", (int)eSetting.eLeftCenterline);
            bool bRotatedOriginal, bRotated;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bRotatedOriginal, true);
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[1], (IBeam)m_joint.InputObjects[0], out bRotated, true);
            // LeftCenterline adds half of (main flange width minus web) less the cut back;
            // RightCenterline subtracts half the web plus the cut back. A flange of 200, web 10
            // and cut back 10 turn 5 into 90 or into −10, and −10 is later clamped to 0.
            switch (nTopLengthSetting)
            {
                case (int)eSetting.eLeftCenterline:
                    m_dfTopCopeLength += (dfMainBeamFlangeWidth - dfMainBeamWebThickness) / 2 - m_dfCutBack;
                    break;
                case (int)eSetting.eRightCenterline:
                    m_dfTopCopeLength -= dfMainBeamWebThickness / 2 + m_dfCutBack;
                    break;
            }
            switch (nBottomLengthSetting)
            {
                case (int)eSetting.eLeftCenterline:
                    m_dfBottomCopeLength += (dfMainBeamFlangeWidth - dfMainBeamWebThickness) / 2 - m_dfCutBack;
                    break;
                case (int)eSetting.eRightCenterline:
                    m_dfBottomCopeLength -= dfMainBeamWebThickness / 2 + m_dfCutBack;
                    break;
            }
            IVector3d vAngleTopDir, vAngleNorm, vAngleSideDir;
            getAngleDirections((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out vAngleTopDir, out vAngleNorm, out vAngleSideDir);
            double dfVerticalMiddleOffset = Utils.getVerticalMiddleOffset((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], vAngleTopDir);
            // Depth adjustments apply only when both rotation tests are true. FlangeFaceBeamCL
            // subtracts half the height difference and the vertical middle offset, LeftCenterline
            // also adds the main flange thickness, and NoOffset sets the depth to the secondary
            // flange thickness plus clear depth. Heights 500 and 400 with zero offset turn 10 into
            // −40, later clamped to 0.
            if (bRotatedOriginal)
            {
                if (!bRotatedOriginal || bRotated)
                {
                    switch (nTopDepthSetting)
                    {
                        case (int)eSetting.eFlangeFaceBeamCL:
                            m_dfTopCopeDepth += -(dfMainBeamHeight - dfSecBeamWebHeight) / 2 - dfVerticalMiddleOffset;
                            break;
                        case (int)eSetting.eLeftCenterline:
                            m_dfTopCopeDepth += -(dfMainBeamHeight - dfSecBeamWebHeight) / 2 + dfMainBeamFlangeThickness - dfVerticalMiddleOffset;
                            break;
                        case (int)eSetting.eNoOffset:
                            m_dfTopCopeDepth = dfSecBeamFlangeThickness + dfSecBeamClearDepth;
                            break;
                    }
                }
            }
            if (bRotatedOriginal)
            {
                if (!bRotatedOriginal || bRotated)
                {
                    switch (nBottomDepthSetting)
                    {
                        case (int)eSetting.eFlangeFaceBeamCL:
                            // The bottom depth mirrors the top depth, but adds the vertical middle
                            // offset instead of subtracting it.
                            m_dfBottomCopeDepth += -(dfMainBeamHeight - dfSecBeamWebHeight) / 2 + dfVerticalMiddleOffset;
                            break;
                        case (int)eSetting.eLeftCenterline:
                            m_dfBottomCopeDepth += -(dfMainBeamHeight - dfSecBeamWebHeight) / 2 + dfMainBeamFlangeThickness + dfVerticalMiddleOffset;
                            break;
                        case (int)eSetting.eNoOffset:
                            m_dfBottomCopeDepth = dfSecBeamFlangeThickness + dfSecBeamClearDepth;
                            break;
                    }
                }
            }

            int nTopCope = (int)Utils.getJointParameter(m_joint, "TopCope", (int)eCopes.eNoCope);
            int nBottomCope = (int)Utils.getJointParameter(m_joint, "BottomCope", (int)eCopes.eNoCope);
            // Unless both rotation tests hold, NoCope zeroes that cope. Any cope type other than
            // NoCope or CopeLength zeroes it in every case.
            if (!bRotatedOriginal || (bRotatedOriginal && !bRotated))
            {
                if (nTopCope == (int)eCopes.eNoCope)
                {
                    m_dfTopCopeLength = 0;
                    m_dfTopCopeDepth = 0;
                }
                if (nBottomCope == (int)eCopes.eNoCope)
                {
                    m_dfBottomCopeLength = 0;
                    m_dfBottomCopeDepth = 0;
                }
            }
            if (nTopCope != (int)eCopes.eNoCope && nTopCope != (int)eCopes.eCopeLength)
            {
                m_dfTopCopeLength = 0;
                m_dfTopCopeDepth = 0;
            }
            if (nBottomCope != (int)eCopes.eNoCope && nBottomCope != (int)eCopes.eCopeLength)
            {
                m_dfBottomCopeLength = 0;
                m_dfBottomCopeDepth = 0;
            }
            // Negative sizes left by the adjustments are clamped to 0.
            if (m_dfTopCopeLength < 0)
            {
                m_dfTopCopeLength = 0;
            }
            if (m_dfTopCopeDepth < 0)
            {
                m_dfTopCopeDepth = 0;
            }
            if (m_dfBottomCopeLength < 0)
            {
                m_dfBottomCopeLength = 0;
            }
            if (m_dfBottomCopeDepth < 0)
            {
                m_dfBottomCopeDepth = 0;
            }
            // Horizontal alignment stretches a real cope across the skew to L / sin a + half the
            // secondary flange width × cot a. A length of 90 at 60° with a 150 flange gives 103.9
            // + 43.3 = 147.2.
            int nCopeAlignment = (int)Utils.getJointParameter(m_joint, "CopeAlignment", 0);
            if (nCopeAlignment == (int)eCopeAlignment.eHoriz)
            {
                double dfAngleLeft = 0;
                double dfAngleRight = 0;
                double dfAngle = getAngles(out dfAngleLeft, out dfAngleRight);
                if (m_dfTopCopeLength > 1e-06 && m_dfTopCopeDepth > 1e-06)
                    m_dfTopCopeLength = m_dfTopCopeLength * (1 / System.Math.Sin(dfAngle)) + dfSecBeamFlangeWidth / 2 * (1 / System.Math.Tan(dfAngle));
                if (m_dfBottomCopeLength > 1e-06 && m_dfBottomCopeDepth > 1e-06)
                    m_dfBottomCopeLength = m_dfBottomCopeLength * (1 / System.Math.Sin(dfAngle)) + dfSecBeamFlangeWidth / 2 * (1 / System.Math.Tan(dfAngle));
            }
            // Height left for the beam check after both copes.
            m_dfSecBeamMinHeight = dfSecBeamWebHeight - m_dfTopCopeDepth - m_dfBottomCopeDepth;
        }
        private void getAngleDirections(IBeam mainBeam, IBeam secBeam, out IVector3d vAngleTopDir, out IVector3d vAngleNorm, out IVector3d vAngleSideDir)
        {
            // Builds a local system at the covering cut system's origin. Only vAngleTopDir is used
            // by computeCopeData4Presize.
            vAngleTopDir = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            vAngleNorm = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            vAngleSideDir = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            DSCGEOMCOMLib.Vector3d zAxis = new DSCGEOMCOMLib.Vector3dClass();
            zAxis.Create(0, 0, 1);
            ICS3d localCs = (ICS3d)new DSCGEOMCOMLib.CS3dClass();
            IVector3d xAxis;
            IVector3d yAxis = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            IVector3d zAxis1 = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            IPoint3d pointMainBeamStart = mainBeam.StartPoint;
            IPoint3d pointMainBeamEnd = mainBeam.EndPoint;
            ICS3d coveringCS = null;
            ICS3d underlyingCS = null;
            eBeamEnd eCoveringEnd = default(eBeamEnd);
            eBeamEnd eUnderlyingEnd = default(eBeamEnd);
            // For a sloped main beam, X runs from its lowest to its highest end and Z is the
            // reversed covering Z axis.
            if (!Utils.Equals(pointMainBeamStart.z, pointMainBeamEnd.z))
            {
                IPoint3d ptHighest, ptLowest;
                Utils.getHighestPt(pointMainBeamStart, pointMainBeamEnd, (IVector3d)zAxis, out ptHighest);
                zAxis.Multiply(-1);
                Utils.getHighestPt(pointMainBeamStart, pointMainBeamEnd, (IVector3d)zAxis, out ptLowest);
                zAxis.Multiply(-1);
                xAxis = ptHighest.Subtract(ptLowest);
                secBeam.getCutOuterCS(true, mainBeam, ref coveringCS, ref underlyingCS, ref eCoveringEnd, ref eUnderlyingEnd, true);
                zAxis1 = coveringCS.ZAxis;
                zAxis1.Multiply(-1);
            }
            else
            {
                // For a level main beam, X runs along it. When the reversed covering Z is not
                // parallel to global Z, X becomes global Z crossed with it, and X is then negated.
                xAxis = pointMainBeamEnd.Subtract(pointMainBeamStart);
                bool bMainBeamRotated = false;
                Utils.isMainBeamRotated(mainBeam, secBeam, out bMainBeamRotated, true);
                if (bMainBeamRotated)
                {
                    zAxis1 = mainBeam.PhysicalCSStart.YAxis;
                }
                else
                {
                    zAxis1 = mainBeam.PhysicalCSStart.ZAxis;
                }
                secBeam.getCutOuterCS(true, mainBeam, ref coveringCS, ref underlyingCS, ref eCoveringEnd, ref eUnderlyingEnd, true);
                zAxis1 = coveringCS.ZAxis;
                zAxis1.Multiply(-1);
                bool bParallel = ((IVector3d)zAxis).IsParallelWith(zAxis1);
                if (!bParallel)
                {
                    xAxis = ((IVector3d)zAxis).CrossProduct(zAxis1);
                }
                xAxis.Multiply(-1);
            }

            // Y is Z crossed with X, completing the system.
            yAxis = zAxis1.CrossProduct(xAxis);
            localCs.Origin = coveringCS.Origin;
            localCs.XAxis = xAxis;
            localCs.YAxis = yAxis;
            localCs.ZAxis = zAxis1;
            bool bRotate = false;
            // The system is turned −90° about its Z axis when the rotation test of the secondary
            // against the main beam is true.
            Utils.isMainBeamRotated(secBeam, mainBeam, out bRotate, true);
            if (bRotate)
            {
                localCs.RotateCSAroundZ(-Math.PI / 2);
            }
            // The three results are set from the final local axes.
            vAngleTopDir.setFrom(localCs.XAxis);
            vAngleNorm.setFrom(localCs.ZAxis);
            vAngleSideDir.setFrom(localCs.YAxis);
        }
        private bool verifySituation4Presize(bool bMainBeamIsColumn)
        {
            // Tests the gauge values just written by setGaugeValues. The main leg must leave
            // enough edge distance beyond the last bolt column, and on a column the two legs plus
            // the secondary web must fit the available width.
            bool bFound = true;
            getAngleData();
            double dfAngleLeft, dfAngleRight;
            double dfAngle = getAngles(out dfAngleLeft, out dfAngleRight);
            m_dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter"));
            double dfSecBeamWebThickness = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.epcdWebThickness);
            double dfBoltHorizBackMark = (double)Utils.getJointParameter(m_joint, "MainHorizBackMark", (double)Utils.getUnitDependentValue(m_joint, 100, 101.6));
            if (1 == (int)Utils.getJointParameter(m_joint, "HorizSetOutMain", 1))
            {
                // Same back mark conversion as in getBoltPatternOnMainBeam.
                dfBoltHorizBackMark = 0.5 * (dfBoltHorizBackMark - dfSecBeamWebThickness * (1 / System.Math.Sin(dfAngle)));
            }
            int nNoBoltsHorizMain = (int)Utils.getJointParameter(m_joint, "NoBoltsMainHoriz", 1);
            double dfSvL = (double)Utils.getJointParameter(m_joint, "MainHorizSpacing", (double)Utils.getUnitDependentValue(m_joint, 50, 50.8));
            // A leg of 75, a back mark of 46 and one column leave 29.
            double dfHorLockLength = m_dfLegLengthOnMain - dfBoltHorizBackMark - dfSvL * (nNoBoltsHorizMain - 1);
            double dfHorLockLengthReqd;
            // The required distance is 1.75 d rounded up by Utils.roundValueUp with a step of 5
            // when the design system value is 0, and of 3.175 otherwise. A 22 bolt needs at least
            // 38.5, so the 29 above fails.
            if ((int)m_DesignSystem == 0)
            {
                dfHorLockLengthReqd = Utils.roundValueUp(1.75 * m_dfBoltDiameter, 5);
            }
            else
            {
                dfHorLockLengthReqd = Utils.roundValueUp(1.75 * m_dfBoltDiameter, 3.175);
            }
            if (dfHorLockLengthReqd > dfHorLockLength && !Utils.Equals(dfHorLockLength, dfHorLockLengthReqd))
                bFound = false;
            // On a column, the available width is H − 2 tf when the column is rotated and W
            // otherwise. It must reach 2 × leg + web: 2 × 90 + 8 = 188 fits a 200 flange.
            if (bMainBeamIsColumn)
            {
                double dfHorLockLengthBeam;
                bool bRotated;
                Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bRotated, true);
                ProfileData pfData = new ProfileData();
                Utils.setProfileData((IBeam)m_joint.InputObjects[0], ref pfData);
                if (bRotated)
                    dfHorLockLengthBeam = pfData.H - 2 * pfData.tf;
                else
                    dfHorLockLengthBeam = pfData.W;
                if (dfHorLockLengthBeam < 2 * m_dfLegLengthOnMain + dfSecBeamWebThickness && !Utils.Equals(dfHorLockLengthBeam, 2 * m_dfLegLengthOnMain + dfSecBeamWebThickness))
                    bFound = false;
            }
            return bFound;
        }
        private void setGaugeValues(int nGaugeType, bool bColumnBeamSitation)
        {
            string MainProfileName, SecProfileName;
            int nWeldedAt, nForceType, nNbGaugeLinesMainBeam, nNbBoltsMainHoriz, nNbBoltsSecBeamHoriz;
            double dfHorizBackMarkOnMain, dfHorizBackMarkOnSecondary, dfMainHorizSpacing, dfSecHorizSpacing;

            // Reads the gauge set for the type: profile names, gauge line count, welding, force
            // type, back marks, bolt counts and spacings.
            Utils.GetGaugeValues4ClipAngles(nGaugeType, out MainProfileName, out SecProfileName, out nNbGaugeLinesMainBeam, out nWeldedAt, out nForceType,
                out dfHorizBackMarkOnMain, out dfHorizBackMarkOnSecondary, out nNbBoltsMainHoriz, out nNbBoltsSecBeamHoriz, out dfMainHorizSpacing, out dfSecHorizSpacing);

            // WeldedAt is overwritten by the gauge set, which changes which checks the design
            // runs.
            m_joint.SetJointParam(nWeldedAt, "WeldedAt");
            bool bRotated;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bRotated, true);
            // For a linear force type on an unrotated column, the column's gauge line distance
            // replaces the back mark when it is positive. The horizontal bolt count is capped at
            // the number of gauge lines, and at 1 when there are none.
            if (nForceType == (int)eForceType.eLinear)
            {
                if (bColumnBeamSitation && !bRotated)
                {
                    double dfEntreAxe;
                    Utils.GetGaugeLinesDist((IBeam)m_joint.InputObjects[0], out dfEntreAxe, false);
                    if (dfEntreAxe > 0 && !Utils.Equals(dfEntreAxe, 0))
                    {
                        dfHorizBackMarkOnMain = dfEntreAxe;
                    }
                    int nNumber = Utils.getNumberOfGaugeLines((IBeam)m_joint.InputObjects[0]);
                    if (nNbBoltsMainHoriz > nNumber)
                    {
                        if (nNumber > 0)
                        {
                            nNbBoltsMainHoriz = nNumber;
                        }
                        else
                        {
                            nNbBoltsMainHoriz = 1;
                        }
                    }
                }
            }
            // Two angles keep the full back mark with HorizSetOutMain 1, which
            // getBoltPatternOnMainBeam later halves after removing the web. One angle stores half
            // the mark with set-out 0, so 140 becomes 70.
            int dfNbLigne = ((int)Utils.getJointParameter(m_joint, "NoAngles", 0) == (int)eNoAngles.eBoth ? 2 : 1);
            if (dfNbLigne == 2)
            {
                m_joint.SetJointParam(dfHorizBackMarkOnMain, "MainHorizBackMark");
                m_joint.SetJointParam(1, "HorizSetOutMain");
            }
            else
            {
                dfHorizBackMarkOnMain = dfHorizBackMarkOnMain * 0.5;
                m_joint.SetJointParam(dfHorizBackMarkOnMain, "MainHorizBackMark");
                m_joint.SetJointParam(0, "HorizSetOutMain");
            }
            m_joint.SetJointParam(dfHorizBackMarkOnSecondary, "SecHorizBackMark");
            m_joint.SetJointParam(0, "HorizSetOutSec");

            m_joint.SetJointParam(nNbBoltsMainHoriz, "NoBoltsMainHoriz");
            m_joint.SetJointParam(nNbBoltsSecBeamHoriz, "NoBoltsSecHoriz");
            m_joint.SetJointParam(dfMainHorizSpacing, "MainHorizSpacing");
            m_joint.SetJointParam(dfSecHorizSpacing, "SecHorizSpacing");
            // The angle profile is created from the two names, and its flange thickness becomes
            // AngleThickness.
            DSCPROFILESACCESSCOMLib.ProfType secProfType = new DSCPROFILESACCESSCOMLib.ProfTypeClass();
            secProfType.createProfType(MainProfileName, SecProfileName);
            m_dfAngleThickness = secProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.epcdFlangeThickness);
            m_joint.SetJointParam(m_dfAngleThickness, "AngleThickness");
            // With one gauge line on the main beam, the profile height goes to the main leg and
            // the flange width to the secondary leg; otherwise the two are swapped.
            if (1 == nNbGaugeLinesMainBeam)
            {
                m_joint.SetJointParam(secProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.epcdHeight), "MainLegLength");
                m_joint.SetJointParam(secProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.epcdFlangeWidth), "SecLegLength");
            }
            else
            {
                m_joint.SetJointParam(secProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.epcdFlangeWidth), "MainLegLength");
                m_joint.SetJointParam(secProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.epcdHeight), "SecLegLength");
            }
        }

        private void setConnectionCappacity(JointDesignReport Report)
        {
            // The summary goes into Chapter[0], the standard chapter that setInputBeamData adds
            // first.
            Report.Chapter[0].AddSection(Prompts.Instance["ConnectionCapacity_Title"]);
            // Only positive maxima get a line, each naming the chapter that produced it.
            if (Report.ConnectionCapacity.MaxP > 0 && !Utils.Equals(Report.ConnectionCapacity.MaxP, 0))
            {
                string strConnCapacity = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxP"], Report.ConnectionCapacity.MaxP, Report.ConnectionCapacity.ChapterNameForMaxP);
                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(strConnCapacity, ParagraphStatus.ejsOK);
            }
            if (Report.ConnectionCapacity.MaxV > 0 && !Utils.Equals(Report.ConnectionCapacity.MaxV, 0))
            {
                string strConnCapacity = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxV"], Report.ConnectionCapacity.MaxV, Report.ConnectionCapacity.ChapterNameForMaxV);
                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(strConnCapacity, ParagraphStatus.ejsOK);
            }
        }
        private void AddJointPicture(JointDesignReport Report)
        {
            // Loads the bitmap DLL as data only, to read the named bitmap resource from it.
            IntPtr handle = LoadLibraryEx("AstJointsAS51Bitmaps.dll", IntPtr.Zero, LOAD_LIBRARY_AS_DATAFILE);
            System.Drawing.Bitmap jointPict = System.Drawing.Bitmap.FromResource(handle, "CLIPANGLESKEWED");
            // The picture is saved under the output base name, as .jpg for RTF reports and .bmp
            // otherwise.
            string imageFile = m_joint.GetModuleOutputFileName(this);
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
            {
                imageFile += ".jpg";
                jointPict.Save(imageFile, System.Drawing.Imaging.ImageFormat.Jpeg);
            }
            else
            {
                imageFile += ".bmp";
                jointPict.Save(imageFile, System.Drawing.Imaging.ImageFormat.Bmp);
            }
            string strImageFile = "";
            // Only the file name after the last backslash is added to the report, since the
            // picture is saved beside the report files.
            string[] strSplittedName = imageFile.Split('\\');
            if (strSplittedName.Length - 1 > -1)
                strImageFile = strSplittedName[strSplittedName.Length - 1];
            if (strImageFile != null) Report.AddPicture(strImageFile);
            // The handle is released after the picture is saved and referenced.
            FreeLibrary(handle);
        }
        #endregion
    } //end
} //end
