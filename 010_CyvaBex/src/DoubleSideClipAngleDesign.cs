/*
 * Runs a COM-visible design engine for a double-sided clip angle joint. Input 0 is the main beam
 * and inputs 1 and 2 are the two secondary beams; each is joined to the main beam by angles, and
 * the joint is designed to LRFD or ASD. The host calls CheckJoint to verify the joint as modelled,
 * or PresizeJoint to pick gauges, bolt diameter and weld sizes. Both first call setDefaultValues,
 * which loads forces, materials and angle sizes into shared fields. They then build bolt patterns,
 * loop over load cases and both sides, run the strength checks, and write a short report and a
 * detailed report.
 */
namespace CyvaBex
{
    /// <summary>
    /// The fixed GUID and the ComVisible flag let the host create this engine through COM. The
    /// class implements the host's module and auto-connection interfaces, so the host decides when
    /// each public member is called.
    /// </summary>
    [System.Runtime.InteropServices.Guid("84E735BD-B1B4-425e-8FFB-B518BEF6B2A3"),
    System.Runtime.InteropServices.ComVisible(true)]
    public class DoubleSideClipAngleDesign : AstSTEELAUTOMATIONLib.INodeStressAppModule,
            AstSTEELAUTOMATIONLib.INodeStressAppAutoConnection
    {
        /// <summary>
        /// Host joint. It supplies the input beams, the created objects, joint parameters, units,
        /// module data and output file names. Almost every method here dereferences it, so the host
        /// must set Joint before it calls CheckJoint, PresizeJoint or any page method.
        /// </summary>
        private AstSTEELAUTOMATIONLib.StressModuleJoint m_joint;
        /// <summary>
        /// Formatter behind GenericString. It is created only in setInputBeamData, so any report
        /// text formatted through GenericString needs that method to have run earlier in the same
        /// pass.
        /// </summary>
        private UnitFormattableString               m_UnitFormattableString;
        /// <summary>
        /// Dialog objects whose window handles are handed to the host as rule pages. They are kept
        /// here so that FreeUserPages and FreeUserTorsorsPage can dispose them later.
        /// </summary>
        private NAStandardDlg m_pSettingsPage;
        private TorsorsDlg m_pTorsorsPage;
        private SimpleTorsorsDlg m_SimpleTorsorsPage;
        /// <summary>
        /// Plain value exposed through RecalculateSimpleMaxTorsor; nothing in this class reads it.
        /// </summary>
        private int m_nRecalculateSimpleMaxTorsor;
        /// <summary>
        /// Design standard and unit system. setDefaultValues reloads both on every check or
        /// presize, from configuration, module data and the joint.
        /// </summary>
        private NAStandard m_NAStandard;
        private DesignSystem m_DesignSystem;
        /// <summary>
        /// Thread condition handed to every bolt check. setDefaultValues sets it to N when the
        /// BoltThreadCondition module value is 0 and to X for any other value.
        /// </summary>
        private eBoltThreadCondition m_BoltThreadCondition;
        /// <summary>
        /// Decides whether the detailed report is written as RTF or HTML. Both setDefaultValues and
        /// GetLastReportFilename set it from the ReportFormat module value: 0 gives RTF and
        /// anything else gives HTML.
        /// </summary>
        private eDetailedReportFormat m_DetailedReportFormat;
        /// <summary>
        /// 0 = plastic
        /// 1 = elastic
        /// </summary>
        private int m_nBoltCheckMethod;
        /// <summary>
        /// Uniform-load reactions filled by Utils.getBeamUniformLoadEffort. setDefaultValues calls
        /// that method for secondary 1 and then for secondary 2, so after it returns these fields
        /// hold the secondary 2 values.
        /// </summary>
        private double m_dfTRPlastic;
        private double m_dfTRElastic;
        private double m_dfVR;
        /// <summary>
        /// Load case names per side. Index i in a name array lines up with index i of the V and P
        /// arrays for the same side. The main loops pair the two sides by index and stop at the
        /// shorter list.
        /// </summary>
        private string[] m_sCaseName1;
        private string[] m_sCaseName2;
        /// <summary>
        /// Shear (V) and axial (P) force per load case for secondary 1 (suffix 1) and secondary 2
        /// (suffix 2). They come either from the joint's load cases or from a single uniform-load
        /// value with P set to 0.
        /// </summary>
        private double[] m_dfV1;
        private double[] m_dfP1;
        private double[] m_dfV2;
        private double[] m_dfP2;
        /// <summary>
        /// Per-case forces after Utils.getCombinedForcesDataAtMain has projected them. Projected V
        /// drives the angle, beam and coped-web checks, and projected P drives the axial load
        /// check.
        /// </summary>
        private double[] m_dfV1_proj;
        private double[] m_dfP1_proj;
        private double[] m_dfV2_proj;
        private double[] m_dfP2_proj;
        /// <summary>
        /// Combined shear and axial force at the main face for each paired case. Only the main-face
        /// bolt check and its presizing read them. The arrays are sized to the shorter case list.
        /// </summary>
        private double[] m_dfV_combined;
        private double[] m_dfP_combined;
        /// <summary>
        /// Weld electrode strength used by checkWeldOnMain, checkWeldOnSec and presizeWeld.
        /// setDefaultValues sets it through Utils.getFEXXValue from the electrode name.
        /// </summary>
        private double m_dfFEXX;
        /// <summary>
        /// Source of the uniform load. Equal to UniformLoadType.BY_STANDARD selects m_dfVR; any
        /// other value selects the plastic or elastic reaction, depending on the UFL type.
        /// </summary>
        private int m_nDefaultUniformLoad;
        /// <summary>
        /// geometrical data
        /// </summary>
        private double m_dfBoltDiameter;
        /// <summary>
        /// Materials of the three input beams, built from their material names. The angle materials
        /// come from the created angles when checking, and from the configured default angle
        /// material when presizing.
        /// </summary>
        private Material m_MainBeamMaterial;
        private Material m_SecBeam1Material;
        private Material m_SecBeam2Material;
        private Material m_AngleMaterial1;
        private Material m_AngleMaterial2;
        /// <summary>
        /// Hole tolerance added to the bolt diameter to give the hole size in each direction that
        /// is not slotted.
        /// </summary>
        private double m_dfHoleTolerance;
        /// <summary>
        /// Angle thickness and leg lengths per side, filled by getAngleData from the angle profile.
        /// LongLegSideSide1/2 decides whether the depth leg or the width leg lies on the main beam.
        /// </summary>
        private double m_dfAngleThickness1;
        private double m_dfLegLengthOnMain1;
        private double m_dfLegLengthOnSec1;
        private double m_dfAngleThickness2;
        private double m_dfLegLengthOnMain2;
        private double m_dfLegLengthOnSec2;
        /// <summary>
        /// Depth of secondary web left after the copes: the section depth minus the top and bottom
        /// cope depths. When computeCopeData succeeds it is instead the span measured between
        /// intersection hits.
        /// </summary>
        private double m_dfSecBeamMinHeight1;
        /// <summary>
        /// Cope lengths and depths per side. computeCopeData or computeCopeData4Presize writes
        /// them; the coped-web check, the beam check and the bolt row offset read them.
        /// </summary>
        private double m_dfTopCopeLength1;
        private double m_dfTopCopeDepth1;
        private double m_dfBottomCopeLength1;
        private double m_dfBottomCopeDepth1;
        /// <summary>
        /// Angle length per side from computeAngleLength. The weld lengths, angle checks and offset
        /// helpers read it, so it has to be recomputed whenever the bolt parameters change.
        /// </summary>
        private double m_dfAngleLength1;
        private double m_dfSecBeamMinHeight2;
        private double m_dfTopCopeLength2;
        private double m_dfTopCopeDepth2;
        private double m_dfBottomCopeLength2;
        private double m_dfBottomCopeDepth2;
        private double m_dfAngleLength2;
        /// <summary>
        /// Cut back per side. It sets the horizontal shift of the secondary bolt ply, the cope
        /// length corrections and the weld length on the secondary. setDefaultValues reloads it
        /// from CutBackSide1/2.
        /// </summary>
        private double m_dfCutBack1;
        private double m_dfCutBack2;

        /// <summary>
        /// Gives every field a value so the object is usable before the host's first call.
        /// setDefaultValues overwrites nearly all of them at the start of each check or presize.
        /// </summary>
        public DoubleSideClipAngleDesign()
        {
            // standard settings
            m_DesignSystem = DesignSystem.Metric;
            m_NAStandard = NAStandard.LRFD;
            m_DetailedReportFormat = eDetailedReportFormat.RTF;

            m_dfFEXX = 413.685;
            m_dfTRPlastic = 50;
            m_dfTRElastic = 50;
            m_dfVR = 50;
            m_nDefaultUniformLoad = 0;
            m_nRecalculateSimpleMaxTorsor = 0;
            m_BoltThreadCondition = eBoltThreadCondition.N;
            m_dfHoleTolerance = 0;
            m_dfBoltDiameter = 16;
            m_nBoltCheckMethod = 0;

            // Every per-case array starts with one element, so its length is valid even before any
            // forces are loaded.
            m_sCaseName1 = new string[1];
            m_sCaseName2 = new string[1];
            m_dfV1 = new double[1];
            m_dfP1 = new double[1];
            m_dfV2 = new double[1];
            m_dfP2 = new double[1];
            m_dfV1_proj = new double[1];
            m_dfP1_proj = new double[1];
            m_dfV2_proj = new double[1];
            m_dfP2_proj = new double[1];
            m_dfV_combined = new double[1];
            m_dfP_combined = new double[1];

            m_dfAngleThickness1 = 0;
            m_dfLegLengthOnMain1 = 0;
            m_dfLegLengthOnSec1 = 0;
            m_dfAngleThickness2 = 0;
            m_dfLegLengthOnMain2 = 0;
            m_dfLegLengthOnSec2 = 0;
            m_dfSecBeamMinHeight1 = 0;
            m_dfTopCopeLength1 = 0;
            m_dfTopCopeDepth1 = 0;
            m_dfBottomCopeLength1 = 0;
            m_dfBottomCopeDepth1 = 0;
            m_dfAngleLength1 = 0;
            m_dfSecBeamMinHeight2 = 0;
            m_dfTopCopeLength2 = 0;
            m_dfTopCopeDepth2 = 0;
            m_dfBottomCopeLength2 = 0;
            m_dfBottomCopeDepth2 = 0;
            m_dfAngleLength2 = 0;

            // Both cut backs start at 10 until setDefaultValues reads the joint's CutBackSide
            // parameters.
            m_dfCutBack1 = 10;
            m_dfCutBack2 = 10;
        }
        /// <summary>
        /// Empty finalizer. The dialogs are released only through FreeUserPages and
        /// FreeUserTorsorsPage.
        /// </summary>
        ~DoubleSideClipAngleDesign()
        {
        }

        #region INodeStressAppModule Members

        /// <summary>
        /// Get/Set the Joint object.
        /// This need to be public
        /// It's why we need to define it.
        /// </summary>
        /// <returns>Joint interface.</returns>
        public AstSTEELAUTOMATIONLib.StressModuleJoint Joint
        {
            // Stored reference only. Setting a new joint does not reset any cached field until the
            // next setDefaultValues run.
            get { return m_joint; }
            set { m_joint = value; }
        }

        /// <summary>
        /// This method returns a description text for this design engine.
        /// </summary>
        /// <returns>A string with the design engine's description.</returns>
        public string ModuleName
        {
            get { return "NA Design"; }
        }
        /// <summary>
        /// In this method, the standard for this design engine must be specified.
        /// </summary>
        public string Standard
        {
            get { return "Standard"; }
            // The setter discards the value, so the getter always returns the same text.
            set { }
        }

        /// <summary>
        /// This method is called by Advance Steel in order to know if this module 
        /// is installed properly.
        /// </summary>
        /// <returns>true or false.</returns>
        public bool DesignEngineAvailable()
        {
            // Always reports the engine as available; no installation test runs here.
            return true;
        }

        /// <summary>
        /// Export to user interface module. Called when -export custom module is selected in 
        /// context menu.
        /// </summary>
        public AstSTEELAUTOMATIONLib.eJointStatus ExportJoint()
        {
            // GetProcessingModes reports export as unavailable, and this method returns the enum's
            // default value without doing any work.
            return default(AstSTEELAUTOMATIONLib.eJointStatus);
        }

        public void FreeUserPages()
        {
            // Disposes the settings and torsors dialogs created by GetUserSettingsPages and
            // GetUserPages, then clears the fields. A repeated call finds null and does nothing,
            // and new pages can be created afterwards.
            if (m_pSettingsPage != null) { m_pSettingsPage.Dispose(); m_pSettingsPage = null; }
            if (m_pTorsorsPage != null) { m_pTorsorsPage.Dispose(); m_pTorsorsPage = null; }
        }
        public void FreeUserTorsorsPage()
        {
            // Disposes the simple torsors dialog from GetUserTorsorsPage and clears the field, so
            // a second call does nothing.
            if (m_SimpleTorsorsPage != null) { m_SimpleTorsorsPage.Dispose(); m_SimpleTorsorsPage = null; }
        }

        /// <summary>
        /// This method returns the feature of the method... NONE...
        /// </summary>
        /// <param name="FeatureName"></param>
        /// <returns>true...</returns>
        public bool GetFeatureName(ref string FeatureName)
        {
            // Licensing feature name reported to the host; the call always succeeds.
            FeatureName = "JOINT_DESIGN_NA";
            return true;
        }

        /// <summary>
        /// This method is usually called when the current application
        /// can not get an access to the licensing component.
        /// Usually, do nothing, But very important... Don't delete.
        /// </summary>
        /// <param name="reserved">Unused.</param>
        public void InvalidFeature(int reserved)
        {
        }

        /// <summary>
        /// This method returns the name of the export parameter file.
        /// </summary>
        public string GetExportName()
        {
            // Returns an empty name, matching import and export being switched off in
            // GetProcessingModes.
            return "";
        }

        /// <summary>
        /// This method returns the name of the import parameter file.
        /// </summary>
        public string GetImportName()
        {
            // Empty import name, like GetExportName.
            return "";
        }
        public string GetLastReportFilename(bool bQuickReportFilename)
        {
            // The quick report is the plain text file that CheckJoint and doJointPresize write
            // with GenerateShortReport, so its name is the module output name plus .txt.
            if (bQuickReportFilename)
            {
                return m_joint.GetModuleOutputFileName(this) + ".txt";
            }
            int nReportFormat;
            // Reads the report format from module data, falling back to the configured default. As
            // a side effect it also stores the matching format in m_DetailedReportFormat, so it
            // agrees with the extension returned.
            nReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
            if (nReportFormat == 0)
            {
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
                return m_joint.GetModuleOutputFileName(this) + ".rtf";
            }
            // Any ReportFormat value other than 0 means an HTML detailed report.
            m_DetailedReportFormat = eDetailedReportFormat.HTML;

            return m_joint.GetModuleOutputFileName(this) + ".html";
        }

        /// <summary>
        /// Called to know the checking mode supported by the module.
        /// </summary>
        /// <param name="bCheckAvailable">[out]. Set to true to enable the checking mode.</param>
        /// <param name="bPresizeAvailable">[out]. Set to true to enable the presizing mode.</param>
        /// <param name="bImportAvailable">[out]. Set to true to enable the import action.</param>
        /// <param name="bExportAvailable">[out]. Set to true to enable the export action.</param>
        /// <param name="bUseLoadCasesAvailable">[out]. Set to true to enable the loading cases checking.</param>
        public void GetProcessingModes(out bool bCheckAvailable,
                                           out bool bPresizeAvailable,
                                           out bool bImportAvailable,
                                           out bool bExportAvailable,
                                           out bool bUseLoadCasesAvailable)
        {
            // Checking and presizing are offered; import and export are not.
            bCheckAvailable = true;
            bPresizeAvailable = true;
            bImportAvailable = false;
            bExportAvailable = false;
            // Load cases are offered only when the AutomaticValues module data is 0.
            // setDefaultValues uses the same value: 0 means forces come from load cases, 1 means a
            // single uniform-load force.
            bUseLoadCasesAvailable = (int)Joint.GetJointNSAModuleSpecificData(this, "AutomaticValues") == 0;
        }
        public void GetUserPages(AstSTEELAUTOMATIONLib.RulePageArray pagesRet,
                                     AstSTEELAUTOMATIONLib.PropertySheetData pPropSheetData)
        {
            // Creates the torsors dialog, binds it to this engine and wraps its window handle in a
            // host rule page. The dialog stays in m_pTorsorsPage until FreeUserPages disposes it.
            m_pTorsorsPage = new TorsorsDlg(false);
            m_pTorsorsPage.setJoint(this);
            AstSTEELAUTOMATIONLib.RulePage TorsorsPage = m_joint.CreateRulePage();
            TorsorsPage.title = 88136; // Torsors
            TorsorsPage.hWnd = (int)m_pTorsorsPage.Handle;
            pagesRet.Add(TorsorsPage);


        }
        public void GetUserSettingsPages(AstSTEELAUTOMATIONLib.RulePageArray pagesSettingsRet,
                                             AstSTEELAUTOMATIONLib.PropertySheetData pPropSheetData)
        {
            // The sheet prompt and the page title use the same resource number.
            pPropSheetData.SheetPrompt = 88140;
            // Settings dialog bound to this engine. Its window handle becomes the settings page,
            // and FreeUserPages disposes it.
            m_pSettingsPage = new NAStandardDlg(false);
            m_pSettingsPage.setJoint(this);
            AstSTEELAUTOMATIONLib.RulePage SettingsPage = m_joint.CreateRulePage();
            SettingsPage.title = 88140;
            SettingsPage.hWnd = (int)m_pSettingsPage.Handle;
            pagesSettingsRet.Add(SettingsPage); ;
        }
        public void GetUserTorsorsPage(AstSTEELAUTOMATIONLib.RulePage pageRet)
        {
            // Simple torsors dialog. The host receives only its window handle through the page
            // passed in, and FreeUserTorsorsPage disposes it.
            m_SimpleTorsorsPage = new SimpleTorsorsDlg(false);
            m_SimpleTorsorsPage.setJoint(this);
            pageRet.hWnd = (int)m_SimpleTorsorsPage.Handle;
        }

        /// <summary>
        /// Import from user interface module. Called when -import custom module is selected in 
        /// context menu.
        /// </summary>
        public AstSTEELAUTOMATIONLib.eJointStatus ImportJoint()
        {
            // Import is reported as unavailable; returns the enum default.
            return default(AstSTEELAUTOMATIONLib.eJointStatus);
        }

        /// <summary>
        /// Check geometrical conditions, final checking and produce design report.
        /// </summary>
        public AstSTEELAUTOMATIONLib.eJointStatus CheckJoint()
        {
            // Starts from the enum's default value. That value is returned untouched when the
            // joint does not have exactly three inputs, and in that case no report is written.
            AstSTEELAUTOMATIONLib.eJointStatus nRetVal = default(AstSTEELAUTOMATIONLib.eJointStatus);

            if (m_joint.InputObjects.Count != 3)
            {
                return nRetVal;
            }
            // From here the status can only move to ERROR. One failing check for any case or side
            // fails the whole joint, but the remaining checks still run so the report is complete.
            nRetVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;

            // Report
            int nWeldAtMain = (int)Utils.getJointParameter(m_joint, "WeldAtMain", 0);
            // Weld flags read once per run: 0 means the connection is bolted, 1 means welded. The
            // three flags cover the main face and each secondary web separately.
            int nWeldAtSec1 = (int)Utils.getJointParameter(m_joint, "WeldAtSec1", 0);
            int nWeldAtSec2 = (int)Utils.getJointParameter(m_joint, "WeldAtSec2", 0);
            // The report uses the joint's units. Every check below appends its chapter in call
            // order, so the report follows the order of this method.
            JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));
            Report.Name = Prompts.Instance["DoubleSideClipAngle_ReportTitle"];
            // Loads forces, materials, angle sizes and cut backs, taking the angle materials from
            // the created angles (true). It must come first, because setInputBeamData and the
            // pattern builders read the fields it fills. bShowLoadCaseName is true when real named
            // load cases exist.
            setDefaultValues(true, out bool bShowLoadCaseName);
            // Adds the standard chapter, which becomes chapter 0 and later receives the connection
            // capacity, and creates the formatter behind GenericString.
            setInputBeamData(Report);
            // Main-face patterns are built once per side before the case loop, since they read
            // only parameters and angle legs, not forces.
            getBoltPatternOnMainBeam(out RectangularBoltPattern BoltPatternOnMain, false, 1);
            getBoltPatternOnMainBeam(out RectangularBoltPattern BoltPatternOnMain2, false, 2);
            // With named load cases, the profile check for both sides is written once up front.
            // Otherwise it is written again inside every side section below.
            if (bShowLoadCaseName)
            {
                Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
                checkSecondaryBeamProfile(Report, 1, true);
                checkSecondaryBeamProfile(Report, 2, true);
            }
            // Cases are paired by index across the two sides. If one side has more cases than the
            // other, its extra cases are not checked.
            for (int i = 0; i < System.Math.Min(m_sCaseName1.Length, m_sCaseName2.Length); i++)
            {
                if (bShowLoadCaseName)
                {
                    string sSituation = m_sCaseName1[i];
                    // Example: cases LC1 and LC2 give the heading LC1-LC2, while two identical
                    // names appear only once.
                    if (sSituation != m_sCaseName2[i]) { sSituation += "-" + m_sCaseName2[i]; }
                    Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], sSituation));
                }
                // bolt checking on main
                if (nWeldAtMain == 0)
                {
                    // Main-face bolts are checked once per case, not per side, because one pattern
                    // clamps both angles to the main beam. This runs only when the main face is
                    // bolted (flag 0).
                    Report.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnMain"]);
                    if (checkBoltsOnMain(Report, BoltPatternOnMain, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                    {
                        nRetVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                    }
                }
                // nSide 1 is secondary 1 (input 1) and nSide 2 is secondary 2 (input 2). The
                // headings label side 1 RIGHT and side 2 LEFT.
                for (int nSide = 1; nSide < 3; nSide++)
                {
                    if (2 == nSide)
                    {
                        Report.AddChapter(Prompts.Instance["LEFT_SideCheck_Title"]);
                    }
                    else
                    {
                        Report.AddChapter(Prompts.Instance["RIGHT_SideCheck_Title"]);
                    }

                    if (!bShowLoadCaseName)
                    {
                        Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
                        checkSecondaryBeamProfile(Report, nSide, false);
                    }
                    // compute data for cases when the automatic input was set 
                    try { computeCopeData(nSide); } catch (System.Exception) { computeCopeData4Presize(nSide); }
                    // The copes were refreshed just above: computeCopeData measures the model, and
                    // if it throws, computeCopeData4Presize estimates them from parameters. The
                    // angle length is recomputed per side because the weld, angle and offset
                    // calculations read m_dfAngleLength1/2.
                    computeAngleLength(nSide);
                    // Pattern on this side's secondary web. It is built inside the case loop and
                    // reads the cut back, stagger and bolt parameters for this side.
                    getBoltPatternOnSecBeam(out RectangularBoltPattern BoltPatternOnSec, false, nSide);

                    // bolt checking on sec
                    if ((nWeldAtSec1 == 0 && nSide == 1) || (nWeldAtSec2 == 0 && nSide == 2))
                    {
                        // Secondary bolts are checked only when this side's secondary connection
                        // is bolted (its flag is 0).
                        if (checkBoltsOnSec(Report, BoltPatternOnSec, nSide, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                            nRetVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                    }

                    // angle checking on main
                    Report.AddChapter(Prompts.Instance["JCheck_AngleCheckingOnMainBeam"]);
                    // Each side uses its own main-face pattern, because that pattern was built
                    // from the side's own leg length and main-face offset.
                    if (nSide == 1)
                    {
                        if (checkAngleOnMain(Report, BoltPatternOnMain, nSide, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                        {
                            nRetVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                        }
                    }
                    else
                    {
                        if (checkAngleOnMain(Report, BoltPatternOnMain2, nSide, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                        {
                            nRetVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                        }
                    }

                    // angle checking on sec
                    if (checkAngleOnSec(Report, BoltPatternOnSec, nSide, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                    {
                        nRetVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                    }

                    // beam checking
                    if (checkBeam(Report, BoltPatternOnSec, nSide, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                    {
                        nRetVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                    }

                    // The coped-web check returns OK and writes nothing when neither cope on this
                    // side is active.
                    if (checkCopedBeamWebStrength(Report, nSide, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                    {
                        nRetVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                    }

                    // weld checking on main
                    if (nWeldAtMain == 1)
                    {
                        // The main-face weld is checked per side, because each angle has its own
                        // weld to the main web.
                        if (checkWeldOnMain(Report, nSide, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                            nRetVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                    }
                    // weld checking on sec
                    if ((nWeldAtSec1 == 1 && nSide == 1) || (nWeldAtSec2 == 1 && nSide == 2))
                    {
                        if (checkWeldOnSec(Report, nSide, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                            nRetVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                    }

                    // axial load checking 
                    bool bPryingChck = true, bAngleStrengthOnAxialLoad = true;
                    // A welded main face switches off the prying part of the axial check, and a
                    // welded secondary switches off the angle strength part. Both flags are reset
                    // for every side.
                    if (nWeldAtMain == 1)
                    {
                        bPryingChck = false; // if the angle is cut to length for welding, the prying forces will be steel insinde the beam
                    }
                    if ((nWeldAtSec1 == 1 && nSide == 1) || (nWeldAtSec2 == 1 && nSide == 2))
                    {
                        bAngleStrengthOnAxialLoad = false;// if the angle is cut to length for welding, the prying forces will be steel insinde the beam
                    }
                    if (nSide == 1)
                    {
                        // The axial check runs only for tension: the projected P must be positive
                        // and not equal to 0 within the Utils.Equals tolerance.
                        if (m_dfP1_proj[i] > 0 && !Utils.Equals(m_dfP1_proj[i], 0))
                        {
                            if (checkAxialLoad(Report, BoltPatternOnMain, BoltPatternOnSec, bPryingChck, bAngleStrengthOnAxialLoad, nSide, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                            {
                                nRetVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                            }
                        }
                    }
                    else
                    {
                        if (m_dfP2_proj[i] > 0 && !Utils.Equals(m_dfP2_proj[i], 0))
                        {
                            if (checkAxialLoad(Report, BoltPatternOnMain2, BoltPatternOnSec, bPryingChck, bAngleStrengthOnAxialLoad, nSide, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                            {
                                nRetVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                            }
                        }
                    }

                }
            }
            // ConnectionCapacity
            Utils.SetParametersConnectionCapacity(m_joint, this, Report);
            // Utils.SetParametersConnectionCapacity runs first. setConnectionCappacity then writes
            // the maximum capacities into chapter 0, which setInputBeamData created.
            setConnectionCappacity(Report);

            // save the reports
            Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");
            // The short text report is always written. The detailed report is RTF or HTML,
            // following the format set in setDefaultValues.
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
                Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
            else
                Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");

            return nRetVal;
        }

        /// <summary>
        /// presize bolts, weld
        /// </summary>
        public AstSTEELAUTOMATIONLib.eJointStatus PresizeJoint()
        {
            // This result is overwritten by doJointPresize, or replaced by the enum default when
            // the input count is wrong.
            AstSTEELAUTOMATIONLib.eJointStatus nRetVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;

            // check that the selected input objects are beams
            if (m_joint.InputObjects.Count != 3)
            {
                // Joints without exactly three inputs return the enum default and write no report.
                return default(AstSTEELAUTOMATIONLib.eJointStatus);
            }

            // verify the situation:
            bool bMainBeamIsColumn = false;
            // The main beam counts as a column when its mid-section X axis is parallel to global Z
            // within a tolerance of 0.1.
            DSCGEOMCOMLib.Vector3d vHorizontalZ = new DSCGEOMCOMLib.Vector3dClass(); vHorizontalZ.Create(0, 0, 1);
            bMainBeamIsColumn = vHorizontalZ.IsParallelTo((DSCGEOMCOMLib.Vector3d)((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]).PhysicalCSMid.XAxis, 0.1);
            // Gauge types are tried upward from the first type for this situation. Each try writes
            // a full preset into the joint, then verifySituation4Presize tests whether it fits.
            // Starting at 0, the loop tries 0, 1 and 2; starting at 2 or higher, it runs once. The
            // last preset written stays in the joint even if none fitted.
            int nFirstGaugeType = Utils.GetGaugeType4ClipAngles(bMainBeamIsColumn);
            bool bSimiliarProfiles;
            for (int nGaugeType = nFirstGaugeType; true; nGaugeType++)
            {
                setGaugeValues(nGaugeType, bMainBeamIsColumn);
                bSimiliarProfiles = verifySituation4Presize(bMainBeamIsColumn);
                if (bSimiliarProfiles || nGaugeType >= 2)
                    break;
            }

            // Sizing and reporting happen in doJointPresize, using the parameters the loop above
            // wrote.
            nRetVal = doJointPresize();
            return nRetVal;
        }
        /// <summary>
        /// Presize counterpart of CheckJoint, with the same chapter and check order. The difference
        /// is that presizeBolts and presizeWeld choose and write back the bolt diameter and weld
        /// sizes, while the angles, beams and copes are only checked. Angle materials are the
        /// configured default, because setDefaultValues is called with false.
        /// </summary>
        private AstSTEELAUTOMATIONLib.eJointStatus doJointPresize()
        {
            AstSTEELAUTOMATIONLib.eJointStatus retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;
            int nWeldAtMain = (int)Utils.getJointParameter(m_joint, "WeldAtMain", 0);
            int nWeldAtSec1 = (int)Utils.getJointParameter(m_joint, "WeldAtSec1", 0);
            int nWeldAtSec2 = (int)Utils.getJointParameter(m_joint, "WeldAtSec2", 0);
            JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));
            Report.Name = Prompts.Instance["DoubleSideClipAngle_ReportTitle"];
            setDefaultValues(false, out bool bShowLoadCaseName);
            setInputBeamData(Report);
            // SetPresizeValues writes bolt diameter, row count and stagger set-out for each side,
            // and must run before any pattern is built from those parameters. Those joint
            // parameters are shared, so the values written for side 2 are the ones that remain.
            SetPresizeValues(1);
            SetPresizeValues(2);
            getBoltPatternOnMainBeam(out RectangularBoltPattern BoltPatternOnMain, false, 1);
            getBoltPatternOnMainBeam(out RectangularBoltPattern BoltPatternOnMain2, false, 2);
            // As in CheckJoint, named load cases put both profile checks at the top of the report.
            if (bShowLoadCaseName)
            {
                Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
                checkSecondaryBeamProfile(Report, 1, true);
                checkSecondaryBeamProfile(Report, 2, true);
            }
            for (int i = 0; i < System.Math.Min(m_sCaseName1.Length, m_sCaseName2.Length); i++)
            {
                if (bShowLoadCaseName)
                {
                    string sSituation = m_sCaseName1[i];
                    if (sSituation != m_sCaseName2[i]) { sSituation += "-" + m_sCaseName2[i]; }
                    Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], sSituation));
                }
                // bolts on the main
                if (nWeldAtMain == 0 || nWeldAtMain == 2) // bolts
                {
                    if (presizeBolts(Report, ref BoltPatternOnMain, true, 1, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                    {
                        retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                    }
                }

                // Per-side work in the same order as CheckJoint, except that bolts and welds on
                // the secondary are sized instead of only checked.
                for (int nSide = 1; nSide < 3; nSide++)
                {
                    if (2 == nSide)
                    {
                        Report.AddChapter(Prompts.Instance["LEFT_SideCheck_Title"]);
                    }
                    else
                    {
                        Report.AddChapter(Prompts.Instance["RIGHT_SideCheck_Title"]);
                    }
                    // Presizing always estimates the copes from parameters and profile sizes; it
                    // does not measure the model.
                    computeCopeData4Presize(nSide);
                    if (!bShowLoadCaseName)
                    {
                        Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
                        checkSecondaryBeamProfile(Report, nSide, false);
                    }
                    computeAngleLength(nSide);
                    getBoltPatternOnSecBeam(out RectangularBoltPattern BoltPatternOnSec, false, nSide);
                    // bolts on the sec
                    if ((nWeldAtSec1 == 0 && nSide == 1) || (nWeldAtSec2 == 0 && nSide == 2))
                    {
                        // Secondary bolt sizing runs for every case and side. The diameter it
                        // finds is shared, so a later case or side can raise it further and
                        // earlier patterns are not rebuilt.
                        if (presizeBolts(Report, ref BoltPatternOnSec, false, nSide, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                        {
                            retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                        }
                    }
                    // angle checking on main
                    Report.AddChapter(Prompts.Instance["JCheck_AngleCheckingOnMainBeam"]);
                    if (nSide == 1)
                    {
                        if (checkAngleOnMain(Report, BoltPatternOnMain, nSide, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                        {
                            retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                        }
                    }
                    else
                    {
                        if (checkAngleOnMain(Report, BoltPatternOnMain2, nSide, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                        {
                            retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                        }
                    }
                    // angle checking on sec
                    if (checkAngleOnSec(Report, BoltPatternOnSec, nSide, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                    {
                        retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                    }
                    // beam checking
                    if (checkBeam(Report, BoltPatternOnSec, nSide, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                    {
                        retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                    }

                    // cope of the beam
                    if (checkCopedBeamWebStrength(Report, nSide, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                    {
                        retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                    }

                    // weld on main
                    if (nWeldAtMain == 1) // weld
                    {
                        // The main-face weld is sized per side, and both sides write the single
                        // WeldSizeMain parameter, so the value computed last is the one stored.
                        if (presizeWeld(Report, true, nSide, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                        {
                            retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                        }
                    }
                    // weld on sec
                    if ((nWeldAtSec1 == 1 && nSide == 1) || (nWeldAtSec2 == 1 && nSide == 2))
                    {
                        // The secondary weld is sized only for a welded secondary, and the result
                        // is written to WeldSizeSec1 or WeldSizeSec2 according to the side.
                        if (presizeWeld(Report, false, nSide, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                        {
                            retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                        }
                    }
                    // axial load checking 
                    bool bPryingChck = true, bAngleStrengthOnAxialLoad = true;
                    if (nWeldAtMain == 1)
                    {
                        bPryingChck = false; // if the angle is cut to length for welding, the prying forces will be steel insinde the beam
                    }
                    if ((nWeldAtSec1 == 1 && nSide == 1) || (nWeldAtSec2 == 1 && nSide == 2))
                    {
                        bAngleStrengthOnAxialLoad = false;// if the angle is cut to length for welding, the prying forces will be steel insinde the beam
                    }
                    if (nSide == 1)
                    {
                        // Axial tension is checked here, as in CheckJoint, only for a positive
                        // projected P.
                        if (m_dfP1_proj[i] > 0 && !Utils.Equals(m_dfP1_proj[i], 0))
                        {
                            if (checkAxialLoad(Report, BoltPatternOnMain, BoltPatternOnSec, bPryingChck, bAngleStrengthOnAxialLoad, nSide, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                            {
                                retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                            }
                        }
                    }
                    else
                    {
                        if (m_dfP2_proj[i] > 0 && !Utils.Equals(m_dfP2_proj[i], 0))
                        {
                            if (checkAxialLoad(Report, BoltPatternOnMain2, BoltPatternOnSec, bPryingChck, bAngleStrengthOnAxialLoad, nSide, i) == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                            {
                                retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                            }
                        }
                    }
                }

            }
            // ConnectionCapacity
            Utils.SetParametersConnectionCapacity(m_joint, this, Report);
            setConnectionCappacity(Report);

            // save the reports
            Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
                Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
            else
                Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");

            return retVal;
        }

        /// <summary>
        /// Launches the system of automatic connection implant.
        /// </summary>
        /// <param name="bReadOnly">true if the attributes are in read only mode (for example, when connection is locked).</param>
        public void ShowAutoConnectionSituationPages(bool bReadOnly)
        {
            // Opens the parameters dialog modally and returns when it closes. bReadOnly is passed
            // on, so a locked connection can be viewed without being edited.
            DoubleSideClipAngleParametersDlg dlg = new DoubleSideClipAngleParametersDlg();
            dlg.setJoint(this, bReadOnly);
            dlg.ShowDialog();
        }

        /// <summary>
        /// Get/Set - if torsors needs to be recalculated if the dialog TorsorsDlg is accepted
        /// </summary>
        /// <returns>0/1</returns>
        public int RecalculateSimpleMaxTorsor
        {
            get { return m_nRecalculateSimpleMaxTorsor; }
            set { m_nRecalculateSimpleMaxTorsor = value; }
        }
        #endregion
        #region Private Members
        /// <summary>
        /// Returns the formatter field, which stays null until setInputBeamData creates it.
        /// </summary>
        private UnitFormattableString GenericString { get { return m_UnitFormattableString; } }
        /// <summary>
        /// Checks the bolts through the main beam. They clamp three plies: the side 1 angle, the
        /// main beam and the side 2 angle. The result is ERROR if the geometry conditions fail, the
        /// shear check fails, or, under tension, the combined shear and tension check fails. The
        /// checks still run after a conditions failure, so their output reaches the report.
        /// </summary>
        private AstSTEELAUTOMATIONLib.eJointStatus checkBoltsOnMain(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            AstSTEELAUTOMATIONLib.eJointStatus retVal;

            // Ply order is the side 1 angle at index 0, the main beam at index 1 and the side 2
            // angle at index 2; the thickness and Fu arrays share this order.
            double[] ThicknessArray = new double[3];
            double[] FuArray = new double[3];
            ThicknessArray[0] = m_dfAngleThickness1; FuArray[0] = m_AngleMaterial1.Fu;
            ThicknessArray[2] = m_dfAngleThickness2; FuArray[2] = m_AngleMaterial2.Fu;
            FuArray[1] = m_MainBeamMaterial.Fu;
            // When the main beam is rotated relative to secondary 1, the middle ply is its web
            // thickness; otherwise it is its flange thickness.
            Utils.isMainBeamRotated(((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]), ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[1]), out bool bRotated, true);
            if (bRotated)
            {
                ThicknessArray[1] = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tw);
            }
            else
            {
                ThicknessArray[1] = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tf);
            }
            BoltStrengthCheck BoltCheckOnMain = new BoltStrengthCheck(NAJoints.DoubleSideClipAngle, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem,
                BoltPattern, FuArray, ThicknessArray, true, 0.0);
            // The count passed to the check is 4 here, while the secondary-side checks pass 2.
            BoltCheckOnMain.NumberOfIdenticalConnObjs = 4;

            // When the angle stagger follows secondary 2 and the shortening is not
            // BOTH_ENDS_0_5_X, the side 2 bolts are shifted by the group 1 spacing. Its default is
            // the diameter times the configured minimum hole spacing factor, passed through
            // Utils.roundValueUp; for example diameter 20 and factor 3 give a raw 60.
            double dStagger = 0;
            int nStaggerAngle = (int)Utils.getJointParameter(m_joint, "StaggerAngle", 0);
            int nStaggerShortening = (int)Utils.getJointParameter(m_joint, "StaggerShortening", 0);
            if (nStaggerAngle == (int)StaggerAngle.SAME_AS_SEC_BEAM_2 && nStaggerShortening != ((int)StaggerShortening.BOTH_ENDS_0_5_X))
            {
                double dRawSpacingGroup1 = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter")) * Utils.getDefaultDBL("C0_MinIntermedDistanceHoles");
                dStagger += (double)Utils.getJointParameter(m_joint, "SpacingGroup1", Utils.roundValueUp(dRawSpacingGroup1, 5));
            }
            BoltCheckOnMain.BoltVerticalTopOffset[0] = 0;
            BoltCheckOnMain.BoltVerticalTopOffset[1] = 0;
            // Vertical offset of the side 2 angle's bolts against side 1: the negated side 1 top
            // offset, minus the negated side 2 top offset plus the stagger. With top offsets 30
            // and 10 and no stagger this is -30 - (-10 + 0) = -20.
            BoltCheckOnMain.BoltVerticalTopOffset[2] = -getAngleTopOffsetToBeam(1) - (-getAngleTopOffsetToBeam(2) + dStagger);

            // No horizontal shift for any of the three plies on the main face.
            BoltCheckOnMain.BoltHorizontalLeftOffset[0] = 0;
            BoltCheckOnMain.BoltHorizontalLeftOffset[1] = 0;
            BoltCheckOnMain.BoltHorizontalLeftOffset[2] = 0;

            BoltCheckOnMain.BoltVerticalBottomOffset[0] = 0;
            BoltCheckOnMain.BoltVerticalBottomOffset[1] = 0;
            // Bottom offset of angle 2 against angle 1, from getAngle1BottomOffsetToAngle2 using
            // the top offsets set just above.
            BoltCheckOnMain.BoltVerticalBottomOffset[2] = getAngle1BottomOffsetToAngle2(BoltCheckOnMain.BoltVerticalTopOffset[0], BoltCheckOnMain.BoltVerticalTopOffset[2]);

            BoltCheckOnMain.ThreadCondition = m_BoltThreadCondition;
            BoltCheckOnMain.BoltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            // A zero or compressive combined axial force means the bolts are checked for shear
            // only.
            if (m_dfP_combined[nTorsorsIndex] < 0 || Utils.Equals(m_dfP_combined[nTorsorsIndex], 0))
            {
                BoltCheckOnMain.OnlyShearForceExists = true; // no axial capacity
            }
            // VerfiyConditions is cleared and VerifyConditions is then called explicitly. Its
            // result alone sets the starting status.
            BoltCheckOnMain.VerfiyConditions = false;
            if (BoltCheckOnMain.VerifyConditions() == CheckState.kOK)
            {
                retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;
            }
            else
            {
                retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
            }

            // The main-beam ply's top offset is set only after the condition check. It is the
            // negated side 1 top offset plus the level difference between the tops of secondary 1
            // and the main beam at m_dfCutBack1. The shear and combined checks below use it.
            BoltCheckOnMain.BoltVerticalTopOffset[1] = -getAngleTopOffsetToBeam(1) + Utils.getOffsetDistBtwSecBeamTopAndMainBeamTop((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0], (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[1], m_dfCutBack1);
            if (retVal == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK)
            {
                // Main-face shear uses the combined shear. The three other arguments are 0 here,
                // while the secondary check passes projected forces.
                if (BoltCheckOnMain.Check(m_dfV_combined[nTorsorsIndex], 0, 0, 0) != 0)
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                }
            }
            else
                BoltCheckOnMain.Check(m_dfV_combined[nTorsorsIndex], 0, 0, 0);
            // The combined shear and tension verification runs only for positive combined P. Its
            // result counts only when the earlier steps passed.
            if (m_dfP_combined[nTorsorsIndex] > 0 && !Utils.Equals(m_dfP_combined[nTorsorsIndex], 0))
            {
                if (retVal == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK)
                {
                    if (BoltCheckOnMain.BoltStrengthVerificationAtCombinedForces(m_dfP_combined[nTorsorsIndex], m_dfV_combined[nTorsorsIndex]) != 0)
                    {
                        retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                    }
                }
                else
                    BoltCheckOnMain.BoltStrengthVerificationAtCombinedForces(m_dfP_combined[nTorsorsIndex], m_dfV_combined[nTorsorsIndex]);
            }
            return retVal;
        }

        /// <summary>
        /// Checks the bolts through one secondary web, with two plies: this side's angle at index 0
        /// and the secondary web at index 1. A return of 0 from Check gives OK, and anything else
        /// gives ERROR.
        /// </summary>
        private AstSTEELAUTOMATIONLib.eJointStatus checkBoltsOnSec(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nSide, int nTorsorsIndex)
        {
            AstSTEELAUTOMATIONLib.eJointStatus retVal;

            double[] FuArray = new double[2];
            double[] ThicknessArray = new double[2];
            double dAngleLength = 0;
            // Web thickness of this side's secondary (input 1 or 2), taken from its profile.
            ThicknessArray[1] = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tw);
            double dVShear, dPAxialCombined;
            if (nSide == 1)
            {
                ThicknessArray[0] = m_dfAngleThickness1;
                FuArray[0] = m_AngleMaterial1.Fu;
                FuArray[1] = m_SecBeam1Material.Fu;
                // AlignToSlopeSec1 selects the slope flag for
                // Utils.getCombinedForcesAngleAtSecondary. Only its dAngleLength output is used
                // here, and that value is passed on to the bolt check.
                if ((int)Utils.getJointParameter(m_joint, "AlignToSlopeSec1", 0) == 0)
                {
                    Utils.getCombinedForcesAngleAtSecondary(((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]),
                       ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[1]),
                       false,
                       m_dfP1[nTorsorsIndex],
                       m_dfV1[nTorsorsIndex],
                       out dAngleLength);
                }
                else
                {
                    Utils.getCombinedForcesAngleAtSecondary(((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]),
                       ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[1]),
                       true,
                       m_dfP1[nTorsorsIndex],
                       m_dfV1[nTorsorsIndex],
                       out dAngleLength);
                }
                dPAxialCombined = m_dfP1[nTorsorsIndex];
                // Bolt shear is the resultant of V and P; for example V 30 and P 40 give 50.
                dVShear = System.Math.Sqrt(m_dfV1[nTorsorsIndex] * m_dfV1[nTorsorsIndex]
                    + m_dfP1[nTorsorsIndex] * m_dfP1[nTorsorsIndex]);
            }
            else
            {
                ThicknessArray[0] = m_dfAngleThickness2;
                FuArray[0] = m_AngleMaterial2.Fu;
                FuArray[1] = m_SecBeam2Material.Fu;
                if ((int)Utils.getJointParameter(m_joint, "AlignToSlopeSec2", 0) == 0)
                {
                    Utils.getCombinedForcesAngleAtSecondary(((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]),
                       ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[2]),
                       false,
                       m_dfP2[nTorsorsIndex],
                       m_dfV2[nTorsorsIndex],
                       out dAngleLength);
                }
                else
                {
                    Utils.getCombinedForcesAngleAtSecondary(((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]),
                       ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[2]),
                       true,
                       m_dfP2[nTorsorsIndex],
                       m_dfV2[nTorsorsIndex],
                       out dAngleLength);
                }
                dPAxialCombined = m_dfP2[nTorsorsIndex];
                dVShear = System.Math.Sqrt(m_dfV2[nTorsorsIndex] * m_dfV2[nTorsorsIndex]
                   + m_dfP2[nTorsorsIndex] * m_dfP2[nTorsorsIndex]);
            }
            Report.AddChapter(Prompts.Instance["JCheck_BoltCheckingOnSecondary"]);

            // dAngleLength from the force helper goes in as the last constructor argument; the
            // main-face check passes 0.0 there.
            BoltStrengthCheck BoltCheckOnSec = new BoltStrengthCheck(NAJoints.DoubleSideClipAngle, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem,
                BoltPattern, FuArray, ThicknessArray, false, dAngleLength);

            // The same stagger value as on the main face is worked out here.
            double dStagger = 0;
            int nStaggerAngle = (int)Utils.getJointParameter(m_joint, "StaggerAngle", 0);
            int nStaggerShortening = (int)Utils.getJointParameter(m_joint, "StaggerShortening", 0);
            if (nStaggerAngle == (int)StaggerAngle.SAME_AS_SEC_BEAM_2 && nStaggerShortening != ((int)StaggerShortening.BOTH_ENDS_0_5_X))
            {
                double dRawSpacingGroup1 = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter")) * Utils.getDefaultDBL("C0_MinIntermedDistanceHoles");
                dStagger += (double)Utils.getJointParameter(m_joint, "SpacingGroup1", Utils.roundValueUp(dRawSpacingGroup1, 5));
            }
            // The count passed is 2, as for the other per-side checks.
            BoltCheckOnSec.NumberOfIdenticalConnObjs = 2;
            BoltCheckOnSec.BoltVerticalTopOffset[0] = 0;
            // The vertical offset of the secondary web ply comes from
            // getBoltRowsStartDistOffsetToBeam, which already includes this side's top cope depth.
            BoltCheckOnSec.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToBeam(BoltPattern, false, nSide);
            BoltCheckOnSec.BoltHorizontalLeftOffset[0] = 0;
            if (nSide == 1)
            {
                // The secondary web ply is shifted horizontally by minus this side's cut back; the
                // angle ply keeps offset 0.
                BoltCheckOnSec.BoltHorizontalLeftOffset[1] = -m_dfCutBack1;
            }
            else
            {
                BoltCheckOnSec.BoltHorizontalLeftOffset[1] = -m_dfCutBack2;
            }

            BoltCheckOnSec.ThreadCondition = m_BoltThreadCondition;
            BoltCheckOnSec.BoltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            // The elastic or plastic bolt method applies to the secondary side only.
            BoltCheckOnSec.UseElasticMethod = m_nBoltCheckMethod;
            // A zero or compressive raw P means the bolts are checked for shear only.
            if (dPAxialCombined < 0 || Utils.Equals(dPAxialCombined, 0))
            {
                BoltCheckOnSec.OnlyShearForceExists = true; // no axial capacity
            }
            if (nSide == 1)
            {
                // Passes the resultant shear, then projected P, projected V and the raw V for this
                // side. A return of 0 means the check passed.
                if (BoltCheckOnSec.Check(dVShear, m_dfP1_proj[nTorsorsIndex], m_dfV1_proj[nTorsorsIndex], m_dfV1[nTorsorsIndex]) == 0)
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;
                }
                else
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                }
            }
            else
            {
                if (BoltCheckOnSec.Check(dVShear, m_dfP2_proj[nTorsorsIndex], m_dfV2_proj[nTorsorsIndex], m_dfV2[nTorsorsIndex]) == 0)
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;
                }
                else
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                }
            }

            return retVal;
        }
        /// <summary>
        /// Checks the leg of this side's angle on the main beam, using the side's projected V. The
        /// inputs are the main beam depth and the angle's length, thickness, Fu and Fy, with the
        /// main-face bolt pattern passed in.
        /// </summary>
        private AstSTEELAUTOMATIONLib.eJointStatus checkAngleOnMain(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nSide, int nTorsorsIndex)
        {
            AstSTEELAUTOMATIONLib.eJointStatus retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;
            double dFu;
            double dFy;
            double dAngleThickness;
            double dAngleLength;
            double dBeamHeight;

            if (nSide == 1)
            {
                dFu = m_AngleMaterial1.Fu;
                dFy = m_AngleMaterial1.Fy;
                dAngleThickness = m_dfAngleThickness1;
                dAngleLength = m_dfAngleLength1;
            }
            else
            {
                dFu = m_AngleMaterial2.Fu;
                dFy = m_AngleMaterial2.Fy;
                dAngleThickness = m_dfAngleThickness2;
                dAngleLength = m_dfAngleLength2;
            }

            // The flag passed on is true unless WeldAtMain is 1, so a welded main face hands false
            // to AngleStrengthCheck.
            bool bWeldOnMain = true;
            if ((int)Utils.getJointParameter(m_joint, "WeldAtMain", 0) == 1)
            {
                bWeldOnMain = false;
            }
            dBeamHeight = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_d);
            // The final true marks the check as being on the main beam; checkAngleOnSec passes
            // false there.
            AngleStrengthCheck AngleCheckOnMain = new AngleStrengthCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPattern, m_DesignSystem,
                dAngleThickness, dBeamHeight, bWeldOnMain, dAngleLength, dFu, dFy, true);
            AngleCheckOnMain.NumberOfIdenticalConnObjs = 2;
            if (nSide == 1)
            {
                if (AngleCheckOnMain.Check(m_dfV1_proj[nTorsorsIndex]) != 0)
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                }
            }
            else
            {
                if (AngleCheckOnMain.Check(m_dfV2_proj[nTorsorsIndex]) != 0)
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Counterpart of checkAngleOnMain for the leg on the secondary. It uses the secondary
        /// depth, this side's own weld flag and the secondary bolt pattern, and passes false as the
        /// last constructor argument.
        /// </summary>
        private AstSTEELAUTOMATIONLib.eJointStatus checkAngleOnSec(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nSide, int nTorsorsIndex)
        {
            AstSTEELAUTOMATIONLib.eJointStatus retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;
            double dAngleLength;
            double dFu;
            double dFy;
            double dAngleThickness;
            double dBeamHeight;

            if (nSide == 1)
            {
                dFu = m_AngleMaterial1.Fu;
                dFy = m_AngleMaterial1.Fy;
                dAngleThickness = m_dfAngleThickness1;
                dAngleLength = m_dfAngleLength1;
            }
            else
            {
                dFu = m_AngleMaterial2.Fu;
                dFy = m_AngleMaterial2.Fy;
                dAngleThickness = m_dfAngleThickness2;
                dAngleLength = m_dfAngleLength2;
            }
            AstSTEELAUTOMATIONLib.IProfType SecBeam = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[nSide]).getProfType();
            dBeamHeight = SecBeam.getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_d);
            // True unless this side's WeldAtSec flag is 1.
            bool bWeldOnSec = true;
            if ((nSide == 1 && (int)Utils.getJointParameter(m_joint, "WeldAtSec1", 0) == 1)
              || (nSide == 2 && (int)Utils.getJointParameter(m_joint, "WeldAtSec2", 0) == 1))
            {
                bWeldOnSec = false;
            }

            // Unlike checkAngleOnMain, this method adds its own chapter, because the main-side
            // chapter is added by the caller.
            Report.AddChapter(Prompts.Instance["JCheck_AngleCheckingOnSecBeam"]);
            AngleStrengthCheck AngleCheckOnSec = new AngleStrengthCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPattern, m_DesignSystem,
                dAngleThickness, dBeamHeight, bWeldOnSec, dAngleLength, dFu, dFy, false);
            AngleCheckOnSec.NumberOfIdenticalConnObjs = 2;
            if (nSide == 1)
            {
                if (AngleCheckOnSec.Check(m_dfV1_proj[nTorsorsIndex]) != 0)
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                }
            }
            else
            {
                if (AngleCheckOnSec.Check(m_dfV2_proj[nTorsorsIndex]) != 0)
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                }
            }

            return retVal;
        }


        /// <summary>
        /// Writes a profile check built from the secondary flange width and thickness. With
        /// bShowBeamSide, BeamSide carries the side number, because both sides then share one
        /// section; otherwise it is 0. The method returns nothing, so it never changes the joint
        /// status.
        /// </summary>
        private void checkSecondaryBeamProfile(JointDesignReport Report, int nSide, bool bShowBeamSide)
        {
            // get beam data
            double dB = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_B);
            double dTf = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tf);

            ProfileStrengthCheck ProfileStrengthCheck = new ProfileStrengthCheck(new UnitsManager(m_joint.Units), Report, dB, dTf);
            if (bShowBeamSide)
                ProfileStrengthCheck.BeamSide = nSide;
            else
                ProfileStrengthCheck.BeamSide = 0;
            ProfileStrengthCheck.Check();
        }

        /// <summary>
        /// Checks the secondary web at the bolts against projected V. It uses the web thickness,
        /// this side's angle thickness, the remaining web depth after copes, the secondary material
        /// and the weld flag. The bolt group is placed horizontally by the cut back and vertically
        /// by getBoltRowsStartDistOffsetToBeam.
        /// </summary>
        private AstSTEELAUTOMATIONLib.eJointStatus checkBeam(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nSide, int nTorsorsIndex)
        {
            AstSTEELAUTOMATIONLib.eJointStatus retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;

            // get beam data
            double dTw = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tw);

            // True unless this side's WeldAtSec flag is 1; passed into BeamStrengthCheck.
            bool bWeldOnSec = true;
            if ((nSide == 1 && (int)Utils.getJointParameter(m_joint, "WeldAtSec1", 0) == 1)
               || (nSide == 2 && (int)Utils.getJointParameter(m_joint, "WeldAtSec2", 0) == 1))
            {
                bWeldOnSec = false;
            }

            Report.AddChapter(Prompts.Instance["JCheck_BeamChecking"]);
            BeamStrengthCheck BeamCheck;
            if (nSide == 1)
            {
                BeamCheck = new BeamStrengthCheck(NAJoints.DoubleSideClipAngle, new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPattern,
                    m_DesignSystem,
                    dTw, m_dfAngleThickness1, m_dfSecBeamMinHeight1, m_SecBeam1Material,
                    bWeldOnSec);
                BeamCheck.BoltHorizontalLeftOffset = -m_dfCutBack1;
            }
            else
            {
                BeamCheck = new BeamStrengthCheck(NAJoints.DoubleSideClipAngle, new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPattern,
                    m_DesignSystem,
                    dTw, m_dfAngleThickness2, m_dfSecBeamMinHeight2, m_SecBeam2Material,
                    bWeldOnSec);
                BeamCheck.BoltHorizontalLeftOffset = -m_dfCutBack2;

            }
            // The vertical offset uses the cope depth stored for this side, so the cope data must
            // be refreshed for the side before this call.
            BeamCheck.BoltVerticalTopOffset = getBoltRowsStartDistOffsetToBeam(BoltPattern, false, nSide);
            if (nSide == 1)
            {
                if (BeamCheck.Check(m_dfV1_proj[nTorsorsIndex]) != 0)
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                }
            }
            else
            {
                if (BeamCheck.Check(m_dfV2_proj[nTorsorsIndex]) != 0)
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                }
            }

            return retVal;
        }
        /// <summary>
        /// Checks the web of a coped secondary against projected V, using the cope sizes for this
        /// side, its cut back, its material name, depth and web thickness. It returns OK without
        /// writing a chapter when no cope is active.
        /// </summary>
        private AstSTEELAUTOMATIONLib.eJointStatus checkCopedBeamWebStrength(JointDesignReport Report, int nSide, int nTorsorsIndex)
        {
            AstSTEELAUTOMATIONLib.eJointStatus retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;

            double dTopCopeLength, dBottomCopeLength;
            double dTopCopeDepth, dBottomCopeDepth;
            string sMaterialName;
            double dCutBack;
            int nTopCope, nBottomCope;
            if (nSide == 1)
            {
                dTopCopeLength = m_dfTopCopeLength1;
                dBottomCopeLength = m_dfBottomCopeLength1;
                dTopCopeDepth = m_dfTopCopeDepth1;
                dBottomCopeDepth = m_dfBottomCopeDepth1;
                sMaterialName = m_SecBeam1Material.MaterialName;
                dCutBack = m_dfCutBack1;
                nTopCope = (int)Utils.getJointParameter(m_joint, "TopCopeSec1", 0);
                nBottomCope = (int)Utils.getJointParameter(m_joint, "BottomCopeSec1", 0);
            }
            else
            {
                dTopCopeLength = m_dfTopCopeLength2;
                dBottomCopeLength = m_dfBottomCopeLength2;
                dTopCopeDepth = m_dfTopCopeDepth2;
                dBottomCopeDepth = m_dfBottomCopeDepth2;
                sMaterialName = m_SecBeam2Material.MaterialName;
                dCutBack = m_dfCutBack2;
                nTopCope = (int)Utils.getJointParameter(m_joint, "TopCopeSec2", 0);
                nBottomCope = (int)Utils.getJointParameter(m_joint, "BottomCopeSec2", 0);
            }
            double dBeamHeight = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_d);
            double dBeamTw = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tw);


            // A cope option above CUSTOM switches that cope off and zeroes its stored size.
            if (nTopCope > (int)ParameterVariation.CUSTOM)
            {
                dTopCopeDepth = 0;
                dTopCopeLength = 0;
            }
            if (nBottomCope > (int)ParameterVariation.CUSTOM)
            {
                dBottomCopeDepth = 0;
                dBottomCopeLength = 0;
            }

            // The check is skipped only when neither cope has both a positive depth and a positive
            // length. For example, a top cope 0 deep and a bottom cope 30 deep but 0 long skip it,
            // while a top cope 30 by 100 runs it.
            if (nTopCope > (int)ParameterVariation.CUSTOM || dTopCopeDepth < 0 || Utils.Equals(dTopCopeDepth, 0) || dTopCopeLength < 0 || Utils.Equals(dTopCopeLength, 0))
            {
                if (nBottomCope > (int)ParameterVariation.CUSTOM || dBottomCopeDepth < 0 || Utils.Equals(dBottomCopeDepth, 0) || dBottomCopeLength < 0 || Utils.Equals(dBottomCopeLength, 0))
                {
                    return AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;
                }
            }
            Report.AddChapter(Prompts.Instance["JCheck_CopedBeamWebStrengthChecking"]);


            CopedBeamWebStrengthCheck CopedBeamWebStrengthCheck = new CopedBeamWebStrengthCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard,
                sMaterialName, dCutBack, dTopCopeLength, dBottomCopeLength, dTopCopeDepth, dBottomCopeDepth, dBeamHeight, dBeamTw);
            // Net section modulus of the section remaining after both cope depths, from
            // Utils.getSectionModulus.
            CopedBeamWebStrengthCheck.Snet = Utils.getSectionModulus((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[nSide], dTopCopeDepth, dBottomCopeDepth);

            if (nSide == 1)
            {
                if (CopedBeamWebStrengthCheck.Check(m_dfV1_proj[nTorsorsIndex]) != 0)
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                }
            }
            else
            {
                if (CopedBeamWebStrengthCheck.Check(m_dfV2_proj[nTorsorsIndex]) != 0)
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                }
            }
            return retVal;
        }
        /// <summary>
        /// Checks the weld joining this side's angle to the main web. It is one weld line whose
        /// length is the angle length plus twice the main leg, for example 220 + 2 × 90 = 400. The
        /// size comes from WeldSizeMain and the load is the resultant of V and P.
        /// </summary>
        private AstSTEELAUTOMATIONLib.eJointStatus checkWeldOnMain(JointDesignReport Report, int nSide, int nTorsorsIndex)
        {
            AstSTEELAUTOMATIONLib.eJointStatus retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;

            int nNumberOfWelds = 1;
            double[] ThicknessArray = new double[2];
            double[] FuArray = new double[2];
            double dLengthOfWelds;
            if (nSide == 1)
            {
                dLengthOfWelds = m_dfAngleLength1 + 2 * m_dfLegLengthOnMain1;
                ThicknessArray[0] = m_dfAngleThickness1;
                FuArray[0] = m_AngleMaterial1.Fu;
            }
            else
            {
                dLengthOfWelds = m_dfAngleLength2 + 2 * m_dfLegLengthOnMain2;
                ThicknessArray[0] = m_dfAngleThickness2;
                FuArray[0] = m_AngleMaterial2.Fu;
            }
            double dWeldSize = (double)Utils.getJointParameter(m_joint, "WeldSizeMain", Utils.getDefaultDBL("C800_Thickness"));
            // The second ply is the main beam web, with the main beam's Fu.
            ThicknessArray[1] = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tw);
            FuArray[1] = m_MainBeamMaterial.Fu;

            Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnMain"]);

            WeldStrengthCheck WeldCheckOnMain = new WeldStrengthCheck(NAJoints.DoubleSideClipAngle, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem,
                dLengthOfWelds, dWeldSize, m_dfFEXX, nNumberOfWelds, ThicknessArray, FuArray, true);
            WeldCheckOnMain.NumberOfIdenticalConnObjs = 2;
            if (nSide == 1)
            {
                // The weld load is the resultant of raw V and P for this side, not the projected
                // value.
                if (WeldCheckOnMain.Check(System.Math.Sqrt(m_dfV1[nTorsorsIndex] * m_dfV1[nTorsorsIndex]
                    + m_dfP1[nTorsorsIndex] * m_dfP1[nTorsorsIndex])) != 0)
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                }
            }
            else
            {
                if (WeldCheckOnMain.Check(System.Math.Sqrt(m_dfV2[nTorsorsIndex] * m_dfV2[nTorsorsIndex]
                    + m_dfP2[nTorsorsIndex] * m_dfP2[nTorsorsIndex])) != 0)
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                }
            }

            return retVal;
        }
        /// <summary>
        /// Checks the weld on the secondary web. Its length is the angle length plus twice the
        /// secondary leg less the cut back, for example 220 + 2 × (90 − 10) = 380, and its size
        /// comes from WeldSizeSec1 or WeldSizeSec2.
        /// </summary>
        private AstSTEELAUTOMATIONLib.eJointStatus checkWeldOnSec(JointDesignReport Report, int nSide, int nTorsorsIndex)
        {
            AstSTEELAUTOMATIONLib.eJointStatus retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;

            int nNumberOfWelds = 1;
            double dWeldSize;
            double dLengthOfWelds;
            double[] ThicknessArray = new double[2];
            double[] FuArray = new double[2];
            if (nSide == 1)
            {
                dWeldSize = (double)Utils.getJointParameter(m_joint, "WeldSizeSec1", Utils.getDefaultDBL("C800_Thickness"));
                dLengthOfWelds = m_dfAngleLength1 + 2 * (m_dfLegLengthOnSec1 - m_dfCutBack1);
                ThicknessArray[0] = m_dfAngleThickness1;
                FuArray[0] = m_AngleMaterial1.Fu;
            }
            else
            {
                dWeldSize = (double)Utils.getJointParameter(m_joint, "WeldSizeSec2", Utils.getDefaultDBL("C800_Thickness"));
                dLengthOfWelds = m_dfAngleLength2 + 2 * (m_dfLegLengthOnSec2 - m_dfCutBack2);
                ThicknessArray[0] = m_dfAngleThickness2;
                FuArray[0] = m_AngleMaterial2.Fu;
            }
            ThicknessArray[1] = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tw);
            // The second ply's Fu comes from this side's secondary material.
            FuArray[1] = (nSide == 1) ? m_SecBeam1Material.Fu : m_SecBeam2Material.Fu;

            Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnSecondary"]);
            WeldStrengthCheck WeldCheckOnSec = new WeldStrengthCheck(NAJoints.DoubleSideClipAngle, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem,
                dLengthOfWelds, dWeldSize, m_dfFEXX, nNumberOfWelds, ThicknessArray, FuArray, true);
            WeldCheckOnSec.NumberOfIdenticalConnObjs = 2;
            if (nSide == 1)
            {
                if (WeldCheckOnSec.Check(System.Math.Sqrt(m_dfV1[nTorsorsIndex] * m_dfV1[nTorsorsIndex]
                                                        + m_dfP1[nTorsorsIndex] * m_dfP1[nTorsorsIndex])) != 0)
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                }
            }
            else
            {
                if (WeldCheckOnSec.Check(System.Math.Sqrt(m_dfV2[nTorsorsIndex] * m_dfV2[nTorsorsIndex]
                                                       + m_dfP2[nTorsorsIndex] * m_dfP2[nTorsorsIndex])) != 0)
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                }
            }

            return retVal;
        }
        /// <summary>
        /// Checks axial tension with this side's projected P. It uses both bolt patterns, the angle
        /// thickness and material, the bolt standard and a web thickness. The prying and angle
        /// strength parts are switched on or off by the caller's flags.
        /// </summary>
        private AstSTEELAUTOMATIONLib.eJointStatus checkAxialLoad(JointDesignReport Report, RectangularBoltPattern BoltPatternOnMain, RectangularBoltPattern BoltPatternOnSec,
            bool bPryingChck, bool bAngleStrengthOnAxialLoad,
            int nSide, int nTorsorsIndex)
        {
            AstSTEELAUTOMATIONLib.eJointStatus retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;
            double dMainTw;
            if (nSide == 1)
            {
                // This web thickness comes from this side's secondary beam (input 1 or 2).
                dMainTw = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tw);
            }
            else
            {
                dMainTw = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[2]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tw);
            }
            string sBoltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            AxialLoadCheck AxialLoadCheck;
            if (nSide == 1)
            {
                AxialLoadCheck = new AxialLoadCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPatternOnMain, BoltPatternOnSec, m_DesignSystem,
                    m_dfAngleThickness1, m_AngleMaterial1, sBoltStandard, dMainTw);
            }
            else
            {
                AxialLoadCheck = new AxialLoadCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPatternOnMain, BoltPatternOnSec, m_DesignSystem,
                    m_dfAngleThickness2, m_AngleMaterial2, sBoltStandard, dMainTw);
            }
            AxialLoadCheck.PryingCheck = bPryingChck;
            AxialLoadCheck.ObjectStrengthOnAxialLoad = bAngleStrengthOnAxialLoad;
            // The count is 2, as in the other per-side checks; a return of 0 from Check means OK.
            AxialLoadCheck.NumberOfIdenticalConnObjs = 2;
            if (nSide == 1)
            {
                if (AxialLoadCheck.Check(m_dfP1_proj[nTorsorsIndex]) == 0)
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;
                }
                else
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                }
            }
            else
            {
                if (AxialLoadCheck.Check(m_dfP2_proj[nTorsorsIndex]) == 0)
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;
                }
                else
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Prepares one side for presizing. It looks up a bolt diameter, a row count and a stagger
        /// set-out distance for the secondary's mapped nominal depth, and writes them to the joint.
        /// It then applies situation parameters, reloads the diameter and recomputes the copes and
        /// the remaining web depth for this side.
        /// </summary>
        private void SetPresizeValues(int nSide)
        {
            double dDiameter = 0;
            double dBeamHeight = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_d);
            // Bolt conditions
            double dMaximumBoltDiameter;
            int nNumberOfBoltsRows = 0;
            // Limit from the nominal depth mapping. When DbUtils.getGeneralPresizeValues returns
            // false, the joint's bolt parameters are left as they are.
            dMaximumBoltDiameter = Utils.getMappedNominalDepth((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[nSide], m_DesignSystem);
            /// bolt diameter
            if (DbUtils.getGeneralPresizeValues(dMaximumBoltDiameter, out dDiameter, out nNumberOfBoltsRows, out double dStaggerSetOutDist))
            {
                m_joint.SetJointParam(dDiameter, "BoltsDiameter");
                m_dfBoltDiameter = dDiameter;
                /// number of rows
                int nNoBoltsGroup2 = (int)Utils.getJointParameter(m_joint, "NoBoltsGroup2", 0);
                // Group 1 gets the total rows less the rows already in group 2; for example 4 rows
                // with 1 in group 2 leave 3 in group 1.
                m_joint.SetJointParam(nNumberOfBoltsRows - nNoBoltsGroup2, "NoBoltsGroup1");
                /// stagger
                m_joint.SetJointParam(((int)StaggerSetOut.USE), "StaggerSetOut");
                m_joint.SetJointParam(dStaggerSetOutDist, "StaggerSetOutDist");
            }
            // Situation parameters are applied after the writes above. The diameter is then
            // re-read, so m_dfBoltDiameter matches whatever the joint finally holds.
            setSituationPresizeValues();
            m_dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", m_dfBoltDiameter);
            computeCopeData4Presize(nSide);
            // Same remaining-depth rule that computeCopeData4Presize applies: depth 450 with a 30
            // top cope and no bottom cope gives 420.
            if (nSide == 1) { m_dfSecBeamMinHeight1 = dBeamHeight - m_dfTopCopeDepth1 - m_dfBottomCopeDepth1; }
            else { m_dfSecBeamMinHeight2 = dBeamHeight - m_dfTopCopeDepth2 - m_dfBottomCopeDepth2; }
        }
        /// <summary>
        /// Finds a bolt diameter that passes for one connection: the main face when bBoltsOnMain,
        /// else this side's secondary web. Starting from m_dfBoltDiameter, it rebuilds the pattern
        /// each pass and runs the same steps as checkBoltsOnMain or checkBoltsOnSec into a scratch
        /// report, stepping up the diameter on failure. If no size passes, it restores the starting
        /// diameter and row count and checks once more for the report.
        /// </summary>
        private AstSTEELAUTOMATIONLib.eJointStatus presizeBolts(JointDesignReport Report, ref RectangularBoltPattern BoltPattern, bool bBoltsOnMain, int nSide, int nTorsorsIndex)
        {
            // Starting at ERROR makes the loop run at least once.
            AstSTEELAUTOMATIONLib.eJointStatus retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
            // Row count saved so that a failed search can restore it.
            int nNumberOfBolts = (int)Utils.getJointParameter(m_joint, "NoBoltsGroup1", 3);
            // Starting diameter, restored when no size passes.
            double dBoltDiameter = m_dfBoltDiameter;
            string sBoltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            string sBoltSet = (string)Utils.getJointParameter(m_joint, "BoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
            string sBoltMaterial = (string)Utils.getJointParameter(m_joint, "BoltsMaterial", Utils.getDefaultSTR("C401_Material"));
            double[] arPlateFuArray;
            double[] arPlateThicknessArray;
            string sCheckingChapter;
            double dPAxialCombined;
            double dVShear;
            double dAngleLength = 0;
            if (bBoltsOnMain)
            {
                // Main-face plies in the same order as checkBoltsOnMain, except that the main ply
                // here is always the web thickness.
                arPlateFuArray = new double[3];
                arPlateThicknessArray = new double[3];
                sCheckingChapter = "JCheck_BoltCheckingOnMain";
                arPlateThicknessArray[0] = m_dfAngleThickness1;
                arPlateFuArray[0] = m_AngleMaterial1.Fu;
                arPlateThicknessArray[1] = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tw);
                arPlateFuArray[1] = m_MainBeamMaterial.Fu;
                arPlateThicknessArray[2] = m_dfAngleThickness2;
                arPlateFuArray[2] = m_AngleMaterial2.Fu;
                // The main face is loaded with the combined values at the main beam.
                dPAxialCombined = m_dfP_combined[nTorsorsIndex];
                dVShear = m_dfV_combined[nTorsorsIndex];
            }
            else
            {
                arPlateFuArray = new double[2];
                arPlateThicknessArray = new double[2];
                sCheckingChapter = "JCheck_BoltCheckingOnSecondary";
                arPlateThicknessArray[1] = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tw);
                if (nSide == 1)
                {
                    arPlateThicknessArray[0] = m_dfAngleThickness1;
                    arPlateFuArray[0] = m_AngleMaterial1.Fu;
                    arPlateFuArray[1] = m_SecBeam1Material.Fu;
                    if ((int)Utils.getJointParameter(m_joint, "AlignToSlopeSec1", 0) == 0)
                    {
                        Utils.getCombinedForcesAngleAtSecondary(((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]),
                        ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[1]),
                        false,
                        m_dfP1[nTorsorsIndex],
                        m_dfV1[nTorsorsIndex],
                        out dAngleLength);
                    }
                    else
                    {
                        Utils.getCombinedForcesAngleAtSecondary(((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]),
                            ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[1]),
                            true,
                            m_dfP1[nTorsorsIndex],
                            m_dfV1[nTorsorsIndex],
                            out dAngleLength);
                    }
                    dPAxialCombined = m_dfP1[nTorsorsIndex];
                    // Secondary shear is the resultant of P and V, as in checkBoltsOnSec.
                    dVShear = System.Math.Sqrt(m_dfP1[nTorsorsIndex] * m_dfP1[nTorsorsIndex] + m_dfV1[nTorsorsIndex] * m_dfV1[nTorsorsIndex]);
                }
                else
                {
                    arPlateThicknessArray[0] = m_dfAngleThickness2;
                    arPlateFuArray[0] = m_AngleMaterial2.Fu;
                    arPlateFuArray[1] = m_SecBeam2Material.Fu;
                    if ((int)Utils.getJointParameter(m_joint, "AlignToSlopeSec2", 0) == 0)
                    {
                        Utils.getCombinedForcesAngleAtSecondary(((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]),
                        ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[2]),
                        false,
                        m_dfP2[nTorsorsIndex],
                        m_dfV2[nTorsorsIndex],
                        out dAngleLength);
                    }
                    else
                    {
                        Utils.getCombinedForcesAngleAtSecondary(((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]),
                            ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[2]),
                            true,
                            m_dfP2[nTorsorsIndex],
                            m_dfV2[nTorsorsIndex],
                            out dAngleLength);
                    }
                    dPAxialCombined = m_dfP2[nTorsorsIndex];
                    dVShear = System.Math.Sqrt(m_dfP2[nTorsorsIndex] * m_dfP2[nTorsorsIndex] + m_dfV2[nTorsorsIndex] * m_dfV2[nTorsorsIndex]);
                }
            }
            // Utils.getNextAvailableBoltDiameter sets this to false when no further size exists,
            // which ends the search.
            bool bSelectingFirstBolts = true;
            // Scratch report. Each pass adds a chapter here, and only its last chapter is later
            // copied into Report.
            JointDesignReport Report1 = new JointDesignReport(new UnitsManager(m_joint.Units));
            Report1.Name = Prompts.Instance["CurrentReport"];
            while (retVal == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR
                && bSelectingFirstBolts != false)
            {
                // compute a first combination
                // based on bolts
                if (bBoltsOnMain)
                {
                    // The pattern is rebuilt every pass, and the builders read m_dfBoltDiameter,
                    // which the previous failing pass raised. The main pattern is always built for
                    // side 1.
                    getBoltPatternOnMainBeam(out BoltPattern, false, 1);
                }
                else
                {
                    getBoltPatternOnSecBeam(out BoltPattern, false, nSide);
                }
                Report1.AddChapter(Prompts.Instance[sCheckingChapter]);
                // The capacity is reset every pass, so only the last attempt's values are copied
                // into Report.
                Report1.ConnectionCapacity.resetValues();
                BoltStrengthCheck BoltStrengthCheck = new BoltStrengthCheck(NAJoints.DoubleSideClipAngle, new UnitsManager(m_joint.Units), Report1, m_NAStandard, m_DesignSystem,
                    BoltPattern, arPlateFuArray, arPlateThicknessArray, bBoltsOnMain, dAngleLength);
                // Marks the check as a presizing run; checkBoltsOnMain and checkBoltsOnSec leave
                // this property untouched.
                BoltStrengthCheck.UsedForChecking = false;
                BoltStrengthCheck.ThreadCondition = m_BoltThreadCondition;
                BoltStrengthCheck.BoltStandard = sBoltStandard;
                if (bBoltsOnMain)
                {
                    double dStagger = 0;
                    int nStaggerAngle = (int)Utils.getJointParameter(m_joint, "StaggerAngle", 0);
                    int nStaggerShortening = (int)Utils.getJointParameter(m_joint, "StaggerShortening", 0);
                    if (nStaggerAngle == (int)StaggerAngle.SAME_AS_SEC_BEAM_2 && nStaggerShortening != ((int)StaggerShortening.BOTH_ENDS_0_5_X))
                    {
                        double dRawSpacingGroup1 = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter")) * Utils.getDefaultDBL("C0_MinIntermedDistanceHoles");
                        dStagger += (double)Utils.getJointParameter(m_joint, "SpacingGroup1", Utils.roundValueUp(dRawSpacingGroup1, 5));
                    }
                    BoltStrengthCheck.NumberOfIdenticalConnObjs = 4;
                    BoltStrengthCheck.BoltVerticalTopOffset[0] = 0;
                    BoltStrengthCheck.BoltVerticalTopOffset[1] = 0;
                    // The top offsets enter here without negation: offset 1 minus offset 2 plus
                    // the stagger, for example 30 − (10 + 0) = 20.
                    BoltStrengthCheck.BoltVerticalTopOffset[2] = getAngleTopOffsetToBeam(1) - (getAngleTopOffsetToBeam(2) + dStagger);

                    BoltStrengthCheck.BoltHorizontalLeftOffset[0] = 0;
                    BoltStrengthCheck.BoltHorizontalLeftOffset[1] = 0;
                    BoltStrengthCheck.BoltHorizontalLeftOffset[2] = 0;

                    BoltStrengthCheck.BoltVerticalBottomOffset[0] = 0;
                    BoltStrengthCheck.BoltVerticalBottomOffset[1] = 0;
                    BoltStrengthCheck.BoltVerticalBottomOffset[2] = getAngle1BottomOffsetToAngle2(BoltStrengthCheck.BoltVerticalTopOffset[0], BoltStrengthCheck.BoltVerticalTopOffset[2]);
                }
                else
                {
                    BoltStrengthCheck.NumberOfIdenticalConnObjs = 2;
                    BoltStrengthCheck.BoltVerticalTopOffset[0] = 0;
                    BoltStrengthCheck.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToBeam(BoltPattern, false, nSide);
                    BoltStrengthCheck.BoltHorizontalLeftOffset[0] = 0;
                    if (nSide == 1)
                    {
                        BoltStrengthCheck.BoltHorizontalLeftOffset[1] = -m_dfCutBack1;
                    }
                    else
                    {
                        BoltStrengthCheck.BoltHorizontalLeftOffset[1] = -m_dfCutBack2;
                    }
                    BoltStrengthCheck.UseElasticMethod = m_nBoltCheckMethod;
                }

                if (bBoltsOnMain)
                {
                    if (dPAxialCombined < 0 || Utils.Equals(dPAxialCombined, 0))
                    {
                        BoltStrengthCheck.OnlyShearForceExists = true; // no axial capacity
                    }
                    BoltStrengthCheck.VerfiyConditions = false;
                    if (BoltStrengthCheck.VerifyConditions() == CheckState.kOK)
                    {
                        retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;
                    }
                    else
                    {
                        retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                    }
                    // As in checkBoltsOnMain, the main ply's top offset is set after the condition
                    // check and before the shear check.
                    BoltStrengthCheck.BoltVerticalTopOffset[1] = -getAngleTopOffsetToBeam(1) + Utils.getOffsetDistBtwSecBeamTopAndMainBeamTop((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0], (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[1], m_dfCutBack1);
                    if (retVal == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK)
                    {
                        if (BoltStrengthCheck.Check(dVShear, 0, 0, 0) != 0)
                        {
                            retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                        }
                    }
                    else
                        BoltStrengthCheck.Check(dVShear, 0, 0, 0);
                    if (dPAxialCombined > 0 && !Utils.Equals(dPAxialCombined, 0))
                    {
                        if (retVal == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK)
                        {
                            if (BoltStrengthCheck.BoltStrengthVerificationAtCombinedForces(dPAxialCombined, dVShear) != 0)
                            {
                                retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                            }
                        }
                        else
                            BoltStrengthCheck.BoltStrengthVerificationAtCombinedForces(dPAxialCombined, dVShear);
                    }
                }
                else
                {
                    // The secondary branch mirrors checkBoltsOnSec: shear only for zero or
                    // negative P, then one Check call whose 0 result means OK.
                    if (dPAxialCombined < 0 || Utils.Equals(dPAxialCombined, 0))
                    {
                        BoltStrengthCheck.OnlyShearForceExists = true; // no axial capacity
                    }
                    if (nSide == 1)
                    {
                        if (BoltStrengthCheck.Check(dVShear, m_dfP1_proj[nTorsorsIndex], m_dfV1_proj[nTorsorsIndex], m_dfV1[nTorsorsIndex]) == 0)
                        {
                            retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;
                        }
                        else
                        {
                            retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                        }
                    }
                    else
                    {
                        if (BoltStrengthCheck.Check(dVShear, m_dfP2_proj[nTorsorsIndex], m_dfV2_proj[nTorsorsIndex], m_dfV2[nTorsorsIndex]) == 0)
                        {
                            retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;
                        }
                        else
                        {
                            retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                        }
                    }
                }

                // On failure the next diameter goes into the pattern, the BoltsDiameter parameter
                // and m_dfBoltDiameter, so the next pass and any later pattern use it.
                if (retVal == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR)
                {
                    double dOldBoltDiameter = m_dfBoltDiameter;
                    BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(sBoltStandard, sBoltSet,
                                                            sBoltMaterial, dOldBoltDiameter, out bSelectingFirstBolts);
                    m_joint.SetJointParam(BoltPattern.BoltDiameter, "BoltsDiameter"); // for next loop, as well as for the updated values
                    m_dfBoltDiameter = BoltPattern.BoltDiameter;
                }
            }
            // No diameter passed: the original diameter and NoBoltsGroup1 are written back and the
            // pattern rebuilt, and one more check produces the report content. The status stays
            // whatever that check gives.
            if (retVal != AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK)
            {
                m_joint.SetJointParam(dBoltDiameter, "BoltsDiameter");
                m_dfBoltDiameter = dBoltDiameter;
                m_joint.SetJointParam(nNumberOfBolts, "NoBoltsGroup1");
                BoltPattern.BoltDiameter = dBoltDiameter;
                if (bBoltsOnMain)
                {
                    getBoltPatternOnMainBeam(out BoltPattern, false, 1);
                }
                else
                {
                    getBoltPatternOnSecBeam(out BoltPattern, false, nSide);
                }
                Report1.AddChapter(Prompts.Instance[sCheckingChapter]);
                Report1.ConnectionCapacity.resetValues();
                BoltStrengthCheck BoltStrengthCheck = new BoltStrengthCheck(NAJoints.DoubleSideClipAngle, new UnitsManager(m_joint.Units), Report1, m_NAStandard, m_DesignSystem,
                    BoltPattern, arPlateFuArray, arPlateThicknessArray, bBoltsOnMain, dAngleLength);
                BoltStrengthCheck.UsedForChecking = false;
                if (bBoltsOnMain)
                {
                    double dStagger = 0;
                    int nStaggerAngle = (int)Utils.getJointParameter(m_joint, "StaggerAngle", 0);
                    int nStaggerShortening = (int)Utils.getJointParameter(m_joint, "StaggerShortening", 0);
                    if (nStaggerAngle == (int)StaggerAngle.SAME_AS_SEC_BEAM_2 && nStaggerShortening != ((int)StaggerShortening.BOTH_ENDS_0_5_X))
                    {
                        double dRawSpacingGroup1 = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter")) * Utils.getDefaultDBL("C0_MinIntermedDistanceHoles");
                        dStagger += (double)Utils.getJointParameter(m_joint, "SpacingGroup1", Utils.roundValueUp(dRawSpacingGroup1, 5));
                    }
                    BoltStrengthCheck.NumberOfIdenticalConnObjs = 4;
                    BoltStrengthCheck.BoltVerticalTopOffset[0] = 0;
                    BoltStrengthCheck.BoltVerticalTopOffset[1] = 0;
                    BoltStrengthCheck.BoltVerticalTopOffset[2] = getAngleTopOffsetToBeam(1) - (getAngleTopOffsetToBeam(2) + dStagger);

                    BoltStrengthCheck.BoltHorizontalLeftOffset[0] = 0;
                    BoltStrengthCheck.BoltHorizontalLeftOffset[1] = 0;
                    BoltStrengthCheck.BoltHorizontalLeftOffset[2] = 0;

                    BoltStrengthCheck.BoltVerticalBottomOffset[0] = 0;
                    BoltStrengthCheck.BoltVerticalBottomOffset[1] = 0;
                    BoltStrengthCheck.BoltVerticalBottomOffset[2] = getAngle1BottomOffsetToAngle2(BoltStrengthCheck.BoltVerticalTopOffset[0], BoltStrengthCheck.BoltVerticalTopOffset[2]);
                }
                else
                {
                    BoltStrengthCheck.NumberOfIdenticalConnObjs = 2;
                    BoltStrengthCheck.BoltVerticalTopOffset[0] = 0;
                    BoltStrengthCheck.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToBeam(BoltPattern, false, nSide);
                    BoltStrengthCheck.BoltHorizontalLeftOffset[0] = 0;
                    if (nSide == 1)
                    {
                        BoltStrengthCheck.BoltHorizontalLeftOffset[1] = -m_dfCutBack1;
                    }
                    else
                    {
                        BoltStrengthCheck.BoltHorizontalLeftOffset[1] = -m_dfCutBack2;
                    }
                    BoltStrengthCheck.UseElasticMethod = m_nBoltCheckMethod;
                }

                BoltStrengthCheck.ThreadCondition = m_BoltThreadCondition;
                BoltStrengthCheck.BoltStandard = sBoltStandard;

                if (bBoltsOnMain)
                {
                    if (dPAxialCombined < 0 || Utils.Equals(dPAxialCombined, 0))
                    {
                        BoltStrengthCheck.OnlyShearForceExists = true; // no axial capacity
                    }
                    BoltStrengthCheck.VerfiyConditions = false;
                    if (BoltStrengthCheck.VerifyConditions() == CheckState.kOK)
                    {
                        retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;
                    }
                    else
                    {
                        retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                    }
                    BoltStrengthCheck.BoltVerticalTopOffset[1] = -getAngleTopOffsetToBeam(1) + Utils.getOffsetDistBtwSecBeamTopAndMainBeamTop((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0], (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[1], m_dfCutBack1);
                    if (retVal == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK)
                    {
                        if (BoltStrengthCheck.Check(dVShear, 0, 0, 0) != 0)
                        {
                            retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                        }
                    }
                    else
                        BoltStrengthCheck.Check(dVShear, 0, 0, 0);
                    if (dPAxialCombined > 0 && !Utils.Equals(dPAxialCombined, 0))
                    {
                        if (retVal == AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK)
                        {
                            if (BoltStrengthCheck.BoltStrengthVerificationAtCombinedForces(dPAxialCombined, dVShear) != 0)
                            {
                                retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                            }
                        }
                        else
                            BoltStrengthCheck.BoltStrengthVerificationAtCombinedForces(dPAxialCombined, dVShear);
                    }
                }
                else
                {
                    if (dPAxialCombined < 0 || Utils.Equals(dPAxialCombined, 0))
                    {
                        BoltStrengthCheck.OnlyShearForceExists = true; // no axial capacity
                    }
                    if (nSide == 1)
                    {
                        if (BoltStrengthCheck.Check(dVShear, m_dfP1_proj[nTorsorsIndex], m_dfV1_proj[nTorsorsIndex], m_dfV1[nTorsorsIndex]) == 0)
                        {
                            retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;
                        }
                        else
                        {
                            retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                        }
                    }
                    else
                    {
                        if (BoltStrengthCheck.Check(dVShear, m_dfP2_proj[nTorsorsIndex], m_dfV2_proj[nTorsorsIndex], m_dfV2[nTorsorsIndex]) == 0)
                        {
                            retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;
                        }
                        else
                        {
                            retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                        }
                    }
                }
            }
            else
            {
                // On success the found diameter becomes the joint's BoltsDiameter and the shared
                // field.
                m_dfBoltDiameter = BoltPattern.BoltDiameter;
                m_joint.SetJointParam(m_dfBoltDiameter, "BoltsDiameter");
            }
            // The capacity and the final chapter move from the scratch report to Report. A chapter
            // is added and then replaced by the scratch report's last chapter, so only one attempt
            // shows.
            Report.ConnectionCapacity.setNecessaryValuesFrom(Report1.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance[sCheckingChapter]);
            Report.Chapter[Report.Chapter.Length - 1] = Report1.Chapter[Report1.Chapter.Length - 1];
            return retVal;
        }
        /// <summary>
        /// Sizes one weld, on the main face or on this side's secondary. It computes the size the
        /// formula requires, raises the configured size to at least that, then checks and enlarges
        /// it up to ten times. A passing size is written to WeldSizeMain, WeldSizeSec1 or
        /// WeldSizeSec2; otherwise the configured size is checked again and written back.
        /// </summary>
        private AstSTEELAUTOMATIONLib.eJointStatus presizeWeld(JointDesignReport Report, bool bWeldOnMain, int nSide, int nTorsorsIndex)
        {
            AstSTEELAUTOMATIONLib.eJointStatus retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;

            // The starting size is the default weld thickness, replaced below by the joint's own
            // weld size parameter when one is set.
            double dRequiredRawWeldThickness = Utils.getDefaultDBL("C800_Thickness");
            double dLengthOfWelds;
            int nNumberOfWelds = 1;
            double[] arPlateFuArray = new double[2];
            double[] arPlateThicknessArray = new double[2];
            // Resultant of V and P for this side, the load that the required size and each check
            // are measured against.
            double dLongitShear;
            if (bWeldOnMain)
            {
                if (nSide == 1)
                {
                    dLengthOfWelds = m_dfAngleLength1 + 2 * m_dfLegLengthOnMain1;
                    arPlateThicknessArray[0] = m_dfAngleThickness1;
                    arPlateFuArray[0] = m_AngleMaterial1.Fu;
                    dLongitShear = System.Math.Sqrt(m_dfV1[nTorsorsIndex] * m_dfV1[nTorsorsIndex] + m_dfP1[nTorsorsIndex] * m_dfP1[nTorsorsIndex]);
                }
                else
                {
                    dLengthOfWelds = m_dfAngleLength2 + 2 * m_dfLegLengthOnMain2;
                    arPlateThicknessArray[0] = m_dfAngleThickness2;
                    arPlateFuArray[0] = m_AngleMaterial2.Fu;
                    dLongitShear = System.Math.Sqrt(m_dfV2[nTorsorsIndex] * m_dfV2[nTorsorsIndex] + m_dfP2[nTorsorsIndex] * m_dfP2[nTorsorsIndex]);
                }
                arPlateThicknessArray[1] = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tw);
                arPlateFuArray[1] = m_MainBeamMaterial.Fu;
            }
            else // bWeldOnSec
            {
                if (nSide == 1)
                {
                    // Secondary weld length, as in checkWeldOnSec: angle length plus twice the
                    // secondary leg less the cut back.
                    dLengthOfWelds = m_dfAngleLength1 + 2 * (m_dfLegLengthOnSec1 - m_dfCutBack1);
                    arPlateThicknessArray[0] = m_dfAngleThickness1;
                    arPlateFuArray[0] = m_AngleMaterial1.Fu;
                    dLongitShear = System.Math.Sqrt(m_dfV1[nTorsorsIndex] * m_dfV1[nTorsorsIndex] + m_dfP1[nTorsorsIndex] * m_dfP1[nTorsorsIndex]);
                    arPlateThicknessArray[1] = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tw);
                    arPlateFuArray[1] = m_SecBeam1Material.Fu;
                }
                else
                {
                    dLengthOfWelds = m_dfAngleLength2 + 2 * (m_dfLegLengthOnSec2 - m_dfCutBack2);
                    arPlateThicknessArray[0] = m_dfAngleThickness2;
                    arPlateFuArray[0] = m_AngleMaterial2.Fu;
                    dLongitShear = System.Math.Sqrt(m_dfV2[nTorsorsIndex] * m_dfV2[nTorsorsIndex] + m_dfP2[nTorsorsIndex] * m_dfP2[nTorsorsIndex]);
                    arPlateThicknessArray[1] = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[2]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tw);
                    arPlateFuArray[1] = m_SecBeam2Material.Fu;
                }
            }
            string sCheckingChapter;
            if (bWeldOnMain)
            {
                sCheckingChapter = "JCheck_WeldCheckingOnMain";
                dRequiredRawWeldThickness = (double)Utils.getJointParameter(m_joint, "WeldSizeMain", dRequiredRawWeldThickness);
            }
            else
            {
                sCheckingChapter = "JCheck_WeldCheckingOnSecondary";
                if (nSide == 1)
                {
                    dRequiredRawWeldThickness = (double)Utils.getJointParameter(m_joint, "WeldSizeSec1", dRequiredRawWeldThickness);
                }
                else
                {
                    dRequiredRawWeldThickness = (double)Utils.getJointParameter(m_joint, "WeldSizeSec2", dRequiredRawWeldThickness);
                }
            }
            // Copy of the configured size, used again when all attempts fail.
            double dRequiredWeldThickness = dRequiredRawWeldThickness; // refers to fillet weld size
            /// compute thickness
            double dNecessaryWeldThickness = 0;
            // The required size is the shear divided by the capacity per unit size. For LRFD the
            // capacity is 0.75 × 0.6 × FEXX × cos 45° × length; ASD divides by 2 instead of
            // multiplying by 0.75. For example, shear 100000 with FEXX 413.685 and length 380
            // gives a capacity of about 50021, so about 2.0 is needed.
            if ((int)m_NAStandard == (int)NAStandard.LRFD)
            {
                double dCExpourseCondition = 0.75;
                dNecessaryWeldThickness = dLongitShear / (dCExpourseCondition * nNumberOfWelds * 0.6 * m_dfFEXX * System.Math.Cos(System.Math.PI / 4) * dLengthOfWelds);
            }
            else
            {
                double dOmega = 2;
                dNecessaryWeldThickness = dLongitShear / (nNumberOfWelds * 0.6 * m_dfFEXX * System.Math.Cos(System.Math.PI / 4) * dLengthOfWelds / dOmega);
            }
            // The size never starts below the configured value: configured 6 against a required
            // 2.0 stays 6, and a required 7.3 starts at 7.3.
            if (dRequiredRawWeldThickness < dNecessaryWeldThickness)
            {
                dRequiredRawWeldThickness = dNecessaryWeldThickness;
            }
            int nCount = 0;
            JointDesignReport Report1 = new JointDesignReport(new UnitsManager(m_joint.Units));
            Report1.Name = Prompts.Instance["CurrentReport"];
            // At most 10 attempts. Each failure adds 1 in metric or 1.5875 otherwise; in metric,
            // starting at 5 and first passing at 8 takes the attempts 5, 6, 7 and 8.
            while (retVal != AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK && nCount < 10)
            {
                Report1.AddChapter(Prompts.Instance[sCheckingChapter]);
                Report1.ConnectionCapacity.resetValues();
                WeldStrengthCheck WeldStrengthCheck = new WeldStrengthCheck(NAJoints.DoubleSideClipAngle, new UnitsManager(m_joint.Units), Report1, m_NAStandard, m_DesignSystem,
                    dLengthOfWelds, dRequiredRawWeldThickness, m_dfFEXX, nNumberOfWelds, arPlateThicknessArray, arPlateFuArray, true);
                WeldStrengthCheck.NumberOfIdenticalConnObjs = 2;
                if (WeldStrengthCheck.Check(dLongitShear) == 0)
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;
                }
                else
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                    if ((int)m_DesignSystem == (int)DesignSystem.Metric)
                    {
                        dRequiredRawWeldThickness = dRequiredRawWeldThickness + 1;
                    }
                    else
                    {
                        dRequiredRawWeldThickness = dRequiredRawWeldThickness + 1.5875; ;
                    }
                }
                nCount = nCount + 1;
            }
            // Ten failures: the configured size is checked once more so that its result fills the
            // report, and that size is written back to the joint.
            if (retVal != AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK)
            {
                Report1.AddChapter(Prompts.Instance[sCheckingChapter]);
                Report1.ConnectionCapacity.resetValues();
                WeldStrengthCheck WeldStrengthCheck = new WeldStrengthCheck(NAJoints.DoubleSideClipAngle, new UnitsManager(m_joint.Units), Report1, m_NAStandard, m_DesignSystem,
                                dLengthOfWelds, dRequiredWeldThickness, m_dfFEXX, nNumberOfWelds, arPlateThicknessArray, arPlateFuArray, true);
                WeldStrengthCheck.NumberOfIdenticalConnObjs = 2;
                if (WeldStrengthCheck.Check(dLongitShear) == 0)
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_OK;
                }
                else
                {
                    retVal = AstSTEELAUTOMATIONLib.eJointStatus.JOINT_STATUS_ERROR;
                }
                if (bWeldOnMain)
                {
                    m_joint.SetJointParam(dRequiredWeldThickness, "WeldSizeMain");
                }
                else
                {
                    if (nSide == 1)
                    {
                        m_joint.SetJointParam(dRequiredWeldThickness, "WeldSizeSec1");
                    }
                    else
                    {
                        m_joint.SetJointParam(dRequiredWeldThickness, "WeldSizeSec2");
                    }
                }
            }
            else
            {
                // Success: the size that passed is stored in the weld size parameter for this
                // connection.
                if (bWeldOnMain)
                {
                    m_joint.SetJointParam(dRequiredRawWeldThickness, "WeldSizeMain");
                }
                else
                {
                    if (nSide == 1)
                    {
                        m_joint.SetJointParam(dRequiredRawWeldThickness, "WeldSizeSec1");
                    }
                    else
                    {
                        m_joint.SetJointParam(dRequiredRawWeldThickness, "WeldSizeSec2");
                    }
                }
            }
            // As in presizeBolts, only the scratch report's last chapter and its capacity reach
            // Report.
            Report.ConnectionCapacity.setNecessaryValuesFrom(Report1.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance[sCheckingChapter]);
            Report.Chapter[Report.Chapter.Length - 1] = Report1.Chapter[Report1.Chapter.Length - 1];
            return retVal;
        }
        /// <summary>
        /// Builds the main-face pattern for one side. Rows come from three bolt groups, with the
        /// top edge from getBoltsEvT and the bottom end from getBoltsEvB. Columns come from the
        /// back mark and horizontal spacing, and the hole sizes are set for the three plies, with
        /// optional slots. bIncreaseNumberOfRows adds a group 1 row and writes it to the joint. A
        /// welded main face yields nv and nh of 0.
        /// </summary>
        private void getBoltPatternOnMainBeam(out RectangularBoltPattern BoltPattern1, bool bIncreaseNumberOfRows, int nSide)
        {
            /// bolt diameter
            double dBoltDiameter = m_dfBoltDiameter;
            // Minimum spacing is the diameter parameter times the configured minimum hole distance
            // factor. It is the default for every group distance and spacing below.
            double dMinimSpacing = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter")) * Utils.getDefaultDBL("C0_MinIntermedDistanceHoles");
            /// main
            double dHorizMainBeamOffset = (double)Utils.getJointParameter(m_joint, "MainHorizBackMark", Utils.getUnitDependentValue(m_joint, 100, 101.6));
            // With HorizSetOutMain 1, the offset becomes half of the back mark less this side's
            // secondary web thickness, for example (140 − 10) × 0.5 = 65.
            if (1 == (int)Utils.getJointParameter(m_joint, "HorizSetOutMain", (int)HorizSetOut.SetToAngleEnd))
            {
                dHorizMainBeamOffset = (dHorizMainBeamOffset - ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tw)) * 0.5;
            }
            int nNoBoltsMainHoriz = (int)Utils.getJointParameter(m_joint, "NoBoltsMainHoriz", 1);

            /// group1: 
            _ = (double)Utils.getJointParameter(m_joint, "EdgeDistGroup1", Utils.roundValueUp(dMinimSpacing, 5));
            /// group2
            double dRawDistance2 = dMinimSpacing;
            double dDistance2 = (double)Utils.getJointParameter(m_joint, "DistanceGroup2", dRawDistance2);
            /// group3
            double dRawDistance3 = dMinimSpacing;
            double dDistance3 = (double)Utils.getJointParameter(m_joint, "DistanceGroup3", dRawDistance3);
            /// group4: ref side
            double dMainHorizSpacing = (double)Utils.getJointParameter(m_joint, "MainHorizSpacing", Utils.getUnitDependentValue(m_joint, 50, 50.8));

            /// rows spacing
            int nNoBoltsGroup1 = (int)Utils.getJointParameter(m_joint, "NoBoltsGroup1", 3);
            if (bIncreaseNumberOfRows)
            {
                nNoBoltsGroup1 = nNoBoltsGroup1 + 1;
                m_joint.SetJointParam(nNoBoltsGroup1, "NoBoltsGroup1");
            }
            double dRawSpacingGroup1 = dMinimSpacing;
            double dSpacingGroup1 = (double)Utils.getJointParameter(m_joint, "SpacingGroup1", Utils.roundValueUp(dRawSpacingGroup1, 5));
            int nNoBoltsGroup2 = (int)Utils.getJointParameter(m_joint, "NoBoltsGroup2", 0);
            double dRawSpacingGroup2 = dMinimSpacing;
            double dSpacingGroup2 = (double)Utils.getJointParameter(m_joint, "SpacingGroup2", dRawSpacingGroup2);

            _ = (double)Utils.getJointParameter(m_joint, "BoltsEndDist", dMinimSpacing);
            double dMainEndDist;
            if (nSide == 1)
            {
                // End distance on the main leg is the leg length less the offset and the spread of
                // the further columns. Leg 90 with offset 65 and one column gives 25; two columns
                // at 50 would give −25.
                dMainEndDist = m_dfLegLengthOnMain1 - dHorizMainBeamOffset - dMainHorizSpacing * (nNoBoltsMainHoriz - 1);
            }
            else
            {
                dMainEndDist = m_dfLegLengthOnMain2 - dHorizMainBeamOffset - dMainHorizSpacing * (nNoBoltsMainHoriz - 1);
            }
            /// group5
            int nNoBoltsGroup3 = (int)Utils.getJointParameter(m_joint, "NoBoltsGroup3", 0);
            double dRawSpacingGroup3 = dMinimSpacing;
            double dSpacingGroup3 = (double)Utils.getJointParameter(m_joint, "SpacingGroup3", dRawSpacingGroup3);


            // The row count is the sum of all three groups, with one column per horizontal bolt;
            // the last argument is 4 here and 3 for the secondary pattern.
            BoltPattern1 = new RectangularBoltPattern(m_DesignSystem, nNoBoltsGroup1 + nNoBoltsGroup2 + nNoBoltsGroup3,
                                                                            nNoBoltsMainHoriz, dBoltDiameter, 4);
            double dEvB = 0;

            // IntermedDistRows[i] is the gap above row i, and dEvB adds up the group's vertical
            // extent. Group 1 with 3 rows at 75 and group 2 with 2 rows, 100 apart and then 75,
            // give gaps 75, 75, 100 and 75, an extent of 325.
            for (int i = 1; i < nNoBoltsGroup1; i++)
            {
                BoltPattern1.IntermedDistRows[i] = dSpacingGroup1;
                dEvB = dEvB + dSpacingGroup1;
            }
            if (nNoBoltsGroup2 > 0)
            {
                BoltPattern1.IntermedDistRows[nNoBoltsGroup1] = dDistance2;
                // The distance into group 2 counts towards the extent only when group 1 has rows.
                if (nNoBoltsGroup1 != 0)
                {
                    dEvB = dEvB + dDistance2;
                }
                for (int i = 1; i < nNoBoltsGroup2; i++)
                {
                    BoltPattern1.IntermedDistRows[nNoBoltsGroup1 + i] = dSpacingGroup2;
                    dEvB = dEvB + dSpacingGroup2;
                }
            }
            if (nNoBoltsGroup3 > 0)
            {
                BoltPattern1.IntermedDistRows[nNoBoltsGroup1 + nNoBoltsGroup2] = dDistance3;
                // Likewise, the distance into group 3 counts only when a group above it has rows.
                if (nNoBoltsGroup1 != 0 || nNoBoltsGroup2 != 0)
                {
                    dEvB = dEvB + dDistance3;
                }
                for (int i = 1; i < nNoBoltsGroup3; i++)
                {
                    BoltPattern1.IntermedDistRows[nNoBoltsGroup1 + nNoBoltsGroup2 + i] = dSpacingGroup3;
                    dEvB = dEvB + dSpacingGroup3;
                }
            }
            double tmpEvT;
            getBoltsEvT(out tmpEvT, nSide, dEvB, true); // first because the ehT must compute the beam depth intersection
            BoltPattern1.evT = tmpEvT;
            double tmpEvB;
            getBoltsEvB(out tmpEvB, nSide);
            // The entry after the last row holds the bottom end distance from getBoltsEvB.
            BoltPattern1.IntermedDistRows[nNoBoltsGroup1 + nNoBoltsGroup2 + nNoBoltsGroup3] = tmpEvB;
            BoltPattern1.ehL = dHorizMainBeamOffset; // verify also the situation when the angle is orthogonal on the beam

            // Column gaps follow the same scheme as the rows: the spacing between columns, then
            // the end distance on the leg in the entry after the last column.
            for (int i = 1; i < nNoBoltsMainHoriz; i++)
            {
                BoltPattern1.IntermedDistCols[i] = dMainHorizSpacing;
            }
            BoltPattern1.IntermedDistCols[nNoBoltsMainHoriz] =
                         dMainEndDist;


            // slots
            int nSlotsOnPart1 = (int)Utils.getJointParameter(m_joint, "SlottedPartsMain", (int)Slots.NONE);
            // Slot settings map to hole indices by ply: Cleat1 is index 0, Main is index 1 and
            // Cleat2 is index 2, the same order as the thickness arrays in checkBoltsOnMain.
            int nSlotsOnPart1Direction = (int)Utils.getJointParameter(m_joint, "SlotDirectionMain", (int)SlotDirection.HORIZONTAL);
            double dSlotsOnPart1Offset = (double)Utils.getJointParameter(m_joint, "SlotOffsetMain", 0d);
            double dSlotsOnPart1Length = (double)Utils.getJointParameter(m_joint, "SlotLengthMain", Utils.getUnitDependentValue(m_joint, 50, 50.8));
            int nSlotsOnPart2 = (int)Utils.getJointParameter(m_joint, "SlottedPartsCleat1", (int)Slots.NONE);
            int nSlotsOnPart2Direction = (int)Utils.getJointParameter(m_joint, "SlotDirectionCleat1", (int)SlotDirection.HORIZONTAL);
            double dSlotsOnPart2Offset = (double)Utils.getJointParameter(m_joint, "SlotOffsetCleat1", 0d);
            double dSlotsOnPart2Length = (double)Utils.getJointParameter(m_joint, "SlotLengthCleat1", Utils.getUnitDependentValue(m_joint, 50, 50.8));
            int nSlotsOnPart3 = (int)Utils.getJointParameter(m_joint, "SlottedPartsCleat2", (int)Slots.NONE);
            int nSlotsOnPart3Direction = (int)Utils.getJointParameter(m_joint, "SlotDirectionCleat2", (int)SlotDirection.HORIZONTAL);
            double dSlotsOnPart3Offset = (double)Utils.getJointParameter(m_joint, "SlotOffsetCleat2", 0d);
            double dSlotsOnPart3Length = (double)Utils.getJointParameter(m_joint, "SlotLengthCleat2", Utils.getUnitDependentValue(m_joint, 50, 50.8));

            // A horizontal slot has the slot length across and diameter plus tolerance vertically,
            // with the offset applied horizontally; a vertical slot swaps these. A plain hole is
            // diameter plus tolerance both ways, for example 20 + 2 = 22.
            if (nSlotsOnPart2 == (int)Slots.YES)
            {
                if (nSlotsOnPart2Direction == (int)SlotDirection.HORIZONTAL)
                {
                    BoltPattern1.Hole.HorizLength[0] = dSlotsOnPart2Length;
                    BoltPattern1.Hole.VertLength[0] = dBoltDiameter + m_dfHoleTolerance;

                    BoltPattern1.Hole.HorizOffset[0] = dSlotsOnPart2Offset;
                    BoltPattern1.Hole.VertOffset[0] = 0;
                }
                else
                {
                    BoltPattern1.Hole.HorizLength[0] = dBoltDiameter + m_dfHoleTolerance;
                    BoltPattern1.Hole.VertLength[0] = dSlotsOnPart2Length;

                    BoltPattern1.Hole.HorizOffset[0] = 0;
                    BoltPattern1.Hole.VertOffset[0] = dSlotsOnPart2Offset;
                }
            }
            else
            {
                BoltPattern1.Hole.HorizLength[0] = dBoltDiameter + m_dfHoleTolerance;
                BoltPattern1.Hole.VertLength[0] = dBoltDiameter + m_dfHoleTolerance;

                BoltPattern1.Hole.HorizOffset[0] = 0;
                BoltPattern1.Hole.VertOffset[0] = 0;
            }
            if (nSlotsOnPart3 == (int)Slots.YES)
            {
                if (nSlotsOnPart3Direction == (int)SlotDirection.HORIZONTAL)
                {
                    BoltPattern1.Hole.HorizLength[2] = dSlotsOnPart3Length;
                    BoltPattern1.Hole.VertLength[2] = dBoltDiameter + m_dfHoleTolerance;

                    BoltPattern1.Hole.HorizOffset[2] = dSlotsOnPart3Offset;
                    BoltPattern1.Hole.VertOffset[2] = 0;
                }
                else
                {
                    BoltPattern1.Hole.HorizLength[2] = dBoltDiameter + m_dfHoleTolerance;
                    BoltPattern1.Hole.VertLength[2] = dSlotsOnPart3Length;

                    BoltPattern1.Hole.HorizOffset[2] = 0;
                    BoltPattern1.Hole.VertOffset[2] = dSlotsOnPart3Offset;
                }
            }
            else
            {
                BoltPattern1.Hole.HorizLength[2] = dBoltDiameter + m_dfHoleTolerance;
                BoltPattern1.Hole.VertLength[2] = dBoltDiameter + m_dfHoleTolerance;

                BoltPattern1.Hole.HorizOffset[2] = 0;
                BoltPattern1.Hole.VertOffset[2] = 0;
            }
            if (nSlotsOnPart1 == (int)Slots.YES)
            {
                if (nSlotsOnPart1Direction == (int)SlotDirection.HORIZONTAL)
                {
                    BoltPattern1.Hole.HorizLength[1] = dSlotsOnPart1Length;
                    BoltPattern1.Hole.VertLength[1] = dBoltDiameter + m_dfHoleTolerance;

                    BoltPattern1.Hole.HorizOffset[1] = dSlotsOnPart1Offset;
                    BoltPattern1.Hole.VertOffset[1] = 0;
                }
                else
                {
                    BoltPattern1.Hole.HorizLength[1] = dBoltDiameter + m_dfHoleTolerance;
                    BoltPattern1.Hole.VertLength[1] = dSlotsOnPart1Length;

                    BoltPattern1.Hole.HorizOffset[1] = 0;
                    BoltPattern1.Hole.VertOffset[1] = dSlotsOnPart1Offset;
                }
            }
            else
            {
                BoltPattern1.Hole.HorizLength[1] = dBoltDiameter + m_dfHoleTolerance;
                BoltPattern1.Hole.VertLength[1] = dBoltDiameter + m_dfHoleTolerance;

                BoltPattern1.Hole.HorizOffset[1] = 0;
                BoltPattern1.Hole.VertOffset[1] = 0;
            }
            // A welded main face leaves the pattern with zero rows and columns, so the checks
            // receive no bolts on it.
            if ((int)Utils.getJointParameter(m_joint, "WeldAtMain", 0) == 1)
            {
                BoltPattern1.nv = 0;
                BoltPattern1.nh = 0;
            }
        }
        /// <summary>
        /// Builds the bolt pattern on one secondary web. Rows are built as on the main face, but
        /// stagger settings can add or remove a row first. Horizontal data come from the secondary
        /// 1 parameters unless the side is 2 and HorizSame is not 1. There are two plies: the angle
        /// and the secondary web.
        /// </summary>
        private void getBoltPatternOnSecBeam(out RectangularBoltPattern BoltPattern1, bool bIncreaseNumberOfRows, int nSide)
        {
            double dBoltDiameter = m_dfBoltDiameter;
            double dMinimSpacing = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter")) * Utils.getDefaultDBL("C0_MinIntermedDistanceHoles");
            double dInitialSecBeamCutBack = 0;
            if (nSide == 1)
            {
                dInitialSecBeamCutBack = m_dfCutBack1;
            }
            else
            {
                dInitialSecBeamCutBack = m_dfCutBack2;
            }
            /// secondaries

            int nHorizSame = (int)Utils.getJointParameter(m_joint, "HorizSame", 1);
            double dHorizBeamOffset;
            int nNoBoltsHoriz;
            double dHorizSpacing;
            if (nSide == 1 || nHorizSame == 1)
            {
                dHorizBeamOffset = (double)Utils.getJointParameter(m_joint, "HorizBackMarkSec1", Utils.getUnitDependentValue(m_joint, 65, 63.5));
                // With set-out 1, this side's cut back is added to the back mark, for example 65 +
                // 10 = 75. Side 2 uses its own cut back even when it borrows the secondary 1 back
                // mark.
                if (1 == (int)Utils.getJointParameter(m_joint, "HorizSetOutSec1", (int)HorizSetOut.ClientAngleEnd))
                {
                    dHorizBeamOffset = dHorizBeamOffset + dInitialSecBeamCutBack;
                }
                nNoBoltsHoriz = (int)Utils.getJointParameter(m_joint, "HorizNoBoltsSec1", 1);
                dHorizSpacing = (double)Utils.getJointParameter(m_joint, "HorizSpacingSec1", Utils.getUnitDependentValue(m_joint, 50, 50.8));
            }
            else
            {
                dHorizBeamOffset = (double)Utils.getJointParameter(m_joint, "HorizBackMarkSec2", Utils.getUnitDependentValue(m_joint, 65, 63.5));
                if (1 == (int)Utils.getJointParameter(m_joint, "HorizSetOutSec2", (int)HorizSetOut.ClientAngleEnd))
                {
                    dHorizBeamOffset = dHorizBeamOffset + dInitialSecBeamCutBack;
                }
                nNoBoltsHoriz = (int)Utils.getJointParameter(m_joint, "HorizNoBoltsSec2", 1);
                dHorizSpacing = (double)Utils.getJointParameter(m_joint, "HorizSpacingSec2", Utils.getUnitDependentValue(m_joint, 50, 50.8));
            }

            /// rows spacing
            _ = (double)Utils.getJointParameter(m_joint, "EdgeDistGroup1", Utils.roundValueUp(dMinimSpacing, 5));
            /// group2
            double dRawDistance2 = dMinimSpacing;
            double dDistance2 = (double)Utils.getJointParameter(m_joint, "DistanceGroup2", dRawDistance2);
            /// group3
            double dRawDistance3 = dMinimSpacing;
            double dDistance3 = (double)Utils.getJointParameter(m_joint, "DistanceGroup3", dRawDistance3);

            int nNoBoltsGroup1 = (int)Utils.getJointParameter(m_joint, "NoBoltsGroup1", 3);
            if (bIncreaseNumberOfRows)
            {
                nNoBoltsGroup1 = nNoBoltsGroup1 + 1;
                m_joint.SetJointParam(nNoBoltsGroup1, "NoBoltsGroup1");
            }
            double dRawSpacingGroup1 = dMinimSpacing;
            double dSpacingGroup1 = (double)Utils.getJointParameter(m_joint, "SpacingGroup1", Utils.roundValueUp(dRawSpacingGroup1, 5));
            int nNoBoltsGroup2 = (int)Utils.getJointParameter(m_joint, "NoBoltsGroup2", 0);
            double dRawSpacingGroup2 = dMinimSpacing;
            double dSpacingGroup2 = (double)Utils.getJointParameter(m_joint, "SpacingGroup2", dRawSpacingGroup2);

            _ = (double)Utils.getJointParameter(m_joint, "BoltsEndDist", dMinimSpacing);
            double dSecBeamEndDist;
            if (nSide == 1)
            {
                // End distance on the secondary leg: leg length less the offset and the spread of
                // the further columns, as on the main face.
                dSecBeamEndDist = m_dfLegLengthOnSec1 - dHorizBeamOffset - dHorizSpacing * (nNoBoltsHoriz - 1);
            }
            else
            {
                dSecBeamEndDist = m_dfLegLengthOnSec2 - dHorizBeamOffset - dHorizSpacing * (nNoBoltsHoriz - 1);
            }
            /// group5
            int nNoBoltsGroup3 = (int)Utils.getJointParameter(m_joint, "NoBoltsGroup3", 0);
            double dRawSpacingGroup3 = dMinimSpacing;
            double dSpacingGroup3 = (double)Utils.getJointParameter(m_joint, "SpacingGroup3", dRawSpacingGroup3);


            // stagger //////////////////
            int nStaggerSec;
            if (nSide == 1)
            {
                nStaggerSec = (int)Utils.getJointParameter(m_joint, "StaggerSec1", (int)PartsStaggered.NONE);
            }
            else
            {
                nStaggerSec = (int)Utils.getJointParameter(m_joint, "StaggerSec2", (int)PartsStaggered.NONE);
            }

            // Uphill stagger on the secondary adds one row to the first group that has rows, and
            // downhill stagger removes one; 3 rows in group 1 become 4 or 2.
            if (nStaggerSec == (int)PartsStaggered.SECONDARY_BEAM_UPHILL)
            {
                if (nNoBoltsGroup1 != 0)
                {
                    nNoBoltsGroup1 = nNoBoltsGroup1 + 1;
                }
                else if (nNoBoltsGroup2 != 0)
                {
                    nNoBoltsGroup2 = nNoBoltsGroup2 + 1;
                }
                else
                {
                    nNoBoltsGroup3 = nNoBoltsGroup3 + 1;
                }
            }
            else if (nStaggerSec == (int)PartsStaggered.SECONDARY_BEAM_DOWNHILL)
            {
                if (nNoBoltsGroup1 != 0)
                {
                    nNoBoltsGroup1 = nNoBoltsGroup1 - 1;
                }
                else if (nNoBoltsGroup2 != 0)
                {
                    nNoBoltsGroup2 = nNoBoltsGroup2 - 1;
                }
                else
                {
                    nNoBoltsGroup3 = nNoBoltsGroup3 - 1;
                }
            }
            // the other one
            int nStaggerAngle = (int)Utils.getJointParameter(m_joint, "StaggerAngle", (int)StaggerAngle.NONE);
            // When the angle stagger follows this side (the main beam setting for side 1,
            // secondary 2 for side 2), one row is dropped from the first group that has rows. This
            // does not happen when the secondary is already staggered downhill.
            if ((nStaggerAngle == (int)StaggerAngle.SAME_AS_MAIN_BEAM && nSide == 1 && (nStaggerSec != (int)PartsStaggered.SECONDARY_BEAM_DOWNHILL)) ||
                (nStaggerAngle == (int)StaggerAngle.SAME_AS_SEC_BEAM_2 && nSide == 2 && (nStaggerSec != (int)PartsStaggered.SECONDARY_BEAM_DOWNHILL)))
            {
                if (nNoBoltsGroup1 != 0)
                {
                    nNoBoltsGroup1 = nNoBoltsGroup1 - 1;
                }
                else if (nNoBoltsGroup2 != 0)
                {
                    nNoBoltsGroup2 = nNoBoltsGroup2 - 1;
                }
                else
                {
                    nNoBoltsGroup3 = nNoBoltsGroup3 - 1;
                }
            }
            /// rows spacing
            BoltPattern1 = new RectangularBoltPattern(m_DesignSystem, nNoBoltsGroup1 + nNoBoltsGroup2 + nNoBoltsGroup3,
                                                                    nNoBoltsHoriz, dBoltDiameter, 3);
            double dEvB = 0;
            for (int i = 1; i < nNoBoltsGroup1; i++)
            {
                BoltPattern1.IntermedDistRows[i] = dSpacingGroup1;
                dEvB = dEvB + dSpacingGroup1;
            }
            if (nNoBoltsGroup2 > 0)
            {
                BoltPattern1.IntermedDistRows[nNoBoltsGroup1] = dDistance2;
                if (nNoBoltsGroup1 != 0)
                {
                    dEvB = dEvB + dDistance2;
                }
                for (int i = 1; i < nNoBoltsGroup2; i++)
                {
                    BoltPattern1.IntermedDistRows[nNoBoltsGroup1 + i] = dSpacingGroup2;
                    dEvB = dEvB + dSpacingGroup2;
                }
            }
            if (nNoBoltsGroup3 > 0)
            {
                BoltPattern1.IntermedDistRows[nNoBoltsGroup1 + nNoBoltsGroup2] = dDistance3;
                if (nNoBoltsGroup1 != 0 || nNoBoltsGroup2 != 0)
                {
                    dEvB = dEvB + dDistance3;
                }
                for (int i = 1; i < nNoBoltsGroup3; i++)
                {
                    BoltPattern1.IntermedDistRows[nNoBoltsGroup1 + nNoBoltsGroup2 + i] = dSpacingGroup3;
                    dEvB = dEvB + dSpacingGroup3;
                }
            }
            double tmpEvT;
            getBoltsEvT(out tmpEvT, nSide, dEvB, false); // first because the ehT must compute the beam depth intersection
            BoltPattern1.evT = tmpEvT;
            double tmpEvB;
            getBoltsEvB(out tmpEvB, nSide);
            BoltPattern1.IntermedDistRows[nNoBoltsGroup1 + nNoBoltsGroup2 + nNoBoltsGroup3] = tmpEvB;

            BoltPattern1.ehL = dHorizBeamOffset; // verify also the situation when the angle is orthogonal on the beam
            // Unlike the main pattern, column entry 0 also stores the back mark.
            BoltPattern1.IntermedDistCols[0] = dHorizBeamOffset;
            for (int i = 1; i < nNoBoltsHoriz; i++)
            {
                BoltPattern1.IntermedDistCols[i] = dHorizSpacing;
            }

            // Entry after the last column holds the end distance on the secondary leg.
            BoltPattern1.IntermedDistCols[nNoBoltsHoriz] = dSecBeamEndDist;


            // slots
            int nSlotsOnPart;
            int nSlotsOnPartDirection;
            double dSlotsOnPartOffset;
            double dSlotsOnPartLength;
            if (nSide == 1)
            {
                nSlotsOnPart = (int)Utils.getJointParameter(m_joint, "SlottedPartsSec1", (int)Slots.NONE);
                nSlotsOnPartDirection = (int)Utils.getJointParameter(m_joint, "SlotDirectionSec1", (int)SlotDirection.HORIZONTAL);
                dSlotsOnPartOffset = (double)Utils.getJointParameter(m_joint, "SlotOffsetSec1", 0d);
                dSlotsOnPartLength = (double)Utils.getJointParameter(m_joint, "SlotLengthSec1", Utils.getUnitDependentValue(m_joint, 50, 50.8));
            }
            else
            {
                nSlotsOnPart = (int)Utils.getJointParameter(m_joint, "SlottedPartsSec2", (int)Slots.NONE);
                nSlotsOnPartDirection = (int)Utils.getJointParameter(m_joint, "SlotDirectionSec2", (int)SlotDirection.HORIZONTAL);
                dSlotsOnPartOffset = (double)Utils.getJointParameter(m_joint, "SlotOffsetSec2", 0d);
                dSlotsOnPartLength = (double)Utils.getJointParameter(m_joint, "SlotLengthSec2", Utils.getUnitDependentValue(m_joint, 50, 50.8));
            }
            // i = 0 is the angle and i = 1 the secondary web. A SlottedParts value of ANGLE,
            // SECONDARY_BEAM or BOTH decides which of them gets the slot.
            for (int i = 0; i < 2; i++)
            {
                if ((i == 0 && (((int)SlottedParts.ANGLE) == nSlotsOnPart || ((int)SlottedParts.BOTH) == nSlotsOnPart)) || (i == 1 && (((int)SlottedParts.SECONDARY_BEAM) == nSlotsOnPart || ((int)SlottedParts.BOTH) == nSlotsOnPart)))
                {
                    if (nSlotsOnPartDirection == (int)SlotDirection.HORIZONTAL)
                    {
                        BoltPattern1.Hole.HorizLength[i] = dSlotsOnPartLength;
                        BoltPattern1.Hole.VertLength[i] = dBoltDiameter + m_dfHoleTolerance;

                        BoltPattern1.Hole.HorizOffset[i] = dSlotsOnPartOffset;
                        BoltPattern1.Hole.VertOffset[i] = 0;

                    }
                    else
                    {
                        BoltPattern1.Hole.HorizLength[i] = dBoltDiameter + m_dfHoleTolerance;
                        BoltPattern1.Hole.VertLength[i] = dSlotsOnPartLength;

                        BoltPattern1.Hole.HorizOffset[i] = 0;
                        BoltPattern1.Hole.VertOffset[i] = dSlotsOnPartOffset;
                    }
                }
                else
                {
                    BoltPattern1.Hole.HorizLength[i] = dBoltDiameter + m_dfHoleTolerance;
                    BoltPattern1.Hole.VertLength[i] = dBoltDiameter + m_dfHoleTolerance;

                    BoltPattern1.Hole.HorizOffset[i] = 0;
                    BoltPattern1.Hole.VertOffset[i] = 0;
                }
            }
            // A welded secondary connection empties the pattern, so the secondary bolt checks find
            // no bolts.
            if ((nSide == 1 && (int)Utils.getJointParameter(m_joint, "WeldAtSec1", 0) == 1)
            || (nSide == 2 && (int)Utils.getJointParameter(m_joint, "WeldAtSec2", 0) == 1))
            {
                BoltPattern1.nh = 0;
                BoltPattern1.nv = 0;
            }

        }
        /// <summary>
        /// Gives the top edge distance of the bolt group. It starts from the edge or distance value
        /// of the first group that has rows. With no shortening set and the angle staggered to this
        /// side, the stagger start distance replaces it, less one spacing if the start is not below
        /// the spacing. On the main face, half a spacing is taken off for MAIN_BEAM or uphill
        /// secondary stagger.
        /// </summary>
        private void getBoltsEvT(out double dEvT, int nSide, double dBoltGroupVertLength, bool boltsOnMain)
        {
            // Minimum spacing is passed through Utils.roundValueUp with step 5 and used as the
            // default for edge and spacing values.
            double dMinimSpacing = Utils.roundValueUp((double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter")) * Utils.getDefaultDBL("C0_MinIntermedDistanceHoles"), 5);
            int nStaggerReferenceAt = (int)Utils.getJointParameter(m_joint, "StaggerReferenceAt", (int)ReferenceStaggeredAt.MAIN_BEAM);
            int nStaggerSetOut = (int)Utils.getJointParameter(m_joint, "StaggerSetOut", (int)StaggerSetOut.USE);
            int nStaggerAngle = (int)Utils.getJointParameter(m_joint, "StaggerAngle", (int)StaggerAngle.NONE);
            int nStaggerShortening = (int)Utils.getJointParameter(m_joint, "StaggerShortening", (int)StaggerShortening.NONE);
            int nStaggerDifferentDist = (int)Utils.getJointParameter(m_joint, "StaggerDifferentDist", (int)ParameterVariation.FIRST_ITEM);
            double dStaggerSetOutDist = (double)Utils.getJointParameter(m_joint, "StaggerSetOutDist", Utils.getUnitDependentValue(m_joint, 80, 76.2));
            double dStaggerStartDist = (double)Utils.getJointParameter(m_joint, "StaggerStartDist", Utils.getUnitDependentValue(m_joint, 40, 38.1));
            double dStaggerEndDist = (double)Utils.getJointParameter(m_joint, "StaggerEndDist", Utils.getUnitDependentValue(m_joint, 80, 76.2));

            double dBoltsEdgeDist = 0;
            double dIntermedSpacing = 0;
            if ((int)Utils.getJointParameter(m_joint, "NoBoltsGroup1", 3) > 0)
            {
                dBoltsEdgeDist = (double)Utils.getJointParameter(m_joint, "EdgeDistGroup1", dMinimSpacing);
                dIntermedSpacing = (double)Utils.getJointParameter(m_joint, "SpacingGroup1", Utils.roundValueUp(dMinimSpacing, 5));
            }
            else if ((int)Utils.getJointParameter(m_joint, "NoBoltsGroup2", 0) > 0)
            {
                dBoltsEdgeDist = (double)Utils.getJointParameter(m_joint, "DistanceGroup2", dMinimSpacing);
                dIntermedSpacing = (double)Utils.getJointParameter(m_joint, "SpacingGroup2", Utils.roundValueUp(dMinimSpacing, 5));
            }
            else
            {
                dBoltsEdgeDist = (double)Utils.getJointParameter(m_joint, "DistanceGroup3", dMinimSpacing);
                dIntermedSpacing = (double)Utils.getJointParameter(m_joint, "SpacingGroup3", Utils.roundValueUp(dMinimSpacing, 5));
            }
            dEvT = dBoltsEdgeDist;
            if (nStaggerShortening == ((int)StaggerShortening.NONE) || nStaggerShortening == ((int)StaggerShortening.NO_STAGGER))
            {
                if (nStaggerAngle == (int)StaggerAngle.SAME_AS_MAIN_BEAM && nSide == 1
                || nStaggerAngle == (int)StaggerAngle.SAME_AS_SEC_BEAM_2 && nSide == 2)
                {
                    // For example, start 40 with spacing 75 gives 40, and start 100 with spacing
                    // 75 gives 25.
                    if (dStaggerStartDist < dIntermedSpacing)
                    {
                        dEvT = dStaggerStartDist;
                    }
                    else
                    {
                        dEvT = dStaggerStartDist - dIntermedSpacing;
                    }
                }

            }

            int nStaggerSec;
            if (nSide == 1)
            {
                nStaggerSec = (int)Utils.getJointParameter(m_joint, "StaggerSec1", (int)PartsStaggered.NONE);
            }
            else
            {
                nStaggerSec = (int)Utils.getJointParameter(m_joint, "StaggerSec2", (int)PartsStaggered.NONE);
            }

            if (boltsOnMain)
            {
                if (nStaggerSec == ((int)PartsStaggered.MAIN_BEAM) || nStaggerSec == ((int)PartsStaggered.SECONDARY_BEAM_UPHILL))
                {
                    // For example, edge 35 with spacing 75 becomes 35 − 37.5 = −2.5.
                    dEvT = dEvT - dIntermedSpacing / 2d;
                }
            }
        }
        /// <summary>
        /// Gives the bottom end distance, BoltsEndDist by default. With the angle staggered to this
        /// side, shortening NONE substitutes the stagger start distance (first item) or end
        /// distance. BOTH_ENDS_0_5_X substitutes the same value, less one spacing when it is not
        /// below the spacing. Downhill or BOTH secondary stagger then adds half a spacing.
        /// </summary>
        private void getBoltsEvB(out double dEvB, int nSide)
        {
            double dMinimSpacing = Utils.roundValueUp((double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter")) * Utils.getDefaultDBL("C0_MinIntermedDistanceHoles"), 5);
            int nStaggerReferenceAt = (int)Utils.getJointParameter(m_joint, "StaggerReferenceAt", (int)ReferenceStaggeredAt.MAIN_BEAM);
            int nStaggerSetOut = (int)Utils.getJointParameter(m_joint, "StaggerSetOut", (int)StaggerSetOut.USE);
            int nStaggerAngle = (int)Utils.getJointParameter(m_joint, "StaggerAngle", (int)StaggerAngle.NONE);
            int nStaggerShortening = (int)Utils.getJointParameter(m_joint, "StaggerShortening", (int)StaggerShortening.NONE);
            int nStaggerDifferentDist = (int)Utils.getJointParameter(m_joint, "StaggerDifferentDist", (int)ParameterVariation.FIRST_ITEM);
            double dStaggerSetOutDist = (double)Utils.getJointParameter(m_joint, "StaggerSetOutDist", Utils.getUnitDependentValue(m_joint, 80, 76.2));
            double dStaggerStartDist = (double)Utils.getJointParameter(m_joint, "StaggerStartDist", Utils.getUnitDependentValue(m_joint, 40, 38.1));
            double dStaggerEndDist = (double)Utils.getJointParameter(m_joint, "StaggerEndDist", Utils.getUnitDependentValue(m_joint, 80, 76.2));

            double dBoltsEndDist = (double)Utils.getJointParameter(m_joint, "BoltsEndDist", dMinimSpacing);
            dEvB = dBoltsEndDist;
            double dIntermedSpacing = 0;
            if ((int)Utils.getJointParameter(m_joint, "NoBoltsGroup1", 3) > 0)
            {
                dIntermedSpacing = (double)Utils.getJointParameter(m_joint, "SpacingGroup1", Utils.roundValueUp(dMinimSpacing, 5));
            }
            else if ((int)Utils.getJointParameter(m_joint, "NoBoltsGroup2", 0) > 0)
            {
                dIntermedSpacing = (double)Utils.getJointParameter(m_joint, "SpacingGroup2", Utils.roundValueUp(dMinimSpacing, 5));
            }
            else
            {
                dIntermedSpacing = (double)Utils.getJointParameter(m_joint, "SpacingGroup3", Utils.roundValueUp(dMinimSpacing, 5));
            }
            if ((nSide == 1 && nStaggerAngle == (int)StaggerAngle.SAME_AS_MAIN_BEAM) ||
                        (nSide == 2 && nStaggerAngle == (int)StaggerAngle.SAME_AS_SEC_BEAM_2))
            {
                if (nStaggerShortening == (int)StaggerShortening.NONE)
                {
                    // The FIRST_ITEM choice selects the stagger start distance; any other choice
                    // selects the end distance.
                    if (nStaggerDifferentDist == (int)ParameterVariation.FIRST_ITEM) // staggered after first
                    {
                        dEvB = dStaggerStartDist;
                    }
                    else
                    {
                        dEvB = dStaggerEndDist;
                    }
                }
                else if (nStaggerShortening == (int)StaggerShortening.BOTH_ENDS_0_5_X)
                {
                    double dHalfLengthOfStaggeredBoltRows = 0;
                    if (nStaggerDifferentDist == (int)ParameterVariation.FIRST_ITEM) // staggered after first
                    {
                        dHalfLengthOfStaggeredBoltRows = dStaggerStartDist;
                    }
                    else
                    {
                        dHalfLengthOfStaggeredBoltRows = dStaggerEndDist;
                    }
                    // For example, 80 against spacing 75 gives 5, while 40 stays 40.
                    if (dHalfLengthOfStaggeredBoltRows < dIntermedSpacing)
                    {
                        dEvB = dHalfLengthOfStaggeredBoltRows;
                    }
                    else
                    {
                        dEvB = dHalfLengthOfStaggeredBoltRows - dIntermedSpacing;
                    }
                }
            }
            int nStaggerSec;
            if (nSide == 1)
            {
                nStaggerSec = (int)Utils.getJointParameter(m_joint, "StaggerSec1", (int)PartsStaggered.NONE);
            }
            else
            {
                nStaggerSec = (int)Utils.getJointParameter(m_joint, "StaggerSec2", (int)PartsStaggered.NONE);
            }

            if (nStaggerSec == (int)PartsStaggered.SECONDARY_BEAM_DOWNHILL || nStaggerSec == (int)PartsStaggered.BOTH)
            {
                // For example, end distance 35 with spacing 75 becomes 35 + 37.5 = 72.5.
                dEvB = dEvB + dIntermedSpacing / 2d;
            }
        }
        /// <summary>
        /// cope data on inputs
        /// </summary>
        private void computeCopeData4Presize(int nSide)
        {
            // Configured fit distances are the defaults for cope length and depth when the joint
            // has no value of its own.
            double dFitDistFlangeOuter = Utils.getDefaultDBL("C203_FitDistFlangeOuter");
            double dFitDistFlangeSide = Utils.getDefaultDBL("C203_FitDistFlangeSide");

            // Estimates the copes from parameters and profile sizes without touching the model.
            // Lengths are converted from their reference (main flange edge or web) by subtracting
            // the cut back. Depths are converted only when both beams are rotated against each
            // other. Options then switch copes off and negatives become 0; the results and the
            // remaining web depth go into this side's fields.
            AstSTEELAUTOMATIONLib.IBeam MainBeam = (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0];
            AstSTEELAUTOMATIONLib.IBeam SecBeam = (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[nSide];
            double dMainBeamHeight = MainBeam.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_d);
            double dMainBeamFlangeWidth = MainBeam.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_B);
            double dMainBeamWebThickness = MainBeam.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tw);
            double dMainBeamFlangeThickness = MainBeam.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tf);
            /// get secondary beam cope measures
            double dSecBeamHeight = SecBeam.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_d);
            double dSecBeamFlangeThickness = SecBeam.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tf);
            double dSecBeamRootRadius = SecBeam.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_R);
            double dAngleCutBack;
            double dTopCopeLength, dBottomCopeLength, dTopCopeDepth, dBottomCopeDepth;
            int nTopCopeLengthRule, nTopCopeDepthRule, nBottomCopeLengthRule, nBottomCopeDepthRule;
            int nTopCopeOption, nBottomCopeOption;
            if (nSide == 1)
            {
                dAngleCutBack = m_dfCutBack1;
                nTopCopeOption = (int)Utils.getJointParameter(m_joint, "TopCopeSec1", 0);
                nBottomCopeOption = (int)Utils.getJointParameter(m_joint, "BottomCopeSec1", 0);
                dTopCopeLength = (double)Utils.getJointParameter(m_joint, "TopCopeLengthSec1", dFitDistFlangeOuter);
                dTopCopeDepth = (double)Utils.getJointParameter(m_joint, "TopCopeDepthSec1", dFitDistFlangeSide);
                dBottomCopeLength = (double)Utils.getJointParameter(m_joint, "BottomCopeLengthSec1", dFitDistFlangeOuter);
                dBottomCopeDepth = (double)Utils.getJointParameter(m_joint, "BottomCopeDepthSec1", dFitDistFlangeSide);
                nTopCopeLengthRule = (int)Utils.getJointParameter(m_joint, "TopCopeSetting4LengthSec1", (int)CopeTopFaceOrigin.ON_BEAM_FLANGE);
                nTopCopeDepthRule = (int)Utils.getJointParameter(m_joint, "TopCopeSetting4DepthSec1", (int)CopeDepthOrigin.ON_BEAM_WEB);
                nBottomCopeLengthRule = (int)Utils.getJointParameter(m_joint, "BottomCopeSetting4LengthSec1", (int)CopeBottomFaceOrigin.ON_BEAM_FLANGE);
                nBottomCopeDepthRule = (int)Utils.getJointParameter(m_joint, "BottomCopeSetting4DepthSec1", (int)CopeDepthOrigin.ON_BEAM_WEB);
            }
            else
            {
                dAngleCutBack = m_dfCutBack2;
                nTopCopeOption = (int)Utils.getJointParameter(m_joint, "TopCopeSec2", 0);
                nBottomCopeOption = (int)Utils.getJointParameter(m_joint, "BottomCopeSec2", 0);
                dTopCopeLength = (double)Utils.getJointParameter(m_joint, "TopCopeLengthSec2", dFitDistFlangeOuter);
                dTopCopeDepth = (double)Utils.getJointParameter(m_joint, "TopCopeDepthSec2", dFitDistFlangeSide);
                dBottomCopeLength = (double)Utils.getJointParameter(m_joint, "BottomCopeLengthSec2", dFitDistFlangeOuter);
                dBottomCopeDepth = (double)Utils.getJointParameter(m_joint, "BottomCopeDepthSec2", dFitDistFlangeSide);
                nTopCopeLengthRule = (int)Utils.getJointParameter(m_joint, "TopCopeSetting4LengthSec2", (int)CopeTopFaceOrigin.ON_BEAM_FLANGE);
                nTopCopeDepthRule = (int)Utils.getJointParameter(m_joint, "TopCopeSetting4DepthSec2", (int)CopeDepthOrigin.ON_BEAM_WEB);
                nBottomCopeLengthRule = (int)Utils.getJointParameter(m_joint, "BottomCopeSetting4LengthSec2", (int)CopeBottomFaceOrigin.ON_BEAM_FLANGE);
                nBottomCopeDepthRule = (int)Utils.getJointParameter(m_joint, "BottomCopeSetting4DepthSec2", (int)CopeDepthOrigin.ON_BEAM_WEB);
            }
            // Rotation is tested both ways. Both true selects the depth rules below; otherwise
            // copes still at the FIRST_ITEM option are dropped.
            Utils.isMainBeamRotated(MainBeam, SecBeam, out bool bIsMainBeamRotated, true);
            Utils.isMainBeamRotated(SecBeam, MainBeam, out bool bIsSecBeamRotated, true);
            // get cope geometircal measures
            // length
            switch (nTopCopeLengthRule)
            {
                // Flange reference: half the main flange overhang is added and the cut back
                // subtracted, for example 50 + (200 − 10)/2 − 10 = 135.
                case (int)CopeTopFaceOrigin.ON_BEAM_FLANGE:
                    {
                        dTopCopeLength = dTopCopeLength + (dMainBeamFlangeWidth - dMainBeamWebThickness) / 2d - dAngleCutBack;
                    }
                    break;
                // Web reference: half the main web and the cut back are subtracted, for example 50
                // − 10/2 − 10 = 35.
                case (int)CopeTopFaceOrigin.ON_BEAM_WEB:
                    {
                        dTopCopeLength = dTopCopeLength - dMainBeamWebThickness / 2d - dAngleCutBack;
                    }
                    break;
            }
            // length
            switch (nBottomCopeLengthRule)
            {
                case (int)CopeBottomFaceOrigin.ON_BEAM_FLANGE:
                    {
                        dBottomCopeLength = dBottomCopeLength + (dMainBeamFlangeWidth - dMainBeamWebThickness) / 2d - dAngleCutBack;
                    }
                    break;
                case (int)CopeBottomFaceOrigin.ON_BEAM_WEB:
                    {
                        dBottomCopeLength = dBottomCopeLength - dMainBeamWebThickness / 2d - dAngleCutBack;
                    }
                    break;
            }
            // depth
            getDirection4Top(MainBeam, SecBeam, out AstSTEELAUTOMATIONLib.IVector3d cutUpDownDir);
            // Vertical offset between the beams along the up direction from getDirection4Top. It
            // shifts the top and bottom depths in opposite directions.
            double dVerticalOffset = Utils.getVerticalMiddleOffset(MainBeam, SecBeam, cutUpDownDir);
            //CASE: free rotation case
            if (bIsMainBeamRotated && bIsSecBeamRotated)
            {
                // the angle is fitted on the internal face of each beam
                switch (nTopCopeDepthRule)
                {
                    // From the main top flange: the input less half the depth difference and the
                    // offset, for example 40 − (500 − 400)/2 − 0 = −10, later clamped to 0. The
                    // web reference also adds the main flange thickness, and CHECK_FLANCH uses the
                    // secondary flange plus root radius.
                    case (int)CopeDepthOrigin.ON_BEAM_FLANGE:
                        {
                            dTopCopeDepth = dTopCopeDepth - (dMainBeamHeight - dSecBeamHeight) / 2d - dVerticalOffset;
                        }
                        break;
                    case (int)CopeDepthOrigin.ON_BEAM_WEB:
                        {
                            dTopCopeDepth = dTopCopeDepth - (dMainBeamHeight - dSecBeamHeight) / 2d + dMainBeamFlangeThickness - dVerticalOffset;
                        }
                        break;
                    case (int)CopeDepthOrigin.CHECK_FLANCH:
                        {
                            dTopCopeDepth = dSecBeamFlangeThickness + dSecBeamRootRadius;
                        }
                        break;
                }
            }
            //CASE: free rotation case
            if (bIsMainBeamRotated && bIsSecBeamRotated)
            {
                // the angle is fitted on the internal face of each beam
                switch (nBottomCopeDepthRule)
                {
                    case (int)CopeDepthOrigin.ON_BEAM_FLANGE:
                        {
                            // The bottom depth mirrors the top rule but adds the vertical offset
                            // instead of subtracting it.
                            dBottomCopeDepth = dBottomCopeDepth - (dMainBeamHeight - dSecBeamHeight) / 2d + dVerticalOffset;
                        }
                        break;
                    case (int)CopeDepthOrigin.ON_BEAM_WEB:
                        {
                            dBottomCopeDepth = dBottomCopeDepth - (dMainBeamHeight - dSecBeamHeight) / 2d + dMainBeamFlangeThickness + dVerticalOffset;
                        }
                        break;
                    case (int)CopeDepthOrigin.CHECK_FLANCH:
                        {
                            dBottomCopeDepth = dSecBeamFlangeThickness + dSecBeamRootRadius;
                        }
                        break;
                }
            }

            /// check if the cope is approved
            if (!bIsMainBeamRotated || (bIsMainBeamRotated && !bIsSecBeamRotated))
            {
                if (nTopCopeOption == (int)ParameterVariation.FIRST_ITEM)
                {
                    dTopCopeLength = 0;
                    dTopCopeDepth = 0;
                }
                if (nBottomCopeOption == (int)ParameterVariation.FIRST_ITEM)
                {
                    dBottomCopeLength = 0;
                    dBottomCopeDepth = 0;
                }
            }
            // Any option other than FIRST_ITEM or CUSTOM switches the cope off.
            if (nTopCopeOption != (int)ParameterVariation.FIRST_ITEM && nTopCopeOption != (int)ParameterVariation.CUSTOM)
            {
                dTopCopeLength = 0;
                dTopCopeDepth = 0;
            }
            if (nBottomCopeOption != (int)ParameterVariation.FIRST_ITEM && nBottomCopeOption != (int)ParameterVariation.CUSTOM)
            {
                dBottomCopeLength = 0;
                dBottomCopeDepth = 0;
            }
            // correct value if negative ones
            if (dTopCopeLength < 0)
            {
                // Negative results from the subtractions above are clamped to 0.
                dTopCopeLength = 0;
            }
            if (dTopCopeDepth < 0)
            {
                dTopCopeDepth = 0;
            }
            if (dBottomCopeLength < 0)
            {
                dBottomCopeLength = 0;
            }
            if (dBottomCopeDepth < 0)
            {
                dBottomCopeDepth = 0;
            }
            if (nSide == 1)
            {
                m_dfTopCopeLength1 = dTopCopeLength;
                m_dfBottomCopeLength1 = dBottomCopeLength;
                m_dfTopCopeDepth1 = dTopCopeDepth;
                m_dfBottomCopeDepth1 = dBottomCopeDepth;
                // Remaining web depth, for example 400 − 35 − 0 = 365.
                m_dfSecBeamMinHeight1 = dSecBeamHeight - dTopCopeDepth - dBottomCopeDepth;
            }
            else
            {
                m_dfTopCopeLength2 = dTopCopeLength;
                m_dfBottomCopeLength2 = dBottomCopeLength;
                m_dfTopCopeDepth2 = dTopCopeDepth;
                m_dfBottomCopeDepth2 = dBottomCopeDepth;
                m_dfSecBeamMinHeight2 = dSecBeamHeight - dTopCopeDepth - dBottomCopeDepth;
            }
        }
        /// <summary>
        /// compute cope required length / depth
        /// </summary>
        private void computeCopeData(int nSide)
        {
            /// --> IMPORTANT if we do not fit the model, we can not trust the snippet data!!!! <--
            AstSTEELAUTOMATIONLib.IBeam MainBeam = (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0];
            // Measures the copes on the modelled secondary. It finds which secondary end meets the
            // main beam and builds a cut plane just past that face. Lines are intersected with the
            // secondary's cope and bolting bodies; the distances between the first and last hits
            // give the cope depths, cope lengths and remaining web depth. An exception makes
            // CheckJoint fall back to computeCopeData4Presize.
            AstSTEELAUTOMATIONLib.IBeam SecBeam = (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[nSide];
            // Both modelers come from SecBeam: MainBeamModeler holds its cope-context body and
            // SecBeam1Modeler its bolting-geometry body.
            AstSTEELAUTOMATIONLib.IAstModeler MainBeamModeler = SecBeam.getAstModeler(AstSTEELAUTOMATIONLib.eBodyContext.BodyContext_Cope);
            AstSTEELAUTOMATIONLib.IAstModeler SecBeam1Modeler = SecBeam.getAstModeler(AstSTEELAUTOMATIONLib.eBodyContext.BodyContext_BoltingGeometry);
            AstSTEELAUTOMATIONLib.ICS3d CSIn = null, CSOut = null;
            AstSTEELAUTOMATIONLib.eBeamEnd MainBeamIntersectionSecStart = default(AstSTEELAUTOMATIONLib.eBeamEnd), MainBeamIntersectionSecEnd = default(AstSTEELAUTOMATIONLib.eBeamEnd);
            // getCutOuterCS reports which secondary end meets the main beam. Those end values
            // choose the shortening feature used below and whether the directions are reversed.
            SecBeam.getCutOuterCS(true, MainBeam, ref CSIn,
                ref CSOut, ref MainBeamIntersectionSecStart, ref MainBeamIntersectionSecEnd, true);

            /// retrieving the outer plane normal vector of the main beam
            /// at the start/end of the sec beam
            AstSTEELAUTOMATIONLib.IVector3d YAxisOnMainBeam = SecBeam.PhysicalCSStart.XAxis;
            if (MainBeamIntersectionSecEnd == AstSTEELAUTOMATIONLib.eBeamEnd.EndStart)
            {
                YAxisOnMainBeam = SecBeam.PhysicalCSStart.XAxis;
            }
            AstSTEELAUTOMATIONLib.IVector3d NormalOnMainBeamOuterPlane = SecBeam.PhysicalCSStart.XAxis;
            AstSTEELAUTOMATIONLib.ICS3d WCS = SecBeam.PhysicalCSStart;
            // A beam shortening at the end that meets the main beam supplies the outer-face normal
            // and the coordinate system. Without one, the secondary's start X axis and start
            // coordinate system stay in use.
            for (int i = 0; i < (int)SecBeam.getFeatures().Count; i++)
            {
                if (SecBeam.getFeatures()[i].Type == AstSTEELAUTOMATIONLib.eFeatureType.FeatureType_BeamShortening)
                {
                    if (((AstSTEELAUTOMATIONLib.IBeamShortening)SecBeam.getFeatures()[i]).BeamEnd == MainBeamIntersectionSecStart)
                    {
                        NormalOnMainBeamOuterPlane = ((AstSTEELAUTOMATIONLib.IBeamShortening)SecBeam.getFeatures()[i]).Normal;
                        WCS = ((AstSTEELAUTOMATIONLib.IBeamShortening)SecBeam.getFeatures()[i]).cs;
                    }
                }
            }
            // When the secondary meets the main beam at its end, both directions are reversed.
            if (MainBeamIntersectionSecStart == AstSTEELAUTOMATIONLib.eBeamEnd.EndEnd)
            {
                YAxisOnMainBeam.Multiply(-1);
                NormalOnMainBeamOuterPlane.Multiply(-1);
            }
            /// we set the origin to the outer side to be sure, it intersects all beam internal planes
            ///   .--  outer plane
            /// ==     SecBeam
            /// ==     main beam
            AstSTEELAUTOMATIONLib.IPoint3d OriginPoint1 = WCS.Origin;
            // The origin is moved by −0.001 times the normal before the cut plane is built, as the
            // diagram above shows.
            NormalOnMainBeamOuterPlane.Multiply(-0.001);
            OriginPoint1.Add(NormalOnMainBeamOuterPlane);
            DSCGEOMCOMLib.plane SecBeamCutPlane = new DSCGEOMCOMLib.planeClass();
            SecBeamCutPlane.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)OriginPoint1, (DSCGEOMCOMLib.Vector3d)SecBeam.PhysicalCSStart.XAxis); // main beam outer wall

            DSCGEOMCOMLib.plane SecWebPlane = new DSCGEOMCOMLib.planeClass();
            SecWebPlane.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)SecBeam.PhysicalCSMid.Origin, (DSCGEOMCOMLib.Vector3d)SecBeam.PhysicalCSMid.XAxis); // bottom of the sec beam
            DSCGEOMCOMLib.plane SecUpHillInMachinePlane = new DSCGEOMCOMLib.planeClass();
            SecUpHillInMachinePlane.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)SecBeam.PhysicalCSMid.Origin, (DSCGEOMCOMLib.Vector3d)SecBeam.PhysicalCSMid.ZAxis); // sec beam web with max height (length of the line)

            /// project the origin onto the outer plane
            AstSTEELAUTOMATIONLib.IPoint3d SecPoint = SecBeam.PhysicalCSMid.Origin;
            /// intersect a line with the main beam flange, by order with the main beam web


            string sProfilefaceFrom = Utils.getBeamType(SecBeam); // same orientation of the secondary beam
            AstSTEELAUTOMATIONLib.IVector3d vOnFace = null;
            // For W, C and U profiles the reference point is replaced by the point of the
            // profile's machine-CS reference axis.
            if (sProfilefaceFrom == "W" || sProfilefaceFrom == "C" || sProfilefaceFrom == "U")
            {
                SecBeam.getRefAxisWCS(AstSTEELAUTOMATIONLib.eProfRefAxis.ProfMachineCS_OS, ref SecPoint, ref vOnFace);
            }

            // The point is projected onto the cut plane along YAxisOnMainBeam, so every later line
            // starts in that plane.
            SecPoint.Project((AstSTEELAUTOMATIONLib.IPlane)SecBeamCutPlane, YAxisOnMainBeam); // project onto the main beam outer plane

            /// project the secondary beam extrude direction onto the outer plane of the main bea
            DSCGEOMCOMLib.Line3d SecLine = new DSCGEOMCOMLib.Line3dClass();
            DSCGEOMCOMLib.Line3d SecProjLine = new DSCGEOMCOMLib.Line3dClass();
            AstSTEELAUTOMATIONLib.IVector3d SecMidNormal = SecBeam.PhysicalCSMid.ZAxis;
            SecMidNormal.Project((AstSTEELAUTOMATIONLib.IPlane)SecBeamCutPlane);
            SecLine.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)SecPoint, (DSCGEOMCOMLib.Vector3d)SecMidNormal);
            SecProjLine.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)SecBeam.PhysicalCSMid.Origin, (DSCGEOMCOMLib.Vector3d)SecMidNormal);

            /// just another direction to be sure
            //// up/down
            AstSTEELAUTOMATIONLib.IPoint3dArray IntersectionPointsMainBeamForUpDown = SecBeam1Modeler.intersectWithLine((AstSTEELAUTOMATIONLib.ILine3d)SecProjLine);
            // Two lines along the projected Z axis: one through the mid origin against the bolting
            // body, one through the projected point against the cope body. The bolting hits are
            // then moved onto the cut plane so that both sets lie in one plane.
            AstSTEELAUTOMATIONLib.IPoint3dArray IntersectionPointsSecForDownUp = MainBeamModeler.intersectWithLine((AstSTEELAUTOMATIONLib.ILine3d)SecLine);
            for (int i = 0; i < (int)IntersectionPointsMainBeamForUpDown.Count; i++)
            {
                IntersectionPointsMainBeamForUpDown[i].Project((AstSTEELAUTOMATIONLib.IPlane)SecBeamCutPlane, YAxisOnMainBeam);
            }

            // Both sets need hits. The span between the first and last cope hits is the remaining
            // web depth. After sorting along the up direction, first to first gives the top cope
            // depth and last to last the bottom, each projected into the web plane.
            if (IntersectionPointsSecForDownUp.Count > 0 && IntersectionPointsMainBeamForUpDown.Count > 0)
            {
                if (nSide == 1)
                {
                    m_dfSecBeamMinHeight1 = IntersectionPointsSecForDownUp[0].DistanceTo(IntersectionPointsSecForDownUp[IntersectionPointsSecForDownUp.Count - 1]);
                }
                else
                {
                    m_dfSecBeamMinHeight2 = IntersectionPointsSecForDownUp[0].DistanceTo(IntersectionPointsSecForDownUp[IntersectionPointsSecForDownUp.Count - 1]);
                }
                Utils.SortPoints(ref IntersectionPointsSecForDownUp, SecMidNormal);
                Utils.SortPoints(ref IntersectionPointsMainBeamForUpDown, SecMidNormal);

                SecMidNormal = IntersectionPointsMainBeamForUpDown[0].Subtract(IntersectionPointsSecForDownUp[0]);
                SecMidNormal.Project((AstSTEELAUTOMATIONLib.IPlane)SecWebPlane); ;
                if (nSide == 1)
                {
                    m_dfTopCopeDepth1 = SecMidNormal.Length;
                }
                else
                {
                    m_dfTopCopeDepth2 = SecMidNormal.Length;
                }
                int nIndex = IntersectionPointsMainBeamForUpDown.Count - 1;
                int nIndex2 = IntersectionPointsSecForDownUp.Count - 1;
                SecMidNormal = IntersectionPointsMainBeamForUpDown[nIndex].Subtract(IntersectionPointsSecForDownUp[nIndex2]);
                SecMidNormal.Project((AstSTEELAUTOMATIONLib.IPlane)SecWebPlane); ;
                if (nSide == 1)
                {
                    m_dfBottomCopeDepth1 = SecMidNormal.Length;
                }
                else
                {
                    m_dfBottomCopeDepth2 = SecMidNormal.Length;
                }
            }

            /// length of the cope
            if (IntersectionPointsMainBeamForUpDown.Count > 0)
            {
                // Cope lengths: a line along the main-face direction from the top (then the
                // bottom) bolting hit meets the cope body. The gap to the nearest hit, projected
                // into the uphill plane, is the length.
                SecLine.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)IntersectionPointsMainBeamForUpDown[0], (DSCGEOMCOMLib.Vector3d)YAxisOnMainBeam);
                AstSTEELAUTOMATIONLib.IPoint3dArray IntersectionPointsMainBeamNormal = MainBeamModeler.intersectWithLine((AstSTEELAUTOMATIONLib.ILine3d)SecLine);
                if (IntersectionPointsMainBeamNormal.Count > 0)
                {
                    Utils.SortPoints(ref IntersectionPointsMainBeamNormal, YAxisOnMainBeam);
                    SecMidNormal = IntersectionPointsMainBeamNormal[0].Subtract(IntersectionPointsMainBeamForUpDown[0]);
                    SecMidNormal.Project((AstSTEELAUTOMATIONLib.IPlane)SecUpHillInMachinePlane);
                    if (nSide == 1)
                    {
                        m_dfTopCopeLength1 = SecMidNormal.Length;
                    }
                    else
                    {
                        m_dfTopCopeLength2 = SecMidNormal.Length;
                    }
                }
                int nIndex0 = IntersectionPointsMainBeamForUpDown.Count - 1;
                SecLine.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)IntersectionPointsMainBeamForUpDown[nIndex0], (DSCGEOMCOMLib.Vector3d)YAxisOnMainBeam);
                AstSTEELAUTOMATIONLib.IPoint3dArray IntersectionPointsMainBeamNormal2 = MainBeamModeler.intersectWithLine((AstSTEELAUTOMATIONLib.ILine3d)SecLine);
                if (IntersectionPointsMainBeamNormal2.Count > 0)
                {
                    Utils.SortPoints(ref IntersectionPointsMainBeamNormal2, YAxisOnMainBeam);
                    SecMidNormal = IntersectionPointsMainBeamNormal2[0].Subtract(IntersectionPointsMainBeamForUpDown[nIndex0]);
                    SecMidNormal.Project((AstSTEELAUTOMATIONLib.IPlane)SecUpHillInMachinePlane);
                    if (nSide == 1)
                    {
                        m_dfBottomCopeLength1 = SecMidNormal.Length;
                    }
                    else
                    {
                        m_dfBottomCopeLength2 = SecMidNormal.Length;
                    }
                }
            }
            // When the cope top direction is set opposite to the beam Z axis, the top and bottom
            // values for this side are swapped. Only the branch matching nSide runs.
            if (((int)Utils.getJointParameter(m_joint, "TopDir4CopeIsSameAsZAxisBeam1", 1) == 0) && (nSide == 1))
            {
                double dTmp;
                dTmp = m_dfBottomCopeLength1;
                m_dfBottomCopeLength1 = m_dfTopCopeLength1;
                m_dfTopCopeLength1 = dTmp;
                dTmp = m_dfBottomCopeDepth1;
                m_dfBottomCopeDepth1 = m_dfTopCopeDepth1;
                m_dfTopCopeDepth1 = dTmp;
            }
            else if (((int)Utils.getJointParameter(m_joint, "TopDir4CopeIsSameAsZAxisBeam2", 1) == 0) && (nSide == 2))
            {
                double dTmp;
                dTmp = m_dfBottomCopeLength2;
                m_dfBottomCopeLength2 = m_dfTopCopeLength2;
                m_dfTopCopeLength2 = dTmp;
                dTmp = m_dfBottomCopeDepth2;
                m_dfBottomCopeDepth2 = m_dfTopCopeDepth2;
                m_dfTopCopeDepth2 = dTmp;
            }
        }
        /// <summary>
        /// Reads this side's angle profile and stores its thickness (Tf) and leg lengths. With
        /// LongLegSideSide 1 the depth leg goes on the main beam and the width leg on the
        /// secondary; otherwise the reverse. Side 2 reads its own parameters only when AnglesSide1
        /// is not 0; with 0 both sides take the side 1 angle.
        /// </summary>
        private void getAngleData(int nSide)
        {
            string sInternalCaseAngleType, sInternalCaseAngleSize;
            // Default angle type and size come from the configured internal case name, split into
            // type and size.
            string sInternalCase = Utils.getDefaultSTR("C0_HyperSectionW");
            int nLongLegOnMainFace;
            int nUseSameAngleType = (int)Utils.getJointParameter(m_joint, "AnglesSide1", 0);
            Utils.splitBeamsInternalName(sInternalCase, out sInternalCaseAngleType, out sInternalCaseAngleSize);
            if (nUseSameAngleType == 0 || nSide == 1)
            {
                sInternalCaseAngleType = (string)Utils.getJointParameter(m_joint, "AngleTypeSide1", sInternalCaseAngleType);
                sInternalCaseAngleSize = (string)Utils.getJointParameter(m_joint, "AngleSizeSide1", sInternalCaseAngleSize);
                nLongLegOnMainFace = (int)Utils.getJointParameter(m_joint, "LongLegSideSide1", 0);
            }
            else
            {
                sInternalCaseAngleType = (string)Utils.getJointParameter(m_joint, "AngleTypeSide2", sInternalCaseAngleType);
                sInternalCaseAngleSize = (string)Utils.getJointParameter(m_joint, "AngleSizeSide2", sInternalCaseAngleSize);
                nLongLegOnMainFace = (int)Utils.getJointParameter(m_joint, "LongLegSideSide2", 0);
            }
            DSCPROFILESACCESSCOMLib.ProfType tmpProfType = new DSCPROFILESACCESSCOMLib.ProfTypeClass();
            tmpProfType.createProfType(sInternalCaseAngleType, sInternalCaseAngleSize);
            if (nSide == 1)
            {
                m_dfAngleThickness1 = tmpProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.ProfCommonData_Tf);
                if (nLongLegOnMainFace == 1)
                {
                    m_dfLegLengthOnMain1 = tmpProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.ProfCommonData_d);
                    m_dfLegLengthOnSec1 = tmpProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.ProfCommonData_B);
                }
                else
                {
                    m_dfLegLengthOnSec1 = tmpProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.ProfCommonData_d);
                    m_dfLegLengthOnMain1 = tmpProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.ProfCommonData_B);
                }

            }
            else
            {
                m_dfAngleThickness2 = tmpProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.ProfCommonData_Tf);
                if (nLongLegOnMainFace == 1)
                {
                    m_dfLegLengthOnMain2 = tmpProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.ProfCommonData_d);
                    m_dfLegLengthOnSec2 = tmpProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.ProfCommonData_B);
                }
                else
                {
                    m_dfLegLengthOnSec2 = tmpProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.ProfCommonData_d);
                    m_dfLegLengthOnMain2 = tmpProfType.getGeometricalData(DSCPROFILESACCESSCOMLib.eProfCommonData.ProfCommonData_B);
                }
            }
        }
        /// <summary>
        /// min length of single angle: bolted as main beam
        /// and on the other side as sec beam
        /// </summary>
        /// <param name="nSide"></param>
        private void computeAngleLength(int nSide)
        {
            // Angle length is the bolt group extent plus the top edge and bottom end. For example,
            // 3 rows at 75 give 150, and with 35 and 35 that makes 220. With the angle staggered
            // to this side and the stagger start below the spacing of the first group that has
            // rows, one spacing is removed: 220 − 75 = 145.
            double dBoltsDiam = Utils.roundValueUp((double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter")) * Utils.getDefaultDBL("C0_MinIntermedDistanceHoles"), 5);
            double dMinimSpacing = dBoltsDiam;
            _ = (double)Utils.getJointParameter(m_joint, "EdgeDistGroup1", Utils.roundValueUp(dMinimSpacing, 5));
            double dRawDistance2 = dMinimSpacing;
            double dDistance2 = (double)Utils.getJointParameter(m_joint, "DistanceGroup2", dRawDistance2);
            double dRawDistance3 = dMinimSpacing;
            double dDistance3 = (double)Utils.getJointParameter(m_joint, "DistanceGroup3", dRawDistance3);
            int nNoBoltsGroup1 = (int)Utils.getJointParameter(m_joint, "NoBoltsGroup1", 3);
            int nNoBoltsGroup2 = (int)Utils.getJointParameter(m_joint, "NoBoltsGroup2", 0);
            int nNoBoltsGroup3 = (int)Utils.getJointParameter(m_joint, "NoBoltsGroup3", 0);
            double dRawSpacingGroup1 = dMinimSpacing;
            double dSpacingGroup1 = (double)Utils.getJointParameter(m_joint, "SpacingGroup1", Utils.roundValueUp(dRawSpacingGroup1, 5));
            double dRawSpacingGroup2 = dMinimSpacing;
            double dSpacingGroup2 = (double)Utils.getJointParameter(m_joint, "SpacingGroup2", dRawSpacingGroup2);
            double dRawSpacingGroup3 = dMinimSpacing;
            double dSpacingGroup3 = (double)Utils.getJointParameter(m_joint, "SpacingGroup3", dRawSpacingGroup3);
            _ = (double)Utils.getJointParameter(m_joint, "BoltsEndDist", dMinimSpacing);
            double dBoltGroupLength = 0;
            int i;
            // The extent is summed as in the pattern builders, but with the unadjusted group
            // counts from the joint.
            for (i = 1; i < nNoBoltsGroup1; i++)
            {
                dBoltGroupLength = dBoltGroupLength + dSpacingGroup1;

            }
            if (nNoBoltsGroup2 > 0)
            {
                if (nNoBoltsGroup1 != 0)
                {
                    dBoltGroupLength = dBoltGroupLength + dDistance2;
                }
                for (i = 1; i < nNoBoltsGroup2; i++)
                {
                    dBoltGroupLength = dBoltGroupLength + dSpacingGroup2;
                }
            }
            if (nNoBoltsGroup3 > 0)
            {
                if ((nNoBoltsGroup1 != 0) || (nNoBoltsGroup2 != 0))
                {
                    dBoltGroupLength = dBoltGroupLength + dDistance3;
                }
                for (i = 1; i < nNoBoltsGroup3; i++)
                {
                    dBoltGroupLength = dBoltGroupLength + dSpacingGroup3;
                }
            }
            /// take bolt EvT & EvB along main
            double dBoltEvT;
            double dBoltEvB;
            // The top and bottom distances are the same ones the secondary pattern uses, so the
            // angle covers that pattern's rows plus its edges.
            getBoltsEvT(out dBoltEvT, nSide, dBoltGroupLength, false);
            getBoltsEvB(out dBoltEvB, nSide);

            /// stagger
            int nStaggerAngle = (int)Utils.getJointParameter(m_joint, "StaggerAngle", (int)StaggerAngle.NONE);
            double dStaggerStartDist = (double)Utils.getJointParameter(m_joint, "StaggerStartDist", Utils.getUnitDependentValue(m_joint, 40, 38.1));
            if (nSide == 1)
            {
                m_dfAngleLength1 = dBoltGroupLength + dBoltEvT + dBoltEvB;
                if (nStaggerAngle == (int)StaggerAngle.SAME_AS_MAIN_BEAM && (dStaggerStartDist < dSpacingGroup1 && nNoBoltsGroup1 > 0
                    || dStaggerStartDist < dSpacingGroup2 && nNoBoltsGroup2 > 0 && nNoBoltsGroup1 == 0
                    || dStaggerStartDist < dSpacingGroup3 && nNoBoltsGroup3 > 0 && nNoBoltsGroup1 == 0 && nNoBoltsGroup2 == 0))
                {
                    if (nNoBoltsGroup1 > 0)
                    {
                        m_dfAngleLength1 = m_dfAngleLength1 - dSpacingGroup1;
                    }
                    else if (nNoBoltsGroup2 > 0)
                    {
                        m_dfAngleLength1 = m_dfAngleLength1 - dSpacingGroup2;
                    }
                    else
                    {
                        m_dfAngleLength1 = m_dfAngleLength1 - dSpacingGroup3;
                    }
                }
            }
            else
            {
                m_dfAngleLength2 = dBoltGroupLength + dBoltEvT + dBoltEvB;
                if (nStaggerAngle == (int)StaggerAngle.SAME_AS_SEC_BEAM_2 && (dStaggerStartDist < dSpacingGroup1 && nNoBoltsGroup1 > 0
                    || dStaggerStartDist < dSpacingGroup2 && nNoBoltsGroup2 > 0 && nNoBoltsGroup1 == 0
                    || dStaggerStartDist < dSpacingGroup3 && nNoBoltsGroup3 > 0 && nNoBoltsGroup1 == 0 && nNoBoltsGroup2 == 0))
                {
                    if (nNoBoltsGroup1 > 0)
                    {
                        m_dfAngleLength2 = m_dfAngleLength2 - dSpacingGroup1;
                    }
                    else if (nNoBoltsGroup2 > 0)
                    {
                        m_dfAngleLength2 = m_dfAngleLength2 - dSpacingGroup2;
                    }
                    else
                    {
                        m_dfAngleLength2 = m_dfAngleLength2 - dSpacingGroup3;
                    }
                }
            }
        }
        /// <summary>
        /// Vertical offset of this side's angle top, built from several parts. Half the height
        /// difference between the secondaries applies when the stagger reference is the other beam.
        /// Then come the set-out rule and the stagger start shift, half a spacing for secondary
        /// stagger, and for rotated beams half the difference from the main depth.
        /// </summary>
        private double getAngleTopOffsetToBeam(int nSide)
        {
            double dRetVal = 0;
            AstSTEELAUTOMATIONLib.IBeam SecBeam1 = (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[1];
            AstSTEELAUTOMATIONLib.IBeam SecBeam2 = (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[2];
            AstSTEELAUTOMATIONLib.IVector3d V1 = SecBeam1.PhysicalCSMid.ZAxis;
            AstSTEELAUTOMATIONLib.IVector3d V2 = SecBeam2.PhysicalCSMid.ZAxis;
            DSCGEOMCOMLib.Vector3d UpDir = new DSCGEOMCOMLib.Vector3dClass(); UpDir.Create(0, 0, 1);
            double dAngle1 = UpDir.GetAngle((DSCGEOMCOMLib.Vector3d)V1);
            double dAngle2 = UpDir.GetAngle((DSCGEOMCOMLib.Vector3d)V2);

            double dHeight1, dHeight2;
            double dSizeA1 = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_d);
            // The height is the section depth when the secondary's Z axis lies within 0.01 rad of
            // global up or down, and the flange width otherwise.
            if (dAngle1 < 0.01 || System.Math.Abs(dAngle1 - System.Math.PI) < 0.01)
                dHeight1 = SecBeam1.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_d);
            else
                dHeight1 = SecBeam1.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_B);
            if (dAngle2 < 0.01 || System.Math.Abs(dAngle2 - System.Math.PI) < 0.01)
                dHeight2 = SecBeam2.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_d);
            else
                dHeight2 = SecBeam2.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_B);

            int nEnlargment = (int)Utils.getJointParameter(m_joint, "StaggerReferenceAt", (int)ReferenceStaggeredAt.MAIN_BEAM);
            int nSetOutDistFrom = (int)Utils.getJointParameter(m_joint, "StaggerSetOut", (int)StaggerSetOut.USE);
            double dSetOutDist = (double)Utils.getJointParameter(m_joint, "StaggerSetOutDist", Utils.getUnitDependentValue(m_joint, 80, 76.2));
            int nStaggerAngle = (int)Utils.getJointParameter(m_joint, "StaggerAngle", (int)StaggerAngle.NONE);
            int nStaggerShortening = (int)Utils.getJointParameter(m_joint, "StaggerShortening", (int)StaggerShortening.NONE);
            double dStaggerStartDist = (double)Utils.getJointParameter(m_joint, "StaggerStartDist", Utils.getUnitDependentValue(m_joint, 40, 38.1));
            int nStaggerShow = (int)Utils.getJointParameter(m_joint, "StaggerDifferentDist", (int)ParameterVariation.FIRST_ITEM);


            double dStaggerOffset = 0;
            // For example, heights 400 and 500 with side 1 referenced to secondary 1 give (500 −
            // 400)/2 = 50.
            if (nSide == 1 && nEnlargment == (int)ReferenceStaggeredAt.SECONDARY_BEAM_1)
            {
                dStaggerOffset = (dHeight2 - dHeight1) / 2d;
            }
            else if (nSide == 2 && nEnlargment == (int)ReferenceStaggeredAt.MAIN_BEAM)
            {
                dStaggerOffset = (dHeight1 - dHeight2) / 2d;
            }
            double dBoltGroupLength = 0;
            double dMinIntermedDist = 0;
            double dIntermedDist = Utils.roundValueUp((double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter")) * Utils.getDefaultDBL("C0_MinIntermedDistanceHoles"), 5);
            if ((int)Utils.getJointParameter(m_joint, "NoBoltsGroup1", 3) != 0)
            {
                dBoltGroupLength = (double)Utils.getJointParameter(m_joint, "EdgeDistGroup1", Utils.roundValueUp(dIntermedDist, 5));
                dMinIntermedDist = (double)Utils.getJointParameter(m_joint, "SpacingGroup1", Utils.roundValueUp(dIntermedDist, 5));
            }
            else if ((int)Utils.getJointParameter(m_joint, "NoBoltsGroup2", 0) != 0)
            {
                dBoltGroupLength = (double)Utils.getJointParameter(m_joint, "DistanceGroup2", dIntermedDist);
                dMinIntermedDist = (double)Utils.getJointParameter(m_joint, "SpacingGroup2", dIntermedDist);
            }
            else if ((int)Utils.getJointParameter(m_joint, "NoBoltsGroup3", 0) != 0)
            {
                dBoltGroupLength = (double)Utils.getJointParameter(m_joint, "DistanceGroup3", dIntermedDist);
                dMinIntermedDist = (double)Utils.getJointParameter(m_joint, "SpacingGroup3", dIntermedDist);
            }
            dRetVal = dRetVal + dStaggerOffset;

            // SET_OT_BOLT_EDGE adds the set-out distance, and USE adds the first edge distance
            // less the set-out, for example 35 − 80 = −45. Any other option recomputes the angle
            // length and takes off half the gap between height and angle length; height 400 with
            // angle 220 gives −90.
            if (nSetOutDistFrom == (int)StaggerSetOut.SET_OT_BOLT_EDGE)
            {
                dRetVal = dRetVal + dSetOutDist;
            }
            else if (nSetOutDistFrom == (int)StaggerSetOut.USE)
            {
                dRetVal = dRetVal + dBoltGroupLength - dSetOutDist;
            }
            else
            {
                computeAngleLength(nSide);
                if (nSide == 1)
                {
                    if (dHeight1 > m_dfAngleLength1)
                    {
                        dRetVal = dRetVal - (dHeight1 - m_dfAngleLength1) / 2d;
                    }
                    else
                    {
                        dRetVal = dRetVal + (dHeight1 - m_dfAngleLength1) / 2d;
                    }
                }
                else
                {
                    if (dHeight2 > m_dfAngleLength2)
                    {
                        dRetVal = dRetVal - (dHeight2 - m_dfAngleLength2) / 2d;
                    }
                    else
                    {
                        dRetVal = dRetVal + (dHeight2 - m_dfAngleLength2) / 2d;
                    }
                }
            }
            // With the angle staggered to this side and no BOTH_ENDS shortening, the first edge
            // and spacing are replaced by the stagger start, for example −35 − 75 + 40 = −70.
            if ((nStaggerAngle == (int)StaggerAngle.SAME_AS_MAIN_BEAM && nSide == 1 && nStaggerShortening != (int)StaggerShortening.BOTH_ENDS_0_5_X) ||
                (nStaggerAngle == (int)StaggerAngle.SAME_AS_SEC_BEAM_2 && nSide == 2 && nStaggerShortening != (int)StaggerShortening.BOTH_ENDS_0_5_X))
            {
                dRetVal = dRetVal - dBoltGroupLength - dMinIntermedDist + dStaggerStartDist;
            }
            int nStaggerSec;
            if (nSide == 1)
            {
                nStaggerSec = (int)Utils.getJointParameter(m_joint, "StaggerSec1", (int)PartsStaggered.NONE);
            }
            else
            {
                nStaggerSec = (int)Utils.getJointParameter(m_joint, "StaggerSec2", (int)PartsStaggered.NONE);
            }
            // Uphill or BOTH secondary stagger adds half a spacing, and MAIN_BEAM or downhill
            // takes it off; spacing 75 moves the offset by 37.5.
            if (nStaggerSec == (int)PartsStaggered.SECONDARY_BEAM_UPHILL || nStaggerSec == (int)PartsStaggered.BOTH)
            {
                dRetVal = dRetVal + dMinIntermedDist / 2d;
            }
            else if (nStaggerSec == (int)PartsStaggered.MAIN_BEAM || nStaggerSec == (int)PartsStaggered.SECONDARY_BEAM_DOWNHILL)
            {
                dRetVal = dRetVal - dMinIntermedDist / 2d;
            }

            // for rotated beams only
            Utils.isMainBeamRotated(((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[1]), ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]), out var isRotated, true);
            // When secondary 1 is rotated against the main beam, half the difference between the
            // main depth and this side's height is taken off; main 500 with height 400 gives −50.
            if (isRotated)
            {
                if (nSide == 1 && !Utils.Equals(dSizeA1, dHeight1))
                {
                    dRetVal = dRetVal - (dSizeA1 - dHeight1) / 2d;
                }
                else if (nSide == 2 && !Utils.Equals(dSizeA1, dHeight2))
                {
                    dRetVal = dRetVal - (dSizeA1 - dHeight2) / 2d;
                }
            }
            return dRetVal;
        }
        /// <summary>
        /// Difference between the free lengths below the two angles on the main depth. Main 400
        /// with angles 220 and 160 and top offsets 0 and 30 gives 180 − 210 = −30.
        /// </summary>
        private double getAngle1BottomOffsetToAngle2(double dTopOffset1, double dTopOffset2)
        {
            double dRetVal = 0;
            double dLength1 = 0, dLength2 = 0;
            double dSizeA1 = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_d);
            dLength1 = dSizeA1 - m_dfAngleLength1 - dTopOffset1;
            dLength2 = dSizeA1 - m_dfAngleLength2 - dTopOffset2;
            dRetVal = dLength1 - dLength2;
            return dRetVal;
        }
        /// <summary>
        /// Vertical start of the secondary bolt rows, built from the same parts as
        /// getAngleTopOffsetToBeam. The differences: the height offset between the secondaries
        /// comes from getTopOffsetBtwSecBeams, the centring rule adds the set-out distance, and the
        /// sum is negated before this side's top cope depth is added.
        /// </summary>
        private double getBoltRowsStartDistOffsetToBeam(RectangularBoltPattern BoltPattern, bool bMainBeam, int nSide)
        {
            double dRetVal = 0;
            AstSTEELAUTOMATIONLib.IBeam SecBeam1 = (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[1];
            AstSTEELAUTOMATIONLib.IBeam SecBeam2 = (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[2];
            AstSTEELAUTOMATIONLib.IVector3d V1 = SecBeam1.PhysicalCSMid.ZAxis;
            AstSTEELAUTOMATIONLib.IVector3d V2 = SecBeam2.PhysicalCSMid.ZAxis;
            DSCGEOMCOMLib.Vector3d UpDir = new DSCGEOMCOMLib.Vector3dClass(); UpDir.Create(0, 0, 1);
            double dAngle1 = (double)UpDir.GetAngle((DSCGEOMCOMLib.Vector3d)V1);
            double dAngle2 = (double)UpDir.GetAngle((DSCGEOMCOMLib.Vector3d)V2);
            double dHeight1;
            if (dAngle1 < 0.01 || System.Math.Abs(dAngle1 - System.Math.PI) < 0.01)
                dHeight1 = SecBeam1.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_d);
            else
                dHeight1 = SecBeam1.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_B);
            double dHeight2;
            if (dAngle2 < 0.01 || System.Math.Abs(dAngle2 - System.Math.PI) < 0.01)
                dHeight2 = SecBeam2.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_d);
            else
                dHeight2 = SecBeam2.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_B);

            int nEnlargment = (int)Utils.getJointParameter(m_joint, "StaggerReferenceAt", (int)ReferenceStaggeredAt.MAIN_BEAM);
            int nSetOutDistFrom = (int)Utils.getJointParameter(m_joint, "StaggerSetOut", (int)StaggerSetOut.USE);
            double dSetOutDist = (double)Utils.getJointParameter(m_joint, "StaggerSetOutDist", Utils.getUnitDependentValue(m_joint, 80, 76.2));
            int nStaggerAngle = (int)Utils.getJointParameter(m_joint, "StaggerAngle", (int)StaggerAngle.NONE);
            int nStaggerShortening = (int)Utils.getJointParameter(m_joint, "StaggerShortening", (int)StaggerShortening.NONE);
            double dStaggerStartDist = (double)Utils.getJointParameter(m_joint, "StaggerStartDist", Utils.getUnitDependentValue(m_joint, 40, 38.1));
            int nStaggerShow = (int)Utils.getJointParameter(m_joint, "StaggerDifferentDist", (int)ParameterVariation.FIRST_ITEM);

            double Ev = 0;
            // Ev is the signed distance between the tops of the two secondaries at the main beam.
            getTopOffsetBtwSecBeams((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0], (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[1],
                                     (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[2], out Ev);
            double dStaggerOffset = 0;
            if (nSide == 1 && nEnlargment == (int)ReferenceStaggeredAt.SECONDARY_BEAM_1)
            {
                dStaggerOffset = -Ev;
            }
            else if (nSide == 2 && nEnlargment == (int)ReferenceStaggeredAt.MAIN_BEAM)
            {
                dStaggerOffset = Ev;
            }

            // the angle must start on the outer side of the beam web, this doesn't mean it starts from 0
            double dBoltGroupLength = 0;
            double dMinIntermedDist = 0;
            double dIntermedDist = Utils.roundValueUp((double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter")) * Utils.getDefaultDBL("C0_MinIntermedDistanceHoles"), 5);
            if ((int)Utils.getJointParameter(m_joint, "NoBoltsGroup1", 3) != 0)
            {
                dBoltGroupLength = (double)Utils.getJointParameter(m_joint, "EdgeDistGroup1", Utils.roundValueUp(dIntermedDist, 5));
                dMinIntermedDist = (double)Utils.getJointParameter(m_joint, "SpacingGroup1", Utils.roundValueUp(dIntermedDist, 5));
            }
            else if ((int)Utils.getJointParameter(m_joint, "NoBoltsGroup2", 0) != 0)
            {
                dBoltGroupLength = (double)Utils.getJointParameter(m_joint, "DistanceGroup2", dIntermedDist);
                dMinIntermedDist = (double)Utils.getJointParameter(m_joint, "SpacingGroup2", dIntermedDist);
            }
            else if ((int)Utils.getJointParameter(m_joint, "NoBoltsGroup3", 0) != 0)
            {
                dBoltGroupLength = (double)Utils.getJointParameter(m_joint, "DistanceGroup3", dIntermedDist);
                dMinIntermedDist = (double)Utils.getJointParameter(m_joint, "SpacingGroup3", dIntermedDist);
            }
            dRetVal = dRetVal + dStaggerOffset;

            // Same set-out options as getAngleTopOffsetToBeam. In the centring case the set-out
            // distance is added, for example (400 − 220)/2 + 80 = 170.
            if (nSetOutDistFrom == (int)StaggerSetOut.SET_OT_BOLT_EDGE)
            {
                dRetVal = dRetVal + dSetOutDist;
            }
            else if (nSetOutDistFrom == (int)StaggerSetOut.USE)
            {
                dRetVal = dRetVal + dBoltGroupLength - dSetOutDist;
            }
            else
            {
                computeAngleLength(nSide);
                if (nSide == 1)
                {
                    dRetVal = dRetVal + (dHeight1 - m_dfAngleLength1) / 2d + dSetOutDist;
                }
                else
                {
                    dRetVal = dRetVal + ((dHeight2 - m_dfAngleLength2) / 2d) + dSetOutDist;
                }
            }
            // As in getAngleTopOffsetToBeam, a stagger to this side replaces the first edge and
            // spacing with the stagger start distance.
            if ((nSide == 1 && nStaggerAngle == (int)StaggerAngle.SAME_AS_MAIN_BEAM && nStaggerShortening != (int)StaggerShortening.BOTH_ENDS_0_5_X) ||
                (nSide == 2 && nStaggerAngle == (int)StaggerAngle.SAME_AS_SEC_BEAM_2 && nStaggerShortening != (int)StaggerShortening.BOTH_ENDS_0_5_X))
            {
                dRetVal = dRetVal - dBoltGroupLength - dMinIntermedDist + dStaggerStartDist;
            }
            int nStaggerSec;
            if (nSide == 1)
            {
                nStaggerSec = (int)Utils.getJointParameter(m_joint, "StaggerSec1", (int)PartsStaggered.NONE);
            }
            else
            {
                nStaggerSec = (int)Utils.getJointParameter(m_joint, "StaggerSec2", (int)PartsStaggered.NONE);
            }
            // Half a spacing added for uphill or BOTH secondary stagger, taken off for MAIN_BEAM
            // or downhill.
            if (nStaggerSec == (int)PartsStaggered.SECONDARY_BEAM_UPHILL || nStaggerSec == (int)PartsStaggered.BOTH)
            {
                dRetVal = dRetVal + dMinIntermedDist / 2;
            }
            else if (nStaggerSec == (int)PartsStaggered.MAIN_BEAM || nStaggerSec == (int)PartsStaggered.SECONDARY_BEAM_DOWNHILL)
            {
                dRetVal = dRetVal - dMinIntermedDist / 2;
            }
            // The sign is flipped and then the top cope depth added: a sum of 45 with a 30 cope
            // gives −45 + 30 = −15.
            dRetVal = dRetVal * (-1);
            if (nSide == 1)
            {
                dRetVal = dRetVal + m_dfTopCopeDepth1;
            }
            else
            {
                dRetVal = dRetVal + m_dfTopCopeDepth2;
            }
            return dRetVal;
        }
        /// <summary>
        /// Signed distance between the tops of both secondaries at the main beam. Each mid origin
        /// is projected onto its cut plane, then onto planes through the main mid origin. Each
        /// point is moved up by half its section depth, divided by the sine of the X axis tilt when
        /// that sine exceeds 1e-6. The result is positive when secondary 2's top lies in the up
        /// direction from secondary 1's.
        /// </summary>
        private void getTopOffsetBtwSecBeams(AstSTEELAUTOMATIONLib.IBeam mainBeam, AstSTEELAUTOMATIONLib.IBeam secBeam1, AstSTEELAUTOMATIONLib.IBeam secBeam2, out double dTopOffset)
        {
            dTopOffset = 0;
            AstSTEELAUTOMATIONLib.ICS3d CSI1 = null, CSI2 = null, csMain = null;
            AstSTEELAUTOMATIONLib.eBeamEnd endOnMain1 = default(AstSTEELAUTOMATIONLib.eBeamEnd), endOnMain2 = default(AstSTEELAUTOMATIONLib.eBeamEnd);
            secBeam1.getCutOuterCS(false, mainBeam, ref CSI1, ref csMain, ref endOnMain1, ref endOnMain2, true);
            secBeam2.getCutOuterCS(false, mainBeam, ref CSI2, ref csMain, ref endOnMain1, ref endOnMain2, true);
            AstSTEELAUTOMATIONLib.IPlane tmpPlane1 = (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();
            AstSTEELAUTOMATIONLib.IPlane tmpPlane2 = (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();
            tmpPlane1.CreateFromPointAndNormal(CSI1.Origin, CSI1.ZAxis);
            tmpPlane2.CreateFromPointAndNormal(CSI2.Origin, CSI2.ZAxis);
            /// intersect a line with the main beam flange, by order with the main beam web
            AstSTEELAUTOMATIONLib.IPoint3d pSec1 = secBeam1.PhysicalCSMid.Origin;
            AstSTEELAUTOMATIONLib.IPoint3d pSec2 = secBeam2.PhysicalCSMid.Origin;
            pSec1.Project(tmpPlane1, secBeam1.PhysicalCSMid.XAxis);
            pSec2.Project(tmpPlane2, secBeam2.PhysicalCSMid.XAxis);
            AstSTEELAUTOMATIONLib.IPlane tmpPlane = (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();
            tmpPlane.CreateFromPointAndNormal(mainBeam.PhysicalCSMid.Origin, mainBeam.PhysicalCSMid.XAxis);
            pSec1.orthoProject(tmpPlane);
            pSec2.orthoProject(tmpPlane);
            tmpPlane.CreateFromPointAndNormal(mainBeam.PhysicalCSMid.Origin, CSI1.ZAxis);
            pSec1.orthoProject(tmpPlane);
            pSec2.orthoProject(tmpPlane);
            getDirection4Top(mainBeam, secBeam1, out AstSTEELAUTOMATIONLib.IVector3d axisVoffset);
            /// calculate the height of the beams until the intersection
            double dSecHeight1 = secBeam1.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_d);
            double dSecHeight2 = secBeam2.getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_d);

            AstSTEELAUTOMATIONLib.IVector3d vOnFace = secBeam1.PhysicalCSMid.XAxis;
            vOnFace.Project(tmpPlane1);
            // The sine of the tilt between the secondary's X axis and its projection scales the
            // depth; below 1e-6 the plain depth is kept.
            double dAngle = System.Math.Sin(vOnFace.GetAngle(secBeam1.PhysicalCSMid.XAxis));
            if (dAngle > 0.000001)
            {
                dSecHeight1 /= dAngle;
            }
            vOnFace = secBeam2.PhysicalCSMid.XAxis;
            vOnFace.Project(tmpPlane2);
            dAngle = System.Math.Sin(vOnFace.GetAngle(secBeam2.PhysicalCSMid.XAxis));
            if (dAngle > 0.000001)
            {
                dSecHeight2 /= dAngle;
            }
            /// add
            axisVoffset.Normalize();
            // The same up vector is normalized and rescaled for each beam, so each top sits half
            // of its own depth above its projected point.
            axisVoffset.Multiply(dSecHeight1 / 2d);
            pSec1.Add(axisVoffset);
            axisVoffset.Normalize();
            axisVoffset.Multiply(dSecHeight2 / 2d);
            pSec2.Add(axisVoffset);
            AstSTEELAUTOMATIONLib.IVector3d Recto = pSec2.Subtract(pSec1);
            // The distance is positive only when the vector between the tops points the same way
            // as the up direction, within 0.1.
            if (Recto.IsCodirectionalWithTol(axisVoffset, 0.1))
            {
                dTopOffset = pSec1.DistanceTo(pSec2);
            }
            else
            {
                dTopOffset = -pSec1.DistanceTo(pSec2);
            }
        }
        /// <summary>
        /// Up direction for a secondary: the Z axis of the system from
        /// Utils.getCoordSystemForTopOfSecondary, projected onto the plane through the secondary's
        /// connecting end that is normal to its local Y axis there.
        /// </summary>
        private void getDirection4Top(AstSTEELAUTOMATIONLib.IBeam mainBeam, AstSTEELAUTOMATIONLib.IBeam secBeam, out AstSTEELAUTOMATIONLib.IVector3d vDownUp)
        {

            Utils.getCoordSystemForTopOfSecondary(mainBeam, secBeam, out DSCGEOMCOMLib.CS3d CSIntersectsMainBeam);
            getIntersectionPoint(mainBeam, secBeam, out AstSTEELAUTOMATIONLib.IPoint3d ptIntersection);
            vDownUp = (AstSTEELAUTOMATIONLib.IVector3d)CSIntersectsMainBeam.ZAxis;


            AstSTEELAUTOMATIONLib.IVector3d vNormal = secBeam.getCSAtPoint(ptIntersection).YAxis;
            AstSTEELAUTOMATIONLib.IPlane plProject = (AstSTEELAUTOMATIONLib.IPlane)new DSCGEOMCOMLib.planeClass();
            plProject.CreateFromPointAndNormal(ptIntersection, vNormal);
            vDownUp.Project(plProject);

        }
        /// <summary>
        /// Returns the secondary's start point or end point, whichever end getCutOuterCS reports at
        /// the main beam.
        /// </summary>
        private void getIntersectionPoint(AstSTEELAUTOMATIONLib.IBeam mainBeam, AstSTEELAUTOMATIONLib.IBeam secBeam, out AstSTEELAUTOMATIONLib.IPoint3d ptIntersection)
        {
            AstSTEELAUTOMATIONLib.ICS3d ziloInsideCS = null, ziloOutsideCS = null;
            AstSTEELAUTOMATIONLib.eBeamEnd MainBeamIntersectionSecStart = default(AstSTEELAUTOMATIONLib.eBeamEnd), MainBeamIntersectionSecEnd = default(AstSTEELAUTOMATIONLib.eBeamEnd);
            secBeam.getCutOuterCS(true, mainBeam, ref ziloInsideCS, ref ziloOutsideCS, ref MainBeamIntersectionSecStart, ref MainBeamIntersectionSecEnd, true);
            if (MainBeamIntersectionSecStart == AstSTEELAUTOMATIONLib.eBeamEnd.EndStart)
            {
                ptIntersection = secBeam.StartPoint;

            }
            else
            {
                ptIntersection = secBeam.EndPoint;

            }
        }
        /// <summary>
        /// Lets Utils.useSituationParameter act on the bolt, angle orientation, weld, stagger and
        /// cut back parameters. SetPresizeValues calls it right after writing its own bolt values.
        /// </summary>
        private void setSituationPresizeValues()
        {
            Utils.useSituationParameter(m_joint, "BoltsStandard");
            Utils.useSituationParameter(m_joint, "BoltsMaterial");
            Utils.useSituationParameter(m_joint, "BoltsSet");
            Utils.useSituationParameter(m_joint, "BoltsDiameter");
            Utils.useSituationParameter(m_joint, "LongLegSideSide1");
            Utils.useSituationParameter(m_joint, "LongLegSideSide2");
            Utils.useSituationParameter(m_joint, "WeldAtMain");
            Utils.useSituationParameter(m_joint, "WeldAtSec1");
            Utils.useSituationParameter(m_joint, "WeldAtSec2");
            Utils.useSituationParameter(m_joint, "StaggerSec1");
            Utils.useSituationParameter(m_joint, "StaggerSec2");
            Utils.useSituationParameter(m_joint, "CutBackSide1");
            Utils.useSituationParameter(m_joint, "CutBackSide2");
        }
        /// <param name="bUsedForChecking">if true then add also the material from created objetcs else set the</param>
        private void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName)
        {
            // Loads all per-run state. This covers the configured defaults overridden by module
            // data, standard, thread condition, report format, design system and electrode
            // strength. It also covers forces per side and case with their projected and combined
            // values, angle sizes, materials, hole tolerance, bolt diameter and cut backs. Every
            // later step reads these fields.
            string sWeldElectrode;
            int nNAStandard,
            nUFLType,
            nBoltThreadCondition, nReportFormat;
            Utils.getConfigurationData(out sWeldElectrode, out nNAStandard, out m_nDefaultUniformLoad, out nUFLType, out nBoltThreadCondition, out m_nBoltCheckMethod);

            // Each module-specific value overrides its configured one. The thread condition's
            // fallback is 0, giving N, whatever the configuration says.
            nNAStandard = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultNAStandard", nNAStandard);
            m_nDefaultUniformLoad = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultUniformLoad", m_nDefaultUniformLoad);

            nUFLType = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "UFLType", nUFLType);

            sWeldElectrode = (string)Utils.getJointNSAModuleSpecificData(m_joint, this, "WeldElectrode", sWeldElectrode);
            nBoltThreadCondition = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", (int)0); // none
            m_nBoltCheckMethod = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltCheckMethod", m_nBoltCheckMethod);
            nReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
            if (nBoltThreadCondition == 0)
            {
                m_BoltThreadCondition = eBoltThreadCondition.N;
            }
            else
            {
                m_BoltThreadCondition = eBoltThreadCondition.X;
            }

            // Any standard value other than LRFD selects ASD.
            if (nNAStandard == (int)NAStandard.LRFD)
            {
                m_NAStandard = NAStandard.LRFD;
            }
            else
            {
                m_NAStandard = NAStandard.ASD;
            }
            if (nReportFormat == 0)
            {
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
            }
            else
            {
                m_DetailedReportFormat = eDetailedReportFormat.HTML;
            }
            m_DesignSystem = DesignSystem.Metric;
            // Starts as Metric, and Utils.getDesignSystem may change it from the joint.
            Utils.getDesignSystem(m_joint, ref m_DesignSystem);

            m_dfFEXX = Utils.getFEXXValue(sWeldElectrode);

            // AutomaticValues defaults to 1 (uniform-load force) unless the joint uses detailed
            // torsors; module data can override it.
            int nAutomaticValues = 1;
            if (((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_joint).UseDetailedTorsors)
            {
                nAutomaticValues = 0;
            }
            nAutomaticValues = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "AutomaticValues", nAutomaticValues);
            Utils.getBeamUniformLoadEffort((AstSTEELAUTOMATIONLib.IStraightBeam)m_joint.InputObjects[0],
                                              (AstSTEELAUTOMATIONLib.IStraightBeam)m_joint.InputObjects[1], m_NAStandard, out m_dfTRPlastic, out m_dfTRElastic, out m_dfVR,
                                              out double dMaxAxialForce, out double dMaxShearForce);

            if (1 == nAutomaticValues)
            {
                bShowLoadCaseName = false;
                m_sCaseName1 = new string[1];
                m_dfV1 = new double[1];
                m_dfP1 = new double[1];
                m_dfV1_proj = new double[1];
                m_dfP1_proj = new double[1];
                if (m_nDefaultUniformLoad == (int)UniformLoadType.BY_STANDARD)
                {
                    // One automatic case: V is the standard reaction or the plastic or elastic
                    // reaction, chosen by the load settings, and P is 0.
                    m_dfV1[0] = m_dfVR;
                }
                else
                {
                    if (nUFLType == (int)UniformLoadType.PLASTIC_ANALYSIS)
                    {
                        m_dfV1[0] = m_dfTRPlastic;
                    }
                    else
                    {
                        m_dfV1[0] = m_dfTRElastic;
                    }
                }
                m_dfP1[0] = 0;
            }
            else
            {
                bShowLoadCaseName = true;
                // With load cases, forces and names for side 1 come from Utils.computeTheEfforts.
                // The projected arrays are sized to match and filled further down.
                Utils.computeTheEfforts(m_joint, (AstSTEELAUTOMATIONLib.IJointLoadingCases)m_joint.GetJointNSAModuleLoadingCases(this),
                    m_joint.UseDetailedTorsors, out double[] arMoments, out m_dfP1, out m_dfV1, out m_sCaseName1, 1);
                m_dfP1_proj = new double[m_sCaseName1.Length];
                m_dfV1_proj = new double[m_sCaseName1.Length];
                // A single case whose name starts with SimpleMax is reported like automatic
                // values, without case names.
                if (m_sCaseName1.Length == 1)
                {
                    if (m_sCaseName1[0].StartsWith("SimpleMax"))
                    {
                        bShowLoadCaseName = false;
                    }
                }
            }
            // The same steps repeat for secondary 2 using AutomaticValues2, overwriting the
            // reaction fields. bShowLoadCaseName ends with the value set in this second part.
            nAutomaticValues = 1;
            if (((AstSTEELAUTOMATIONLib.IStressModuleJoint)m_joint).UseDetailedTorsors)
            {
                nAutomaticValues = 0;
            }
            nAutomaticValues = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "AutomaticValues2", nAutomaticValues);
            Utils.getBeamUniformLoadEffort((AstSTEELAUTOMATIONLib.IStraightBeam)m_joint.InputObjects[0],
                                              (AstSTEELAUTOMATIONLib.IStraightBeam)m_joint.InputObjects[2], m_NAStandard, out m_dfTRPlastic, out m_dfTRElastic, out m_dfVR,
                                              out dMaxAxialForce, out dMaxShearForce);
            if (1 == nAutomaticValues)
            {
                bShowLoadCaseName = false;
                m_sCaseName2 = new string[1];
                m_dfV2 = new double[1];
                m_dfP2 = new double[1];
                m_dfV2_proj = new double[1];
                m_dfP2_proj = new double[1];
                if (m_nDefaultUniformLoad == (int)UniformLoadType.BY_STANDARD)
                {
                    m_dfV2[0] = m_dfVR;
                }
                else
                {
                    if (nUFLType == (int)UniformLoadType.PLASTIC_ANALYSIS)
                    {
                        m_dfV2[0] = m_dfTRPlastic;
                    }
                    else
                    {
                        m_dfV2[0] = m_dfTRElastic;
                    }
                }
                m_dfP2[0] = 0;
            }
            else
            {
                bShowLoadCaseName = true;
                Utils.computeTheEfforts(m_joint, (AstSTEELAUTOMATIONLib.IJointLoadingCases)m_joint.GetJointNSAModuleLoadingCases(this),
                  m_joint.UseDetailedTorsors, out double[] arMoments, out m_dfP2, out m_dfV2, out m_sCaseName2, 2);
                m_dfP2_proj = new double[m_sCaseName2.Length];
                m_dfV2_proj = new double[m_sCaseName2.Length];
                if (m_sCaseName2.Length == 1)
                {
                    if (m_sCaseName2[0].StartsWith("SimpleMax"))
                    {
                        bShowLoadCaseName = false;
                    }
                }
            }


            // Projected and combined values are filled per paired case up to the shorter list.
            // Three cases on side 1 against one on side 2 give one combined entry, and side 1
            // projected entries past index 0 stay 0.
            m_dfV_combined = new double[System.Math.Min(m_sCaseName1.Length, m_sCaseName2.Length)];
            m_dfP_combined = new double[System.Math.Min(m_sCaseName1.Length, m_sCaseName2.Length)];
            for (int i = 0; i < System.Math.Min(m_sCaseName1.Length, m_sCaseName2.Length); i++)
            {
                Utils.getCombinedForcesDataAtMain(((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]),
                                                  ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[1]),
                                                  ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[2]),
                                                  m_dfP1[i], m_dfV1[i],
                                                  m_dfP2[i], m_dfV2[i],
                                                  out m_dfP1_proj[i], out m_dfV1_proj[i],
                                                  out m_dfP2_proj[i], out m_dfV2_proj[i],
                                                  out m_dfP_combined[i], out m_dfV_combined[i]);
            }

            /// get angle data + thickneses
            getAngleData(1);
            // Angle sizes for both sides must be loaded here, before any pattern or length helper
            // reads the leg lengths.
            getAngleData(2);
            m_MainBeamMaterial = new Material(((AstSTEELAUTOMATIONLib.IEqualPartObject)m_joint.InputObjects[0]).Material.ToString());
            m_SecBeam1Material = new Material(((AstSTEELAUTOMATIONLib.IEqualPartObject)m_joint.InputObjects[1]).Material.ToString());
            m_SecBeam2Material = new Material(((AstSTEELAUTOMATIONLib.IEqualPartObject)m_joint.InputObjects[2]).Material.ToString());
            // When checking, the angle materials come from the created angles with roles
            // Angle_Cleat#1/#2 (side 1) and #3/#4 (side 2), and the search stops once both are
            // found. A missing role keeps ASTMA36. When presizing, both angles use the default
            // angle material.
            if (bUsedForChecking)
            {
                string sAngle1Material = "ASTMA36";
                string sAngle2Material = "ASTMA36";
                bool bAngle1Material = false, bAngle2Material = false;
                for (int i = 0; i < m_joint.CreatedObjects.Count; i++)
                {
                    if (m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "Angle_Cleat#1" ||
                                        m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "Angle_Cleat#2")
                    {
                        sAngle1Material = ((AstSTEELAUTOMATIONLib.IEqualPartObject)m_joint.CreatedObjects[i]).Material.ToString();
                        bAngle1Material = true;
                    }
                    if (m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "Angle_Cleat#3" ||
                                        m_joint.CreatedObjects[i].RoleObject.Name.ToString() == "Angle_Cleat#4")
                    {
                        sAngle2Material = ((AstSTEELAUTOMATIONLib.IEqualPartObject)m_joint.CreatedObjects[i]).Material.ToString();
                        bAngle2Material = true;
                    }
                    if (bAngle1Material)
                    {
                        if (bAngle2Material)
                        {
                            break;
                        }
                    }
                }
                m_AngleMaterial1 = new Material(sAngle1Material);
                m_AngleMaterial2 = new Material(sAngle2Material);
            }
            else
            {
                m_AngleMaterial1 = new Material(Utils.getDefaultSTR("C200_Material"));
                m_AngleMaterial2 = new Material(Utils.getDefaultSTR("C200_Material"));
            }
            m_dfHoleTolerance = (double)Utils.getDefaultDBL("C401_HoleTolerance");
            // Bolt diameter is taken from the joint, reversing any earlier presizing change held
            // only in the field.
            m_dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter"));
            // Each cut back defaults to 10 or 12.7, chosen by Utils.getUnitDependentValue from the
            // joint.
            m_dfCutBack1 = (double)Utils.getJointParameter(m_joint, "CutBackSide1", Utils.getUnitDependentValue(m_joint, 10, 12.7));
            m_dfCutBack2 = (double)Utils.getJointParameter(m_joint, "CutBackSide2", Utils.getUnitDependentValue(m_joint, 10, 12.7));
        }
        /// <summary>
        /// Starts the report with the standard chapter, which becomes chapter 0 that
        /// setConnectionCappacity writes into. Then it adds one section per input beam with profile
        /// run name, host ID and material. It also creates the formatter behind GenericString, so
        /// it must run before any use of GenericString.
        /// </summary>
        private void setInputBeamData(JointDesignReport Report)
        {
            m_UnitFormattableString = new UnitFormattableString(new UnitsManager(m_joint.Units));
            // which standard
            if ((int)m_NAStandard == (int)NAStandard.LRFD)
            {
                Report.AddChapter(Prompts.Instance["Standard_LRFD"]);
            }
            else
            {
                Report.AddChapter(Prompts.Instance["Standard_ASD"]);
            }
            // Input
            string sBeamName;
            string sAstID;

            // Entities
            sAstID = Utils.GetAstID(m_joint, (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]);
            sBeamName = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["MainBeam"],
                                                          sBeamName, sAstID, m_MainBeamMaterial.MaterialRunName));

            sAstID = Utils.GetAstID(m_joint, (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[1]);
            sBeamName = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[1]).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["SecondaryBeam1"],
                                                          sBeamName, sAstID, m_SecBeam1Material.MaterialRunName));

            sAstID = Utils.GetAstID(m_joint, (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[2]);
            sBeamName = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[2]).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["SecondaryBeam2"],
                                                          sBeamName, sAstID, m_SecBeam2Material.MaterialRunName));
        }


        /// <summary>
        /// Writes one gauge preset into the joint: the same angle type, size and orientation on
        /// both sides, bolts or welds for each connection, back marks, bolt counts and spacings.
        /// verifySituation4Presize and the presize steps then read these parameters.
        /// </summary>
        private void setGaugeValues(int nGaugeType, bool bColumnBeamSitation)
        {
            // give the new profile dimensions
            Utils.GetGaugeValues4ClipAngles(nGaugeType, out string sType, out string sSize, out int nOrientation,
                out int nBottom, out int nGaugeIndex, out double dHorizBackMarkSide1, out double dHorizBackMarkSide2,
                out int nHorizNoBoltsOnBothSides, out int nHorizNoBoltsOnSide, out double dHorizSpacingMain,
                out double dHorizSpacingSect);

            m_joint.SetJointParam(sType, "AngleTypeSide1");
            m_joint.SetJointParam(sSize, "AngleSizeSide1");
            m_joint.SetJointParam(sType, "AngleTypeSide2");
            m_joint.SetJointParam(sSize, "AngleSizeSide2");
            m_joint.SetJointParam(nOrientation, "LongLegSideSide1");
            m_joint.SetJointParam(nOrientation, "LongLegSideSide2");
            // bolt or weld
            if (nBottom == 0 || nBottom == 2)
            {
                // nBottom 0 bolts everything; 1 welds the main face with bolted secondaries; 2
                // bolts the main face with welded secondaries; any other value welds all three.
                m_joint.SetJointParam((int)WeldBoltConnection.Bolts, "WeldAtMain");
            }
            else
            {
                m_joint.SetJointParam((int)WeldBoltConnection.Weld, "WeldAtMain");
            }
            if (nBottom == 0 || nBottom == 1)
            {
                m_joint.SetJointParam((int)WeldBoltConnection.Bolts, "WeldAtSec1");
                m_joint.SetJointParam((int)WeldBoltConnection.Bolts, "WeldAtSec2");
            }
            else
            {
                m_joint.SetJointParam((int)WeldBoltConnection.Weld, "WeldAtSec1");
                m_joint.SetJointParam((int)WeldBoltConnection.Weld, "WeldAtSec2");
            }

            Utils.isMainBeamRotated((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0], (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[1], out bool bTemp, true);
            // For gauge index 1 on a column that is not rotated, the back mark becomes the
            // column's gauge line distance when that is positive. Bolts across the main face are
            // then limited to the number of gauge lines, or 1 when there are none.
            if (nGaugeIndex == 1)
            {
                if (bColumnBeamSitation && !bTemp)
                {
                    Utils.GetGaugeLinesDist((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0], out double dDist, false);
                    if (dDist > 0 && !Utils.Equals(dDist, 0))
                    {
                        dHorizBackMarkSide1 = dDist;
                    }
                    int nNumberOfGaugeLines = Utils.getNumberOfGaugeLines((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]);
                    if (nHorizNoBoltsOnBothSides > nNumberOfGaugeLines)
                    {
                        if (nNumberOfGaugeLines > 0)
                        {
                            nHorizNoBoltsOnBothSides = nNumberOfGaugeLines;
                        }
                        else
                        {
                            nHorizNoBoltsOnBothSides = 1;
                        }
                    }
                }
            }
            // The main set-out is fixed to SetToAngleEnd and the secondary set-outs to
            // ClientAngleEnd. The pattern builders read these values to convert the back marks.
            m_joint.SetJointParam(dHorizBackMarkSide1, "MainHorizBackMark");
            m_joint.SetJointParam((int)HorizSetOut.SetToAngleEnd, "HorizSetOutMain");
            m_joint.SetJointParam(dHorizBackMarkSide2, "HorizBackMarkSec1");
            m_joint.SetJointParam((int)HorizSetOut.ClientAngleEnd, "HorizSetOutSec1");
            m_joint.SetJointParam(dHorizBackMarkSide2, "HorizBackMarkSec2");
            m_joint.SetJointParam((int)HorizSetOut.ClientAngleEnd, "HorizSetOutSec2");
            m_joint.SetJointParam(nHorizNoBoltsOnBothSides, "NoBoltsMainHoriz");
            m_joint.SetJointParam(nHorizNoBoltsOnSide, "HorizNoBoltsSec1");
            m_joint.SetJointParam(nHorizNoBoltsOnSide, "HorizNoBoltsSec2");

            m_joint.SetJointParam(dHorizSpacingMain, "MainHorizSpacing");
            m_joint.SetJointParam(dHorizSpacingSect, "HorizSpacingSec1");
            m_joint.SetJointParam(dHorizSpacingSect, "HorizSpacingSec2");
        }
        /// <summary>
        /// Tests whether the preset written by setGaugeValues fits. It returns false when the
        /// minimum weld length exceeds both main-leg end distances. For a column, it also returns
        /// false when the available width is less than two side 1 main legs plus the secondary 1
        /// web.
        /// </summary>
        private bool verifySituation4Presize(bool bMainBeamIsColumn)
        {
            bool bRetVal = true;
            // computed as sec 1
            getAngleData(1);
            getAngleData(2);
            m_dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter"));
            /// we must verify the angle cant be welded on both sides of the main beam!

            /// sec tf or tw = must be perpendicular
            double dSecBeam1WebThickness = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tw);
            double dSecBeam2WebThickness = ((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[2]).getProfType().getGeometricalData(AstSTEELAUTOMATIONLib.eProfCommonData.ProfCommonData_Tw);
            double dHorizSpacing = (double)Utils.getJointParameter(m_joint, "MainHorizSpacing", Utils.getUnitDependentValue(m_joint, 50, 50.8));
            double dHorizSpacing1 = (double)Utils.getJointParameter(m_joint, "MainHorizBackMark", Utils.getUnitDependentValue(m_joint, 100, 101.6));
            double dHorizSpacing2 = (double)Utils.getJointParameter(m_joint, "MainHorizBackMark", Utils.getUnitDependentValue(m_joint, 100, 101.6));
            if (1 == (int)Utils.getJointParameter(m_joint, "HorizSetOutMain", (int)HorizSetOut.SetToAngleEnd))
            {
                // With set-out 1, each side's offset is half of the back mark less its secondary
                // web, for example (100 − 8) × 0.5 = 46.
                dHorizSpacing1 = (dHorizSpacing1 - dSecBeam1WebThickness) * 0.5;
                dHorizSpacing2 = (dHorizSpacing2 - dSecBeam2WebThickness) * 0.5;
            }
            int nNoBoltsMainHoriz = (int)Utils.getJointParameter(m_joint, "NoBoltsMainHoriz", 1);
            // End distance on each main leg, for example 90 − 46 − 0 = 44 with one column.
            double dMainEndDist1 = m_dfLegLengthOnMain1 - dHorizSpacing1 - dHorizSpacing * (nNoBoltsMainHoriz - 1);
            double dMainEndDist2 = m_dfLegLengthOnMain2 - dHorizSpacing2 - dHorizSpacing * (nNoBoltsMainHoriz - 1);
            double dMinimalWeldLength;
            if ((int)m_DesignSystem == (int)DesignSystem.Metric)
            {
                // Minimum weld length is 1.75 times the bolt diameter passed through
                // Utils.roundValueUp; diameter 20 gives 35.
                dMinimalWeldLength = Utils.roundValueUp((double)(1.75) * m_dfBoltDiameter, 5);
            }
            else
            {
                dMinimalWeldLength = Utils.roundValueUp((double)(1.75) * m_dfBoltDiameter, 0.125 * 25.4);
            }
            // The preset fails only when both sides are too short; one leg long enough keeps it.
            if (dMinimalWeldLength > dMainEndDist1 && !Utils.Equals(dMainEndDist1, dMinimalWeldLength)
                && dMinimalWeldLength > dMainEndDist2 && !Utils.Equals(dMainEndDist2, dMinimalWeldLength))
            {
                bRetVal = false;
            }
            if (bMainBeamIsColumn)
            {
                double dLengthNecessary;
                Utils.isMainBeamRotated((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0], (AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[1], out bool bRotated, true);
                ProfileData MainBeamProfileData = new ProfileData();
                Utils.setProfileData(((AstSTEELAUTOMATIONLib.IBeam)m_joint.InputObjects[0]), ref MainBeamProfileData);
                // Available width is the clear web depth (H − 2 tf) when rotated and the flange
                // width otherwise. A width of 200 against 2 × 90 + 10 = 190 fits.
                if (bRotated)
                {
                    dLengthNecessary = (MainBeamProfileData.H - 2 * MainBeamProfileData.tf);
                }
                else
                {
                    dLengthNecessary = MainBeamProfileData.W;
                }
                if ((dLengthNecessary < 2 * m_dfLegLengthOnMain1 + dSecBeam1WebThickness) && !Utils.Equals(dLengthNecessary, 2 * m_dfLegLengthOnMain1 + dSecBeam1WebThickness))
                {
                    bRetVal = false;
                }
            }
            return bRetVal;
        }


        /// <summary>
        /// Adds the capacity section to chapter 0. A paragraph for maximum axial capacity and one
        /// for maximum shear capacity are added when each is positive, naming the chapter that
        /// produced it.
        /// </summary>
        private void setConnectionCappacity(JointDesignReport Report)
        {
            string sMessage;
            Report.Chapter[0].AddSection(Prompts.Instance["ConnectionCapacity_Title"]);
            if (Report.ConnectionCapacity.MaxP > 0 && !Utils.Equals(Report.ConnectionCapacity.MaxP, 0))
            {
                sMessage = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxP"],
                                                                Report.ConnectionCapacity.MaxP, Report.ConnectionCapacity.ChapterNameForMaxP);
                // Each paragraph goes into the section just added, which is the last one in
                // chapter 0.
                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(sMessage);
            }
            if (Report.ConnectionCapacity.MaxV > 0 && !Utils.Equals(Report.ConnectionCapacity.MaxV, 0))
            {
                sMessage = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxV"],
                                                                Report.ConnectionCapacity.MaxV, Report.ConnectionCapacity.ChapterNameForMaxV);
                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(sMessage);
            }

        }
        #endregion
    }
}
