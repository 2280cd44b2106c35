/*
 * Plugs a gable-wall end-plate joint into the host's node-stress module interfaces. It checks or
 * sizes the connection between input objects 0 and 1 and writes the results into a
 * JointDesignReport. CheckJoint and PresizeJoint both start with setDefaultValues, which loads the
 * standard, materials, report format and the per-load-case shear and axial forces into the shared
 * m_ arrays. Then, for every load case, they run the bolt, plate and weld steps, plus an
 * axial-load check when the projected axial force is positive. Each run ends by writing a short
 * .txt report and a detailed .rtf or .html report. The presize variants grow the bolt diameter,
 * plate thickness and weld sizes and write them back as joint parameters, and PresizeJoint repeats
 * the whole pass whenever the plate thickness changed.
 */
using System;
using AstSTEELAUTOMATIONLib;
using ValsaVel;
using System.Windows.Forms;

namespace CyvaBex
{
    /// <summary>
    /// The fixed GUID is the COM class identity under which the host creates this module, so
    /// changing it changes how the class is registered and found.
    /// </summary>
    [System.Runtime.InteropServices.Guid("E14CC046-9BFD-4994-991F-C2BF6943559E")]
    [System.Runtime.InteropServices.ComVisible(true)]
    public class GableWallEPDesign : INodeStressAppModule, INodeStressAppAutoConnection
    {
        /// <summary>
        /// Stays null until setInputBeamData creates it, so any GenericString.Format call must come
        /// after setInputBeamData in the same run.
        /// </summary>
        private UnitFormattableString m_UnitFormattableString = null;
        /// <summary>
        /// Read-only accessor over m_UnitFormattableString, used for formatting the load-case
        /// headings and capacity lines.
        /// </summary>
        private UnitFormattableString GenericString
        {
            get
            {
                return m_UnitFormattableString;
            }
        }

        /// <summary>
        /// Every check, presize and page method dereferences m_joint, so the host must assign Joint
        /// before calling any of them.
        /// </summary>
        private StressModuleJoint m_joint;
        /// <summary>
        /// Set by the host; InputObjects[0] and InputObjects[1] of this joint are the two members
        /// that all geometry and strength routines below read.
        /// </summary>
        public StressModuleJoint Joint { get => m_joint; set => m_joint = value; }
        /// <summary>
        /// The dialogs are kept in fields because their window handles are handed to the host as
        /// page hWnd values, and they are disposed later in FreeUserPages and FreeUserTorsorsPage.
        /// </summary>
        private NAStandardDlg m_pSettingsPage = null;
        private TorsorsDlg m_pTorsorsPage = null;
        private SimpleTorsorsDlg m_SimpleTorsorsPage = null;
        /// <summary>
        /// The standard, design system, thread condition and report format are all overwritten in
        /// setDefaultValues at the start of every check or presize run.
        /// </summary>
        private NAStandard m_NAStandard;
        private DesignSystem m_DesignSystem;
        eBoltThreadCondition m_BoltThreadCondition;
        eDetailedReportFormat m_DetailedReportFormat;
        /// <summary>
        /// setDefaultValues reads this from configuration but then forces it to 0 on every run.
        /// </summary>
        private int m_nBoltCheckMethod;
        /// <summary>
        /// Outputs of Utils.getBeamUniformLoadEffort; they become the single shear and moment of
        /// the run only when setDefaultValues takes the uniform-load branch.
        /// </summary>
        private double m_dfMPlastic;
        private double m_dfMElastic;
        private double m_dfTRPlastic;
        private double m_dfTRElastic;
        private double m_dfVR;
        /// <summary>
        /// These arrays run in parallel and are indexed by load case, and the length of m_sCaseName
        /// drives every per-case loop. The _proj arrays hold the shear and axial forces after
        /// projection by Utils.getCombinedForcesForGableWallEP.
        /// </summary>
        private string[] m_sCaseName;
        private double[] m_dfV;
        private double[] m_dfP;
        private double[] m_dfM;
        private double[] m_dfP_proj;
        private double[] m_dfV_proj;
        /// <summary>
        /// Replaced in setDefaultValues by Utils.getFEXXValue for the chosen electrode, and used by
        /// the weld checks and the initial weld size in presizeWeld.
        /// </summary>
        private double m_dfFEXX;
        /// <summary>
        /// Each of these is rebuilt in setDefaultValues from the material names of the input
        /// objects and of the end plate, so bolt, plate and weld checks must run after it.
        /// </summary>
        private Material m_MainBeamMaterial;
        private Material m_SecBeamMaterial;
        private Material m_PlateMaterial;
        /// <summary>
        /// Exposed only through the RecalculateSimpleMaxTorsor property.
        /// </summary>
        private int m_nRecalculateSimpleMaxTorsor = 0;
        private int m_nDefaultUniformLoad = 0;
        /// <summary>
        /// Loaded in setDefaultValues and added to the bolt diameter for every hole size in
        /// getBoltPattern; before that call it is 0, so hole sizes equal the bare diameter.
        /// </summary>
        private double m_dfHoleTolerance;
        /// <summary>
        /// Set to true by presizePlate when it settled on a thicker plate; PresizeJoint runs
        /// another full pass while this is true.
        /// </summary>
        private bool m_bRedoAllChecking;
        /// <summary>
        /// Used as the fallback when reading the web and flange weld thickness parameters.
        /// </summary>
        private double m_dfDefaultWeldThickness;
        /// <summary>
        /// Read from the PlateThickness parameter in setDefaultValues. presizePlate raises it in
        /// place, and later passes of PresizeJoint start from the raised value.
        /// </summary>
        private double m_dfPlateThickness;
        /// <summary>
        /// Recomputed by getBoltPattern as the sums of row and column spacings. checkPlate reads
        /// them, and getWeldLength reads the width, so they reflect whichever getBoltPattern call
        /// ran last.
        /// </summary>
        private double m_dPlateLength = 0.0;
        private double m_dPlateWidth = 0.0;
        /// <summary>
        /// Section extents measured by getMainBeamProfileDataAtShorteningPlane. They are read by
        /// plate layout 2 in getBoltPattern, getPlateXOffsetToBeam and getWeldLength, and stay 0
        /// when the measurement finds fewer than two points.
        /// </summary>
        private double m_dBeamX = 0.0;
        private double m_dBeamY = 0.0;
        /// <summary>
        /// Filled by getWeldLength through out parameters in checkWeld and presizeWeld. presizeWeld
        /// also uses the flange length to decide whether the flange weld may grow.
        /// </summary>
        private double m_dfWeldLengthOnFlange = 0.0;
        private double m_dfWeldLengthOnWeb = 0.0;
        /// <summary>
        /// Current bolt diameter during presizing. presizeBolts steps it through the available
        /// diameters and mirrors each value into the BoltDiameter joint parameter.
        /// </summary>
        private double m_dfBoltDiameter;

        public int RecalculateSimpleMaxTorsor { get => m_nRecalculateSimpleMaxTorsor; set => m_nRecalculateSimpleMaxTorsor = value; }

        /// <summary>
        /// Sets starting values for a freshly created module; setDefaultValues replaces nearly all
        /// of them before any check runs.
        /// </summary>
        public GableWallEPDesign()
        {
            m_dfFEXX = 413.685;	               // default
            m_DesignSystem = DesignSystem.Metric;      // default
            m_NAStandard = NAStandard.LRFD;            // default
            m_nBoltCheckMethod = 0; 	       // default - slip at service load
            m_nRecalculateSimpleMaxTorsor = 0;     // default
            m_dfFEXX = 413.685;	               // default
            m_DesignSystem = DesignSystem.Metric;      // default
            m_NAStandard = NAStandard.LRFD;            // default
            m_DetailedReportFormat = eDetailedReportFormat.RTF; // default
            m_nBoltCheckMethod = 0; 	       // default - slip at service load
            m_nRecalculateSimpleMaxTorsor = 0;     // default
            m_dfMPlastic = 0.0;                    // default
            m_dfMElastic = 0.0;
            m_dfTRPlastic = 50.0;                  // default
            m_dfTRElastic = 50.0;
            m_dfVR = 50.0;                         // default
            m_dfMPlastic = 0.0;                    // default
            m_dfMElastic = 0.0;

            // One-element arrays let indexing [0] work before setDefaultValues has sized them from
            // the load cases.
            m_dfV = new double[1];
            m_dfP = new double[1];
            m_dfM = new double[1];
            m_dfP_proj = new double[1];
            m_dfV_proj = new double[1];
            m_sCaseName = new string[1];

            m_dPlateLength = 0.0;
            m_dPlateWidth = 0.0;
            m_dBeamX = 0.0;
            m_dBeamY = 0.0;
            m_dfWeldLengthOnFlange = 0.0;
            m_dfWeldLengthOnWeb = 0.0;

            // Plate thickness and bolt diameter start at 8 and 16. setDefaultValues then
            // overwrites them from the PlateThickness and BoltDiameter joint parameters.
            m_dfPlateThickness = 8.0;
            m_dfBoltDiameter = 16.0;
        }

        ~GableWallEPDesign()
        {
            ;
        }

        #region INodeStressAppModule members

        // Name of the module, displayed in the Joints manager
        public string ModuleName { get { return "NA Design"; } }
    
        // Indicates if the corresponding Design Engine is available
        public bool DesignEngineAvailable() { return true; }

        // Name of the feature module
        public bool GetFeatureName(ref string FeatureName)
        {
            FeatureName = "JOINT_DESIGN_NA";
            return true;
        }

        // Callback reporting invalid features
        public void InvalidFeature(int reserved)
        {
            ;
        }

        // Ability to export to an external software - name of the external software
        public string GetExportName() { return ""; }

        // Ability to import from an external software - name of the external software
        public string GetImportName() { return ""; }

        // Standards supported and the selected one, which is "" if no Standard applies
        public string Standard
        {
            get
            {
                // The getter returns fixed text and the setter discards its value. The LRFD/ASD
                // choice is made from module data in setDefaultValues instead.
                return "Standard";
            }
            set
            {
                ;
            }
        }

        // Get the last report filename regarding the detailed report format
        public string GetLastReportFilename(bool bQuickReportFilename)
        {
            // The quick report name adds .txt to the module output file name. The detailed name
            // takes its extension from the ReportFormat module data: 0 gives .rtf and any other
            // value gives .html. As a side effect, m_DetailedReportFormat is updated to match the
            // returned extension.
            if (bQuickReportFilename)
                return m_joint.GetModuleOutputFileName(this) + ".txt";

            // The fallback is the configured default report format, the same fallback
            // setDefaultValues uses, so both places choose the same extension.
            int nDetailedReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", (int)Utils.getDefaultINT("C0_JointDesignReportFormat"));
            if (nDetailedReportFormat == 0)
            {
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
                return m_joint.GetModuleOutputFileName(this) + ".rtf";
            }
            else
            {
                m_DetailedReportFormat = eDetailedReportFormat.HTML;
                return m_joint.GetModuleOutputFileName(this) + ".html";
            }
        }

        // Gives processing modes availability
        public void GetProcessingModes(out bool bCheckAvailable, out bool bPresizeAvailable,
                                       out bool bImportAvailable, out bool bExportAvailable,
                                       out bool bUseLoadCasesAvailable)
        {
            bCheckAvailable = true;
            bPresizeAvailable = true;
            bImportAvailable = false;
            bExportAvailable = false;
            // Load cases are offered only when the stored AutomaticValues is 0, which is the value
            // that makes setDefaultValues take forces from the joint's load cases.
            bUseLoadCasesAvailable = (0 == (int)Joint.GetJointNSAModuleSpecificData(this, "AutomaticValues")); ;
        }

        public void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData)
        {
            // A new torsors dialog is built on every call and bound to this module through
            // setJoint, so it can read and write this joint's data.
            m_pTorsorsPage = new TorsorsDlg(false);
            m_pTorsorsPage.setJoint(this);
            RulePage page = m_joint.CreateRulePage();

            page.title = 88136;
            // The host embeds the dialog through its native window handle, cast to int, so the
            // dialog must stay alive until FreeUserPages disposes it.
            page.hWnd = (int)(m_pTorsorsPage.Handle);		// our dialog's handle

            pagesRet.Add(page);
        }

        public void GetUserSettingsPages(RulePageArray pagesSettingsRet, PropertySheetData pPropSheetData)
        {
            // The same number is used for the sheet prompt and the page title.
            pPropSheetData.SheetPrompt = 88140;

            m_pSettingsPage = new NAStandardDlg(true);
            m_pSettingsPage.setJoint(this);
            RulePage page = m_joint.CreateRulePage();

            page.title = 88140;
            page.hWnd = (int)(m_pSettingsPage.Handle);		// our dialog's handle

            pagesSettingsRet.Add(page);
        }
        /// <summary>
        /// Unlike GetUserPages, this fills the page object supplied by the host instead of creating
        /// and adding one; FreeUserTorsorsPage disposes the dialog.
        /// </summary>
        public void GetUserTorsorsPage(RulePage pageRet)
        {
            m_SimpleTorsorsPage = new SimpleTorsorsDlg(false);
            m_SimpleTorsorsPage.setJoint(this);

            pageRet.hWnd = (int)(m_SimpleTorsorsPage.Handle);		// our dialog's handle
        }

        /// <summary>
        /// Each field is nulled after disposal, so a second call does nothing. The simple torsors
        /// dialog is freed separately by FreeUserTorsorsPage.
        /// </summary>
        public void FreeUserPages()
        {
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
        public void FreeUserTorsorsPage()
        {
            if (m_SimpleTorsorsPage != null)
            {
                m_SimpleTorsorsPage.Dispose();
                m_SimpleTorsorsPage = null;
            }
        }

        /// <summary>
        /// Returning JS_NotDone agrees with GetProcessingModes, which reports import and export as
        /// unavailable.
        /// </summary>
        public eJointStatus ExportJoint() { return eJointStatus.JS_NotDone; }

        public eJointStatus ImportJoint() { return eJointStatus.JS_NotDone; }

        // Design check
        public eJointStatus CheckJoint()
        {
            // With any count other than two input objects, the method returns JS_NotDone before
            // any report file is written.
            eJointStatus theStatus = eJointStatus.JS_NotDone;

            if (m_joint.InputObjects.Count != 2) return eJointStatus.JS_NotDone;
            theStatus = eJointStatus.JS_Ok;

            // Setting the default values
            bool bShowLoadCaseName;
            // Must run first: it sizes the per-case force arrays, picks the standard, design
            // system and materials, and for checking takes the plate material from the created
            // end-plate object.
            setDefaultValues(true, out bShowLoadCaseName);

            JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));
            Report.Name = Prompts.Instance["GableWallEP_ReportTitle"];

            // Displaying input beam data
            setInputBeamData(Report);

            // Getting the bolt pattern
            RectangularBoltPattern BoltPattern;
            // setInputBeamData has already created GenericString at this point, which the
            // load-case headings in the loop below need.
            getBoltPattern(out BoltPattern, false);

            Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
            checkSecondaryBeamProfile(Report);

            // The first case assigns the bolt status directly, replacing the initial JS_Ok. After
            // that, every check can only lower the status to JS_NotOk, so a failure in any case
            // and any check fails the joint. Example: case 0 bolts pass but plate fails, case 1
            // all pass, result JS_NotOk.
            for (int i = 0; i < m_sCaseName.Length; i++)
            {
                if (bShowLoadCaseName)
                    Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[i]));

                // The pattern is rebuilt for every case because checkBolts may reverse
                // IntermedDistRows in place. Reusing one pattern would flip the rows again on each
                // case.
                getBoltPattern(out BoltPattern, false);

                // Bolts checking
                if (i == 0)
                {
                    theStatus = checkBolts(Report, BoltPattern, i);
                }
                else
                {
                    if (checkBolts(Report, BoltPattern, i) == eJointStatus.JS_NotOk)
                        theStatus = eJointStatus.JS_NotOk;
                }

                // Plate checking
                if (checkPlate(Report, BoltPattern, i) == eJointStatus.JS_NotOk)
                    theStatus = eJointStatus.JS_NotOk;

                // Weld checking
                if (checkWeld(Report, i) == eJointStatus.JS_NotOk)
                    theStatus = eJointStatus.JS_NotOk;

                // The axial-load check runs only for a projected axial force above zero. The
                // second test also skips values that Utils.Equals treats as equal to zero.
                if ((m_dfP_proj[i] > 0.0) && !Utils.Equals(m_dfP_proj[i], 0.0))
                {
                    if (checkAxialLoad(Report, BoltPattern, true, i) == eJointStatus.JS_NotOk)
                        theStatus = eJointStatus.JS_NotOk;
                }
            }

            // Compute the connection capacity
            Utils.SetParametersConnectionCapacity(m_joint, this, Report);

            // Set the Connection Capacity
            setConnectionCappacity(Report);

            // Final report generation
            Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");
            // By this point every check has fed the report's connection capacity and
            // setConnectionCappacity has added it to the first chapter. The short report is always
            // written, and the detailed one as RTF or HTML according to the format picked in
            // setDefaultValues.
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
                Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
            else
                Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");

            return theStatus;
        }

        // Dimensioning
        public eJointStatus PresizeJoint()
        {
            // Same precondition as CheckJoint; with any count other than two input objects, no
            // sizing is done and no report is written.
            eJointStatus theStatus = eJointStatus.JS_NotDone;

            if (m_joint.InputObjects.Count != 2) return eJointStatus.JS_NotDone;
            theStatus = eJointStatus.JS_Ok;

            bool bShowLoadCaseName;
            // Passing false makes the plate material come from the configuration default rather
            // than from an existing end-plate object.
            setDefaultValues(false, out bShowLoadCaseName);

            RectangularBoltPattern BoltPattern;
            // Seeds the bolt diameter and bolt count from a table keyed by the mapped nominal
            // depth of input object 1, then builds the starting pattern.
            SetPresizeValues(out BoltPattern);

            m_bRedoAllChecking = false;

            // Each pass builds a fresh report and presizes bolts, plate and welds for every case.
            // If presizePlate reports a thicker plate, the whole pass repeats so that the bolts,
            // welds and axial check see the new thickness.
            while (true)
            {
                // Cleared before each pass, so only a thickness change in the current pass
                // triggers another pass.
                m_bRedoAllChecking = false;

                JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));
                Report.Name = Prompts.Instance["GableWallEP_ReportTitle"];

                // Displaying input beam data
                setInputBeamData(Report);

                // Checking beam profile
                Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
                checkSecondaryBeamProfile(Report);

                for (int i = 0; i < m_sCaseName.Length; i++)
                {
                    if (bShowLoadCaseName)
                        Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[i]));

                    // Bolts checking
                    if (i == 0)
                    {
                        // presizeBolts replaces BoltPattern through ref. The pattern it settles on
                        // for this case is the one handed to the plate and axial-load steps below.
                        theStatus = presizeBolts(Report, ref BoltPattern, i);
                    }
                    else
                    {
                        if (presizeBolts(Report, ref BoltPattern, i) == eJointStatus.JS_NotOk)
                            theStatus = eJointStatus.JS_NotOk;
                    }

                    // Plate presizing
                    if (presizePlate(Report, BoltPattern, i) == eJointStatus.JS_NotOk)
                        theStatus = eJointStatus.JS_NotOk;

                    // Weld checking
                    if (presizeWeld(Report, i) == eJointStatus.JS_NotOk)
                        theStatus = eJointStatus.JS_NotOk;

                    if ((m_dfP_proj[i] > 0.0) && !Utils.Equals(m_dfP_proj[i], 0.0))
                    {
                        if (checkAxialLoad(Report, BoltPattern, true, i) == eJointStatus.JS_NotOk)
                            theStatus = eJointStatus.JS_NotOk;
                    }
                }

                // Compute the connection capacity
                Utils.SetParametersConnectionCapacity(m_joint, this, Report);

                // Set the Connection Capacity
                setConnectionCappacity(Report);

                // Final report generation
                Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");
                // Every pass overwrites the same output files, so the files left on disk come from
                // the last pass.
                if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
                    Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
                else
                    Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");


                // If plate is dimensioned we start again
                if (!m_bRedoAllChecking) break;
            }

            return theStatus;
        }

        /// <summary>
        /// Opens the parameters dialog modally; bReadOnly is handed to the dialog with the joint,
        /// and control returns only after the dialog closes.
        /// </summary>
        public void ShowAutoConnectionSituationPages(bool bReadOnly)
        {
            GableWallEPParametersDlg Dlg = new GableWallEPParametersDlg();
            Dlg.setJoint(this, bReadOnly);
            Dlg.ShowDialog();
        }
        #endregion

        #region Private methods

        // Get the bolt pattern for all operation
        private void getBoltPattern(out RectangularBoltPattern BoltPattern, bool bIncreaseNumberOfRows)
        {
            // The plate length and width are accumulated with += further down, so they are zeroed
            // here first.
            m_dPlateLength = 0.0;
            m_dPlateWidth = 0.0;

            // Gathering from interface
            int nPlateLayout = (int)Utils.getJointParameter(m_joint, "PlateLayout", 2);
            // Projection1 to Projection4 are used as the top, bottom, left and right projections;
            // how each layout applies them is set out in the branches below.
            double dfProjectionOnTop = (double)Utils.getJointParameter(m_joint, "Projection1", 0.0);
            double dfProjectionOnBottom = (double)Utils.getJointParameter(m_joint, "Projection2", 0.0);
            double dfProjectionOnLeft = (double)Utils.getJointParameter(m_joint, "Projection3", 0.0);
            double dfProjectionOnRight = (double)Utils.getJointParameter(m_joint, "Projection4", 0.0);
            double dfPlateLength = (double)Utils.getJointParameter(m_joint, "PlateLength", 10.0);
            double dfPlateWidth = (double)Utils.getJointParameter(m_joint, "PlateWidth", 10.0);
            // OnGaugeLine equal to 1 replaces the default column spacing with the gauge distance
            // from the profile of input object 0.
            int nOnGaugeLine = (int)Utils.getJointParameter(m_joint, "OnGaugeLine", 1);

            // The pattern has nNumberOfBoltsInX rows and nNumberOfBoltsInY columns.
            // IntermedDistRows and IntermedDistCols therefore each hold one more entry than the
            // bolt count: an edge distance, the spacings between bolts, then the other edge
            // distance.
            int nNumberOfBoltsInX = (int)Utils.getJointParameter(m_joint, "NumberOfBoltsInX", 2);
            int nNumberOfBoltsInY = (int)Utils.getJointParameter(m_joint, "NumberOfBoltsInY", 2);
            double dfIntermediateDistanceX = (double)Utils.getJointParameter(m_joint, "IntermediateDistanceX", 75.0);
            // 35 stays the gauge distance only when OnGaugeLine is not 1; either way it serves
            // only as the fallback for IntermediateDistanceY.
            double dfGaugeLine = 35.0;
            if (nOnGaugeLine == 1)
            {
                // Getting the gauge line from the profile library
                Utils.GetGaugeLinesDist(m_joint.InputObjects[0], out dfGaugeLine, false);
            }
            double dfIntermediateDistanceY = (double)Utils.getJointParameter(m_joint, "IntermediateDistanceY", dfGaugeLine);
            double dfOffset = (double)Utils.getJointParameter(m_joint, "Offset", 0.0);

            double dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltDiameter", 16.0);
            int nSlottedPart = (int)Utils.getJointParameter(m_joint, "SlottedPart", 0);
            int nSlotDirection = (int)Utils.getJointParameter(m_joint, "SlotDirection", 0);
            double dfSlotOffset = (double)Utils.getJointParameter(m_joint, "SlotOffset", 0.0);
            // When no slot length is stored, the fallback is twice the bolt diameter, for example
            // 32 for a 16 bolt.
            double dfSlotLength = (double)Utils.getJointParameter(m_joint, "SlotLength", 2 * dfBoltDiameter);

            // Get the bolt pattern
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, nNumberOfBoltsInX,
                          nNumberOfBoltsInY, dfBoltDiameter, 2, false, false);
            // Layout 0 takes its edges straight from the projections: right becomes the first
            // column edge and left the last. The bottom projection minus the offset becomes the
            // first row edge, and the top projection plus the offset the last.
            if (nPlateLayout == 0)
            {
                // Bolts on top of the steel section
                BoltPattern.IntermedDistCols[0] = dfProjectionOnRight;
                // Inner column gaps, entries 1 to nNumberOfBoltsInY-1, all equal the Y spacing.
                for (int j = 1; j < nNumberOfBoltsInY; j++)
                    BoltPattern.IntermedDistCols[j] = dfIntermediateDistanceY;
                BoltPattern.IntermedDistCols[nNumberOfBoltsInY] = dfProjectionOnLeft;

                // The offset is subtracted at one row edge and added at the other, so it shifts
                // the bolt group without changing the plate length.
                BoltPattern.IntermedDistRows[0] = dfProjectionOnBottom - dfOffset;
                for (int j = 1; j < nNumberOfBoltsInX; j++)
                    BoltPattern.IntermedDistRows[j] = dfIntermediateDistanceX;
                BoltPattern.IntermedDistRows[nNumberOfBoltsInX] = dfProjectionOnTop + dfOffset;
            }
            else if (nPlateLayout == 1)
            {
                // Projections disabled, bolts over the plate
                double dfProjectionRightLeft = (dfPlateWidth - (nNumberOfBoltsInY - 1) * dfIntermediateDistanceY) / 2.0;
                // Layout 1 centres the bolt group on the stored plate size. Example: width 200,
                // two columns at 100 gives edges (200 − 100) / 2 = 50, so the columns are [50,
                // 100, 50]. Length 250 with three rows at 75 gives edges 50, so the rows are [50 −
                // offset, 75, 75, 50 + offset].
                double dfProjectionTopBottom = (dfPlateLength - (nNumberOfBoltsInX - 1) * dfIntermediateDistanceX) / 2.0;
                BoltPattern.IntermedDistCols[0] = dfProjectionRightLeft;
                for (int j = 1; j < nNumberOfBoltsInY; j++)
                    BoltPattern.IntermedDistCols[j] = dfIntermediateDistanceY;
                BoltPattern.IntermedDistCols[nNumberOfBoltsInY] = dfProjectionRightLeft;

                BoltPattern.IntermedDistRows[0] = dfProjectionTopBottom - dfOffset;
                for (int j = 1; j < nNumberOfBoltsInX; j++)
                    BoltPattern.IntermedDistRows[j] = dfIntermediateDistanceX;
                BoltPattern.IntermedDistRows[nNumberOfBoltsInX] = dfProjectionTopBottom + dfOffset;
            }
            else
            {
                // Projections over the plate
                getMainBeamProfileDataAtShorteningPlane(m_joint.InputObjects[1], m_joint.InputObjects[0]);
                // Layout 2 sizes the plate from the measured section. The call just above
                // refreshes m_dBeamX before the row edges use it.
                double dfProfileHeight = 0.0;

                bool bIsMainBeamRotated;
                Utils.isMainBeamRotated(m_joint.InputObjects[0], m_joint.InputObjects[1], out bIsMainBeamRotated, true);
                // Rotation decides whether the height or the flange width of input object 0 sets
                // the span across the columns.
                if (bIsMainBeamRotated)
                    dfProfileHeight = m_joint.InputObjects[0].getProfType().getGeometricalData(eProfCommonData.Profile_h);
                else
                    dfProfileHeight = m_joint.InputObjects[0].getProfType().getGeometricalData(eProfCommonData.Profile_b);

                // Example: span 150, two columns at 90 and top projection 10 gives edges (150 −
                // 90) / 2 + 10 = 40, so the columns are [40, 90, 40] and the plate is 170 wide.
                // Both column edges use the top projection, and both row edges use the bottom
                // projection.
                double dfProjectionRight = (dfProfileHeight - (nNumberOfBoltsInY - 1) * dfIntermediateDistanceY) / 2.0 + dfProjectionOnTop;
                double dfProjectionTop = (m_dBeamX - (nNumberOfBoltsInX - 1) * dfIntermediateDistanceX) / 2.0 + dfProjectionOnBottom;
                BoltPattern.IntermedDistCols[0] = dfProjectionRight;
                for (int j = 1; j < nNumberOfBoltsInY; j++)
                    BoltPattern.IntermedDistCols[j] = dfIntermediateDistanceY;
                BoltPattern.IntermedDistCols[nNumberOfBoltsInY] = dfProjectionRight;

                // The row edges centre the rows on m_dBeamX plus the bottom projection, then shift
                // them by the offset as in the other layouts.
                BoltPattern.IntermedDistRows[0] = dfProjectionTop - dfOffset;
                for (int j = 1; j < nNumberOfBoltsInX; j++)
                    BoltPattern.IntermedDistRows[j] = dfIntermediateDistanceX;
                BoltPattern.IntermedDistRows[nNumberOfBoltsInX] = dfProjectionTop + dfOffset;
            }

            // Plate length and width
            for (int j = 0; j <= nNumberOfBoltsInX; j++)
                m_dPlateLength += BoltPattern.IntermedDistRows[j];
            // The plate length is the sum of all row entries and the width the sum of all column
            // entries; for [40, 90, 40] the width is 170.
            for (int j = 0; j <= nNumberOfBoltsInY; j++)
                m_dPlateWidth += BoltPattern.IntermedDistCols[j];


            // Bolt sizes
            for (int nPlate = 0; nPlate < 2; nPlate++)
            {
                // Index 0 and index 1 are the two connected parts. SlottedPart 1 slots part 0, 2
                // slots part 1, 3 slots both, and any other value gives round holes on both.
                if (((nPlate == 0) && ((nSlottedPart == 1) || (nSlottedPart == 3)))
                        || ((nPlate == 1) && ((nSlottedPart == 2) || (nSlottedPart == 3))))
                {
                    // SlotDirection 0 runs the slot horizontally; any other value runs it
                    // vertically. The slot length and slot offset go on the slot axis, and
                    // diameter plus tolerance goes across it.
                    if (nSlotDirection == 0)
                    {
                        // Slots are horizontal
                        BoltPattern.Hole.HorizLength[nPlate] = dfSlotLength;
                        // Across the slot the hole is the bolt diameter plus the hole tolerance,
                        // for example 16 + 2 = 18.
                        BoltPattern.Hole.VertLength[nPlate] = dfBoltDiameter + m_dfHoleTolerance;
                        BoltPattern.Hole.HorizOffset[nPlate] = dfSlotOffset;
                        BoltPattern.Hole.VertOffset[nPlate] = 0.0;
                    }
                    else
                    {
                        // Slots are vertical
                        BoltPattern.Hole.HorizLength[nPlate] = dfBoltDiameter + m_dfHoleTolerance;
                        BoltPattern.Hole.VertLength[nPlate] = dfSlotLength;
                        BoltPattern.Hole.HorizOffset[nPlate] = 0.0;
                        BoltPattern.Hole.VertOffset[nPlate] = dfSlotOffset;
                    }
                }
                else
                {
                    // Round holes get diameter plus tolerance in both directions and no offset.
                    BoltPattern.Hole.HorizLength[nPlate] = dfBoltDiameter + m_dfHoleTolerance;
                    BoltPattern.Hole.VertLength[nPlate] = dfBoltDiameter + m_dfHoleTolerance;
                    BoltPattern.Hole.HorizOffset[nPlate] = 0.0;
                    BoltPattern.Hole.VertOffset[nPlate] = 0.0;
                }
            }
        }

        // Get the main beam profile sizes at the shortening plane
        private void getMainBeamProfileDataAtShorteningPlane(IBeam beam, IBeam rafter)
        {
            // Both extents are zeroed first, so they stay 0 if either measurement below finds
            // fewer than two points.
            m_dBeamX = 0.0; m_dBeamY = 0.0;

            // Getting the cut plane (Z axis pointing toward the connection)
            ICS3d beamWay = null, oppBeamWay = null;
            // The cut outer coordinate system of the beam toward the other member supplies the
            // plane in which the section is measured.
            eBeamEnd beamEnd = default(eBeamEnd), oppBeamEnd = default(eBeamEnd);
            beam.getCutOuterCS(false, rafter, ref beamWay, ref oppBeamWay, ref beamEnd, ref oppBeamEnd, true);

            DSCGEOMCOMLib.plane plane = new DSCGEOMCOMLib.planeClass();
            // The plane passes through the cut origin with the cut Z axis as normal, and all
            // measured points are later projected onto it.
            plane.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)beamWay.Origin, (DSCGEOMCOMLib.Vector3d)beamWay.ZAxis);

            // Getting the projection of the section (include opening and greater profiles)
            IPoint3d p1, p2, p3, p4;
            // A fresh array is created first so that the fallback branch can add points when the
            // modeler call throws before Points is reassigned.
            IPoint3dArray Points = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
            DSCGEOMCOMLib.Line3d line = new DSCGEOMCOMLib.Line3dClass();
            try
            {
                IAstModeler myModeler = beam.getAstModeler(eBodyContext.BC_Outer);
                // A line through the beam's mid origin along its Y axis crosses the outer body.
                // The first and last hits give the section extent along that axis, including any
                // openings or larger parts of the body.
                line.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)beam.PhysicalCSMid.Origin, (DSCGEOMCOMLib.Vector3d)beam.PhysicalCSMid.YAxis);
                Points = myModeler.intersectWithLine((ILine3d)line);
            }
            catch (Exception)
            { // Global model to compensate for deformed part
                // When the body cannot be intersected, two points at plus and minus half of
                // Profile_b along the mid Y axis stand in for the hits.
                IVector3d zAxis = beam.PhysicalCSMid.YAxis;
                double hsUp = beam.getProfType().getGeometricalData(eProfCommonData.Profile_b);

                IPoint3d p1Up = beam.PhysicalCSMid.Origin;
                IPoint3d p2Up = beam.PhysicalCSMid.Origin;

                zAxis.Normalize();
                zAxis.Multiply(hsUp / 2.0);
                p1Up.Add(zAxis);

                zAxis.Normalize();
                zAxis.Multiply(-hsUp / 2.0);
                p2Up.Add(zAxis);

                Points.Add(p1Up);
                Points.Add(p2Up);
            }

            // Only the outermost hits matter, so the first and last points are taken whatever lies
            // between them.
            if (Points.Count > 1)
            {
                p1 = Points[0];
                p2 = Points[Points.Count - 1];
            }
            else
                return;

            // The second measurement repeats the same procedure along the mid Z axis, with
            // Profile_h for the fallback.
            try
            {
                IAstModeler myModeler = beam.getAstModeler(eBodyContext.BC_Outer);
                line.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)beam.PhysicalCSMid.Origin, (DSCGEOMCOMLib.Vector3d)beam.PhysicalCSMid.ZAxis);
                Points = myModeler.intersectWithLine((ILine3d)line);
            }
            catch (Exception)
            { // Global model to compensate for deformed part
                // Points still holds the hits along Y from the first measurement, so it is cleared
                // before the fallback points are added.
                Points.Clear();
                IVector3d xAxis = beam.PhysicalCSMid.ZAxis;
                double hwUp = beam.getProfType().getGeometricalData(eProfCommonData.Profile_h);

                IPoint3d p3Up = beam.PhysicalCSMid.Origin;
                IPoint3d p4Up = beam.PhysicalCSMid.Origin;

                xAxis.Normalize();
                xAxis.Multiply(hwUp / 2.0);
                p3Up.Add(xAxis);

                xAxis.Normalize();
                xAxis.Multiply(-hwUp / 2.0);
                p4Up.Add(xAxis);

                Points.Add(p3Up);
                Points.Add(p4Up);
            }

            if (Points.Count > 1)
            {
                p3 = Points[0];
                p4 = Points[Points.Count - 1];
            }
            else
                return;

            // Projection on the cut plane
            p3.Project((IPlane)plane, beam.PhysicalCSMid.XAxis);
            // Projecting along the beam X axis onto the cut plane measures the extents where the
            // plate sits rather than at the member's mid section.
            p4.Project((IPlane)plane, beam.PhysicalCSMid.XAxis);
            p1.Project((IPlane)plane, beam.PhysicalCSMid.XAxis);
            p2.Project((IPlane)plane, beam.PhysicalCSMid.XAxis);
            // The pair along Y gives BeamY and the pair along Z gives BeamX; rotation decides
            // which of them becomes m_dBeamX.
            double BeamY = p1.DistanceTo(p2);
            double BeamX = p3.DistanceTo(p4);
            bool bIsMainBeamRotated;
            Utils.isMainBeamRotated(m_joint.InputObjects[1], m_joint.InputObjects[0], out bIsMainBeamRotated, true);
            if (bIsMainBeamRotated)
            {
                m_dBeamX = BeamY;
                m_dBeamY = BeamX;
            }
            else
            {
                m_dBeamX = BeamX;
                m_dBeamY = BeamY;
            }
        }

        // Get the plate offset in beam X axis
        private void getPlateXOffsetToBeam(IBeam beam, IBeam rafter, bool bUsedForPresize,
                                           out double dOffsetX, out bool bBoltBearing4BeamNeeded, out bool bInvertRowsInBoltPattern)
        {
            // All outputs start at zero or false, so the early returns below report no offset, no
            // bearing check on the beam and no row inversion.
            bBoltBearing4BeamNeeded = false;
            bInvertRowsInBoltPattern = false;
            dOffsetX = 0.0;

            // Getting the coord system for the plate
            DSCGEOMCOMLib.Vector3d endPlateVector = new DSCGEOMCOMLib.Vector3dClass();
            DSCGEOMCOMLib.CS3d endPlateCS;
            // The plate direction comes from the coordinate system at the top of the secondary
            // member, built by Utils.getCoordSystemForTopOfSecondary from the two members.
            Utils.getCoordSystemForTopOfSecondary(rafter, beam, out endPlateCS);

            // Getting the cut CS
            ICS3d beamWay = null, oppBeamWay = null;
            eBeamEnd beamEnd = default(eBeamEnd), oppBeamEnd = default(eBeamEnd);
            rafter.getCutOuterCS(true, beam, ref beamWay, ref oppBeamWay, ref beamEnd, ref oppBeamEnd, true);

            // If the rafter's cut Z axis is parallel to the plate's Y axis, the plate runs along
            // that Y axis. Otherwise the reversed plate Z axis is used, so that sorting below
            // always runs the same way along the plate.
            bool bIsTopFlangeOfBeam = beamWay.ZAxis.IsParallelWith((IVector3d)endPlateCS.YAxis);

            if (bIsTopFlangeOfBeam)
                endPlateVector.setFrom(endPlateCS.YAxis);
            else
            {
                endPlateVector.setFrom(endPlateCS.ZAxis); endPlateVector.Multiply(-1.0);
            }

            // Getting the plane orthogonal to beam
            beam.getCutOuterCS(true, rafter, ref beamWay, ref oppBeamWay, ref beamEnd, ref oppBeamEnd, true);
            DSCGEOMCOMLib.plane plane = new DSCGEOMCOMLib.planeClass();
            // This plane through the beam's cut origin, normal to the beam's cut Z axis, is where
            // the rafter extents and bolt points are compared.
            plane.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)beamWay.Origin, (DSCGEOMCOMLib.Vector3d)beamWay.ZAxis);

            // Getting the opening projection and sizes (but without the ling profile because useless)
            ILine3d line = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
            IPoint3dArray Points = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
            // The rafter's outer body is intersected along its mid X axis. If that throws, its
            // start and end origins are used instead, and the points are then ordered along the
            // plate direction.
            try
            {
                IAstModeler myModeler = rafter.getAstModeler(eBodyContext.BC_Outer);
                line.CreateFromVectorAndPoint(rafter.PhysicalCSMid.Origin, rafter.PhysicalCSMid.XAxis);
                Points = myModeler.intersectWithLine(line);
            }
            catch (Exception)
            {
                Points.Add(rafter.PhysicalCSStart.Origin);
                Points.Add(rafter.PhysicalCSEnd.Origin);
            }
            Utils.SortPoints(ref Points, (IVector3d)endPlateVector);

            // With a single point, the first and last entries below are the same point.
            if (Points.Count < 1)
                return;

            IPoint3d p1 = Points[0];
            IPoint3d p2 = Points[Points.Count - 1];

            // Projection plane
            IVector3d projection = beam.PhysicalCSMid.XAxis;
            p1.Project((IPlane)plane, projection);
            p2.Project((IPlane)plane, projection);

            int nPlateLayout = (int)Utils.getJointParameter(m_joint, "PlateLayout", 2);
            double dfProjectionOnTop = (double)Utils.getJointParameter(m_joint, "Projection1", 0.0);
            double dfProjectionOnBottom = (double)Utils.getJointParameter(m_joint, "Projection2", 0.0);
            double dfPlateLength = (double)Utils.getJointParameter(m_joint, "PlateLength", 10.0);
            int nNumberOfBoltsInX = (int)Utils.getJointParameter(m_joint, "NumberOfBoltsInX", 2);
            double dfIntermediateDistanceX = (double)Utils.getJointParameter(m_joint, "IntermediateDistanceX", 75.0);
            double dfOffset = (double)Utils.getJointParameter(m_joint, "Offset", 0.0);

            // Span of the bolt rows. Example: three rows at 75 span 150.
            double dfBoltsWidthX = (nNumberOfBoltsInX - 1) * dfIntermediateDistanceX;

            IPoint3d pMDown = beam.PhysicalCSMid.Origin;
            IPoint3d pMUp = beam.PhysicalCSMid.Origin;

            // Getting the plate size;
            double dBoltsDown;
            double dBoltsUp;
            // dBoltsDown and dBoltsUp are signed distances from the beam's mid origin to the plate
            // ends along the plate direction. Example for layout 0: span 150, bottom and top
            // projections 30 and offset 10 give down = 75 + 30 − 10 = 95 and up = −(75 + 30 + 10)
            // = −115, 210 apart.
            if (nPlateLayout == 0)
            {
                // Projection over the beam
                dBoltsDown = dfBoltsWidthX / 2.0 + dfProjectionOnBottom - dfOffset;
                dBoltsUp = -(dfBoltsWidthX / 2.0 + dfProjectionOnTop + dfOffset);
            }
            else if (nPlateLayout == 1)
            {
                // Projections disabled, bolts over the plate
                dBoltsDown = dfPlateLength / 2.0;
                // Layout 1 centres the stored plate length on the mid origin, for example ±125 for
                // length 250.
                dBoltsUp = -dfPlateLength / 2.0;
            }
            else
            {
                // Projections over the plate
                dBoltsDown = m_dBeamX / 2.0 + dfProjectionOnBottom;
                // Layout 2 uses half the measured m_dBeamX plus the bottom or top projection.
                dBoltsUp = -(m_dBeamX / 2.0 + dfProjectionOnTop);
            }

            // Distance between rafter and bolts offset
            DSCGEOMCOMLib.Vector3d vdBoltsDown = new DSCGEOMCOMLib.Vector3dClass(); vdBoltsDown.setFrom(endPlateVector);
            // Projecting this vector in the web plane 
            vdBoltsDown.Project(plane);
            // The vector is normalized before scaling, so the resulting points lie exactly the
            // signed distance from the mid origin.
            vdBoltsDown.Normalize();
            vdBoltsDown.Multiply(dBoltsDown);
            pMDown.Add((IVector3d)vdBoltsDown);

            // The same vector object is reset from the plate direction, then scaled to dBoltsUp to
            // place the other plate end.
            vdBoltsDown.setFrom(endPlateVector);
            vdBoltsDown.Normalize();
            vdBoltsDown.Multiply(dBoltsUp);
            pMUp.Add((IVector3d)vdBoltsDown);

            // Projection on the plate
            pMDown.Project((IPlane)plane, projection);
            pMUp.Project((IPlane)plane, projection);

            // Distance between main beam and the plate
            DSCGEOMCOMLib.Vector3d vd = new DSCGEOMCOMLib.Vector3dClass();

            // Projection plane
            bool bIsMainBeamRotated;
            Utils.isMainBeamRotated(m_joint.InputObjects[1], m_joint.InputObjects[0], out bIsMainBeamRotated, true);
            // The second comparison plane passes through the beam's mid origin, with its Z axis as
            // normal when rotated and its Y axis otherwise.
            if (bIsMainBeamRotated)
                vd.setFrom((DSCGEOMCOMLib.Vector3d)beam.PhysicalCSMid.ZAxis);
            else
                vd.setFrom((DSCGEOMCOMLib.Vector3d)beam.PhysicalCSMid.YAxis);
            DSCGEOMCOMLib.plane planeWeb = new DSCGEOMCOMLib.planeClass();
            planeWeb.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)beam.PhysicalCSMid.Origin, vd);

            // Compute connection distance and offset
            int nVerticalSawCut = (int)Utils.getJointParameter(m_joint, "VerticalSawCut", 0);
            // Only presizing with VerticalSawCut set re-measures the beam across its depth. The
            // far point p2 is replaced by the last beam hit along the plate direction.
            if (bUsedForPresize && nVerticalSawCut == 1)
            {
                // Re-calculating vertical distance depending on sizing
                IVector3d vd2 = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
                if (bIsMainBeamRotated)
                    vd2.setFrom(beam.PhysicalCSMid.YAxis);
                else
                    vd2.setFrom(beam.PhysicalCSMid.ZAxis);

                try
                {
                    IAstModeler myModeler2 = beam.getAstModeler(eBodyContext.BC_Outer);
                    line.CreateFromVectorAndPoint(beam.PhysicalCSMid.Origin, vd2);
                    Points = myModeler2.intersectWithLine(line);
                }
                catch (Exception)
                {
                    // If the body cannot be intersected, two points at plus and minus half of the
                    // profile height or width stand in for the hits, chosen by rotation.
                    Points.Clear();
                    double vertLength = 0.0;
                    if (bIsMainBeamRotated)
                        vertLength = beam.getProfType().getGeometricalData(eProfCommonData.Profile_h);
                    else
                        vertLength = beam.getProfType().getGeometricalData(eProfCommonData.Profile_b);

                    IVector3d v1 = vd2;
                    IPoint3d q1 = beam.PhysicalCSMid.Origin;
                    IPoint3d q2 = beam.PhysicalCSMid.Origin;

                    v1.Normalize(); v1.Multiply(vertLength / 2.0);
                    q1.Add(v1);

                    v1.Normalize(); v1.Multiply(-vertLength / 2.0);
                    q2.Add(v1);

                    Points.Add(q1);
                    Points.Add(q2);
                }
                if (Points.Count > 1)
                {
                    Utils.SortPoints(ref Points, (IVector3d)endPlateVector);
                    p2.setFrom(Points[Points.Count - 1]);
                    p2.orthoProject((IPlane)plane);
                }
            }

            // All four points are flattened onto the second plane so that only their positions
            // along the plate direction are compared.
            p1.orthoProject((IPlane)planeWeb);
            p2.orthoProject((IPlane)planeWeb);
            pMDown.orthoProject((IPlane)planeWeb);
            pMUp.orthoProject((IPlane)planeWeb);

            IPoint3dArray pSort = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
            pSort.Add(p1); pSort.Add(p2);

            // p1 and p2 are put in plate order first. The two plate-end points are then added, and
            // all four are sorted again.
            Utils.SortPoints(ref pSort, (IVector3d)endPlateVector);
            p1.setFrom(pSort[0]);
            p2.setFrom(pSort[1]);

            pSort.Add(pMDown); pSort.Add(pMUp);
            Utils.SortPoints(ref pSort, (IVector3d)endPlateVector);

            // tw1 is how far p1 lies from the first of the four sorted points, and tw2 how far p2
            // lies from the last.
            double tw1 = p1.DistanceTo(pSort[0]);
            double tw2 = p2.DistanceTo(pSort[(int)pSort.Count - 1]);

            // When both are within 0.001, the member extents are themselves the outermost points,
            // so no offset is reported.
            if (Math.Abs(tw1) <= 0.001 && Math.Abs(tw2) <= 0.001)
                return;
            else
            {
                // When only the first end coincides, the offset is measured from p2 to the upper
                // plate end; otherwise it is measured from p1 to the lower plate end.
                if (Math.Abs(tw1) < 0.001)
                    dOffsetX = p2.DistanceTo(pMUp);
                else
                    dOffsetX = p1.DistanceTo(pMDown);

                // With a vertical saw cut, the rows are reversed when the plate direction does not
                // point along the rafter's opposite cut Z axis within 1e-2, and the bolts must
                // also be checked for bearing on the beam.
                if (nVerticalSawCut == 1)
                {
                    rafter.getCutOuterCS(false, beam, ref beamWay, ref oppBeamWay, ref beamEnd, ref oppBeamEnd, true);
                    bInvertRowsInBoltPattern = !endPlateVector.IsCodirectionalWithTol((DSCGEOMCOMLib.Vector3d)beamWay.ZAxis, 1e-2);
                    bBoltBearing4BeamNeeded = true;
                }
            }
        }

        // Get the length welded on flange and on web
        private void getWeldLength(IBeam beam, IBeam rafter, bool bUsedForPresize,
                                   out double dLw_flange, out double dLw_web)
        {
            // Lengths start at zero, and each branch below adds or assigns only the parts that
            // apply.
            dLw_flange = 0.0;
            dLw_web = 0.0;

            ICS3d beamWay = null, oppBeamWay = null;
            eBeamEnd beamEnd = default(eBeamEnd), oppBeamEnd = default(eBeamEnd);
            // The cut plane is used only to project the outer polygon of non-I sections when their
            // full perimeter is welded.
            beam.getCutOuterCS(false, rafter, ref beamWay, ref oppBeamWay, ref beamEnd, ref oppBeamEnd, true);
            DSCGEOMCOMLib.plane plane = new DSCGEOMCOMLib.planeClass();
            plane.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)beamWay.Origin, (DSCGEOMCOMLib.Vector3d)beamWay.ZAxis);

            // Relative bolt position
            int nPlateLayout = (int)Utils.getJointParameter(m_joint, "PlateLayout", 2);
            double dfOffset = (double)Utils.getJointParameter(m_joint, "Offset", 0.0);
            double dfProjectionOnTop = (double)Utils.getJointParameter(m_joint, "Projection1", 0.0);
            double dfProjectionOnBottom = (double)Utils.getJointParameter(m_joint, "Projection2", 0.0);
            double dfProjectionOnLeft = (double)Utils.getJointParameter(m_joint, "Projection3", 0.0);
            double dfProjectionOnRight = (double)Utils.getJointParameter(m_joint, "Projection4", 0.0);
            double dfPlateLength = (double)Utils.getJointParameter(m_joint, "PlateLength", 10.0);
            int nNumberOfBoltsInX = (int)Utils.getJointParameter(m_joint, "NumberOfBoltsInX", 2);
            int nNumberOfBoltsInY = (int)Utils.getJointParameter(m_joint, "NumberOfBoltsInY", 2);
            double dfIntermediateDistanceX = (double)Utils.getJointParameter(m_joint, "IntermediateDistanceX", 75.0);
            int nOnGaugeLine = (int)Utils.getJointParameter(m_joint, "OnGaugeLine", 1);
            double dfGaugeLine = 35.0;
            if (nOnGaugeLine == 1)
            {
                // Getting the gauge line from the profile library
                Utils.GetGaugeLinesDist(m_joint.InputObjects[0], out dfGaugeLine, false);
            }

            // As in getBoltPattern, the gauge distance or 35 serves only as the fallback column
            // spacing.
            double dfIntermediateDistanceY = (double)Utils.getJointParameter(m_joint, "IntermediateDistanceY", dfGaugeLine);

            // Rafter profile sizes
            IProfType profType = beam.getProfType();
            // The sizes come from the profile of the beam argument, which callers pass as input
            // object 1.
            double dtf1 = 0.0, dws1 = 0.0, dhs1 = 0.0, dbs1 = 0.0;
            dbs1 = profType.getGeometricalData(eProfCommonData.Profile_b);
            dhs1 = profType.getGeometricalData(eProfCommonData.Profile_h);
            dtf1 = profType.getGeometricalData(eProfCommonData.Profile_tf);
            dws1 = profType.getGeometricalData(eProfCommonData.Profile_tw);
            // Only the exact type text "I" selects the web-and-flange formulas below; any other
            // type uses the outer polygon or a web-only length.
            string sTypeSec = Utils.getBeamType(beam);

            // Get the degre of w.r.t. lateral axis of profile web
            double dangleY = (double)((DSCGEOMCOMLib.Vector3d)rafter.PhysicalCSMid.XAxis).GetAngle((DSCGEOMCOMLib.Vector3d)beam.PhysicalCSMid.XAxis);
            // Subtracting π/2 turns the angle between the two X axes into a deviation from square.
            // At 90° the cosine is 1 and nothing is scaled. At 60° the cosine is 0.866, so the
            // scaled sizes grow by about 1.155.
            dangleY -= Math.PI / 2.0;
            double dangleYrad = Math.Abs(Math.Cos(dangleY));
            // Near-parallel axes would give a cosine of almost 0, and the scaling below divides by
            // it, so the factor falls back to 1.
            if (dangleYrad < 1.0e-6)
                dangleYrad = 1.0;

            bool bIsMainBeamRotated;
            Utils.isMainBeamRotated(m_joint.InputObjects[1], m_joint.InputObjects[0], out bIsMainBeamRotated, true);
            // When not rotated, plate coverage is measured along X against half the flange width;
            // when rotated, it is measured along Y against half the height.
            if (!bIsMainBeamRotated)
            {
                // Calculate the X-axis distance spanned by the bolt pattern
                double dspanXBoltsX = (nNumberOfBoltsInX - 1) * dfIntermediateDistanceX;
                double dOffsetX = 0.0;
                double dOffsetXopp = 0.0;

                // Projection over the steel section
                if (nPlateLayout == 0)
                {
                    // Bolts on top of the steel section
                    dOffsetX = dspanXBoltsX / 2.0 + dfProjectionOnLeft - dfOffset;
                    // The layout 0 half-widths are the half bolt span plus the left or right
                    // projection, shifted in opposite directions by the offset.
                    dOffsetXopp = dspanXBoltsX / 2.0 + dfProjectionOnRight + dfOffset;
                }
                else if (nPlateLayout == 1)
                {
                    // Projections disabled, bolts over the plate
                    dOffsetX = dfPlateLength / 2.0;
                    dOffsetXopp = dfPlateLength / 2.0;
                }
                else
                {
                    // Projections over the plate
                    dOffsetX = m_dBeamX / 2.0 + dfProjectionOnLeft;
                    // For layout 2 both half-widths are half of m_dBeamX plus the left projection.
                    dOffsetXopp = m_dBeamX / 2.0 + dfProjectionOnLeft;
                }

                // The flange thickness and height are stretched by the angle factor, giving the
                // sizes across a skewed cut.
                dtf1 = dtf1 * (1.0 / dangleYrad);
                dhs1 = dhs1 * (1.0 / dangleYrad);

                // A half-width at or above b/2, within 1e-4, counts as covering that side. When
                // both sides are covered, the whole profile is welded.
                if ((dOffsetX > dbs1 / 2.0 || Math.Abs(dOffsetX - dbs1 / 2.0) < 1.0e-4)
                        && (dOffsetXopp > dbs1 / 2.0 || Math.Abs(dOffsetXopp - dbs1 / 2.0) < 1.0e-4))
                {
                    if (sTypeSec != "I")
                    {
                        IAugPolygon3d augPolygon = profType.getOuterAugPolygon(true, 1.0e-4, false, false);
                        augPolygon.orthoProject((IPlane)plane);
                        dLw_web = augPolygon.Perimeter;
                    }
                    else
                    {
                        dLw_web = 2.0 * (dhs1 - 2.0 * dtf1);
                        dLw_flange = 2.0 * (2.0 * dbs1 - dws1 + 2.0 * dtf1);
                    }
                }
                else
                {
                    // When the plate covers neither side, only the web is welded, over both
                    // half-widths and on both faces. Half-widths of 60 and 60 give 2 × 120 = 240.
                    if ((dOffsetX < dbs1 / 2.0) && (dOffsetXopp < dbs1 / 2.0))
                    {
                        dLw_web = 2.0 * (dOffsetX + dOffsetXopp);
                    }
                    else
                    {
                        if (sTypeSec == "I")
                            dLw_flange = 2.0 * dbs1 - dws1 + 2.0 * dtf1;

                        // Non-I sections have no flange deduction, so their web cap becomes h/2.
                        if (sTypeSec != "I")
                            dtf1 = 0.0;

                        if (dOffsetX > dhs1 / 2.0)
                            dLw_web = dLw_web + (dhs1 / 2.0 - dtf1);
                        else
                            dLw_web = dLw_web + dOffsetX;

                        if (dOffsetXopp > dhs1 / 2.0)
                            dLw_web = dLw_web + (dhs1 / 2.0 - dtf1);
                        else
                            dLw_web = dLw_web + dOffsetXopp;
                        // The summed web length is doubled for both faces. Half-widths 100 and 50
                        // with h 300 give (100 + 50) × 2 = 300.
                        dLw_web = dLw_web * 2.0;
                    }
                }
            }
            else
            {
                double dOffsetY = 0.0;
                double dOffsetYopp = 0.0;

                // Projection over the steel section
                if (nPlateLayout == 0)
                {
                    // Bolts on top of the steel section
                    dOffsetY = (nNumberOfBoltsInY - 1) * dfIntermediateDistanceY / 2.0 + dfProjectionOnRight;
                    // The rotated layout 0 half-widths are the half column span plus the right or
                    // left projection.
                    dOffsetYopp = (nNumberOfBoltsInY - 1) * dfIntermediateDistanceY / 2.0 + dfProjectionOnLeft;
                }
                else
                {
                    // Projections disabled, bolts over the plate
                    // Projections over the plate
                    dOffsetY = m_dPlateWidth / 2.0;
                    // The other layouts use half of m_dPlateWidth, so getBoltPattern must already
                    // have run for the current parameters.
                    dOffsetYopp = m_dPlateWidth / 2.0;
                }

                // When rotated, the flange width and web thickness are the sizes stretched by the
                // angle factor.
                dbs1 = dbs1 * (1.0 / dangleYrad);
                dws1 = dws1 * (1.0 / dangleYrad);

                // The same three cases as the unrotated branch follow, but measured against half
                // the height.
                if ((dOffsetY > dhs1 / 2.0 || Math.Abs(dOffsetY - dhs1 / 2.0) < 1.0e-4)
                        && (dOffsetYopp > dhs1 / 2.0 || Math.Abs(dOffsetYopp - dhs1 / 2.0) < 1.0e-4))
                {
                    if (sTypeSec != "I")
                    {
                        IAugPolygon3d augPolygon = profType.getOuterAugPolygon(true, 1.0e-4, false, false);
                        augPolygon.orthoProject((IPlane)plane);
                        dLw_web = augPolygon.Perimeter;
                    }
                    else
                    {
                        dLw_web = 2.0 * (dhs1 - 2.0 * dtf1);
                        dLw_flange = 2.0 * (2.0 * dbs1 - dws1 + 2.0 * dtf1);
                    }
                }
                else
                {
                    if ((dOffsetY < dhs1 / 2.0) && (dOffsetYopp < dhs1 / 2.0))
                    {
                        dLw_web = 2.0 * (dOffsetY + dOffsetYopp);
                    }
                    else
                    {
                        if (sTypeSec == "I")
                            dLw_flange = 2.0 * dbs1 - dws1 + 2.0 * dtf1;

                        if (sTypeSec != "I")
                            dtf1 = 0.0;

                        if (dOffsetY > dhs1 / 2.0)
                            dLw_web = dLw_web + (dhs1 / 2.0 - dtf1);
                        else
                            dLw_web = dLw_web + dOffsetY;

                        if (dOffsetYopp > dhs1 / 2.0)
                            dLw_web = dLw_web + (dhs1 / 2.0 - dtf1);
                        else
                            dLw_web = dLw_web + dOffsetYopp;

                        dLw_web = dLw_web * 2.0;
                    }
                }
            }
        }

        // Checking bolts checking
        private eJointStatus checkBolts(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            // Checks the bolts for one load case and returns JS_Ok only if every verification that
            // applies passes.
            eJointStatus theStatus;
            double[] dfPlateFu = new double[2];
            double[] dfPlateThickness = new double[2];

            // Index 0 is the plate and index 1 the face of input object 0, matching the hole
            // arrays built in getBoltPattern.
            dfPlateThickness[0] = m_dfPlateThickness;
            dfPlateThickness[1] = getMainBeamFaceThickness();
            dfPlateFu[0] = m_PlateMaterial.Fu;
            dfPlateFu[1] = m_MainBeamMaterial.Fu;

            // Offset in beam axes
            double dfOffsetBeamX;
            bool bBoltBearing4BeamNeeded, bInvertRowsInBoltPattern;
            // The members are passed as input object 1 for the beam and input object 0 for the
            // rafter, with presize geometry turned off.
            getPlateXOffsetToBeam(m_joint.InputObjects[1], m_joint.InputObjects[0], false,
                                  out dfOffsetBeamX, out bBoltBearing4BeamNeeded, out bInvertRowsInBoltPattern);
            // The rows are reversed in place on the caller's pattern, which is why CheckJoint
            // rebuilds the pattern for every case.
            if (bInvertRowsInBoltPattern)
                Array.Reverse(BoltPattern.IntermedDistRows, 0, BoltPattern.IntermedDistRows.Length);

            // Checking the bolt diameter
            Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
            BoltStrengthCheck BoltsChecking = new BoltStrengthCheck(NAJoints.GableWallEndPlate, new UnitsManager(m_joint.Units), Report,
                                                  m_NAStandard, m_DesignSystem, BoltPattern, dfPlateFu, dfPlateThickness, true, 0.0);
            // Both vertical offsets are zero while the bolt conditions are verified. The beam-side
            // offset is applied only afterwards, for the strength checks.
            BoltsChecking.BoltVerticalTopOffset[0] = 0.0;
            BoltsChecking.BoltVerticalTopOffset[1] = 0.0;
            BoltsChecking.ThreadCondition = m_BoltThreadCondition;
            BoltsChecking.BoltStandard = (string)Utils.getJointParameter(m_joint, "BoltType", Utils.getDefaultSTR("C401_Norm"));
            BoltsChecking.SecBeamWidth = m_joint.InputObjects[1].getProfType().getGeometricalData(eProfCommonData.Profile_b);
            BoltsChecking.VerfiyConditions = false;

            // A result of 0 from VerifyConditions means the conditions passed; any other value
            // marks the bolts as failed.
            theStatus = (BoltsChecking.VerifyConditions() == 0) ? eJointStatus.JS_Ok : eJointStatus.JS_NotOk;

            BoltsChecking.BoltVerticalTopOffset[1] = -dfOffsetBeamX;
            BoltsChecking.SkipBoltEdgeDistanceBearing4Beam = false;
            // Edge distance and bearing on the beam are checked only when getPlateXOffsetToBeam
            // asked for it, which happens only with a vertical saw cut.
            if (!bBoltBearing4BeamNeeded)
                BoltsChecking.SkipBoltEdgeDistanceBearing4Beam = true;

            // Checking in shear
            if ((m_dfP_proj[nTorsorsIndex] < 0.0) || Utils.Equals(m_dfP_proj[nTorsorsIndex], 0.0))
                BoltsChecking.OnlyShearForceExists = true;

            // Once a step has failed, the later checks still run so that their results appear in
            // the report, but their return values are ignored.
            if (theStatus == eJointStatus.JS_Ok)
            {
                // The shear check uses the projected shear of this case, with the other three
                // force arguments set to zero.
                theStatus = (BoltsChecking.Check(m_dfV_proj[nTorsorsIndex], 0.0, 0.0, 0.0) == 0) ? eJointStatus.JS_Ok : eJointStatus.JS_NotOk;
            }
            else
                BoltsChecking.Check(m_dfV_proj[nTorsorsIndex], 0.0, 0.0, 0.0);

            // 2. Checking the bolt diameter with Check_NonStructural_Bolts_Str_Comb_F_Fv
            if ((m_dfP_proj[nTorsorsIndex] > 0.0) && !Utils.Equals(m_dfP_proj[nTorsorsIndex], 0.0))
            {
                // The combined tension-and-shear check runs only for a projected axial force above
                // zero.
                if (theStatus == eJointStatus.JS_Ok)
                {
                    theStatus = (BoltsChecking.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex],
                                 m_dfV_proj[nTorsorsIndex]) == 0) ? eJointStatus.JS_Ok : eJointStatus.JS_NotOk;
                }
                else
                    BoltsChecking.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]);
            }


            return theStatus;
        }

        // Presizing bolts
        private eJointStatus presizeBolts(JointDesignReport Report, ref RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            // Starts as JS_NotOk so the sizing loop below runs at least once.
            eJointStatus theStatus = eJointStatus.JS_NotOk;
            double[] dfPlateFu = new double[2];
            double[] dfPlateThickness = new double[2];

            // Root Bolt Diameter
            int nNumberOfBoltsInX = (int)Utils.getJointParameter(m_joint, "NumberOfBoltsInX", 2);
            // The starting diameter is kept so that it can be restored if no available diameter
            // passes.
            double dfInitBoltDiameter = m_dfBoltDiameter;
            string sBoltStandard = (string)Utils.getJointParameter(m_joint, "BoltType", Utils.getDefaultSTR("C401_Norm"));
            string sBoltAssembly = (string)Utils.getJointParameter(m_joint, "BoltAssembly", Utils.getDefaultSTR("C401_Garnitur"));
            string sBoltMat = (string)Utils.getJointParameter(m_joint, "BoltGrade", Utils.getDefaultSTR("C401_Material"));

            // Material and thicknesses
            dfPlateThickness[0] = m_dfPlateThickness;
            dfPlateThickness[1] = getMainBeamFaceThickness();
            dfPlateFu[0] = m_PlateMaterial.Fu;
            dfPlateFu[1] = m_MainBeamMaterial.Fu;

            // The flag stays true until Utils.getNextAvailableBoltDiameter sets it false, which
            // ends the loop below.
            bool bIncreaseNumberOfRows = true;
            // Trials are written to a scratch report. Only its last bolt chapter and its capacity
            // values are copied into Report at the end.
            JointDesignReport Report2 = new JointDesignReport(new UnitsManager(m_joint.Units));
            Report2.Name = Prompts.Instance["CurrentReport"];

            // Each failing pass moves to the next available diameter. The loop stops on success or
            // once the diameter lookup clears the flag.
            while ((theStatus != eJointStatus.JS_Ok) && (bIncreaseNumberOfRows != false))
            {
                // Checking the bolt diameter
                getBoltPattern(out BoltPattern, false);
                Report2.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
                // Capacity values are reset on each trial so that only the final trial feeds the
                // copied capacity.
                Report2.ConnectionCapacity.resetValues();

                // Offset in beam axes
                double dfOffsetBeamX;
                bool bBoltBearing4BeamNeeded, bInvertRowsInBoltPattern;
                getPlateXOffsetToBeam(m_joint.InputObjects[1], m_joint.InputObjects[0], true,
                                      out dfOffsetBeamX, out bBoltBearing4BeamNeeded, out bInvertRowsInBoltPattern);
                // getBoltPattern has just rebuilt the pattern, so the rows are reversed exactly
                // once per trial.
                if (bInvertRowsInBoltPattern)
                    Array.Reverse(BoltPattern.IntermedDistRows, 0, BoltPattern.IntermedDistRows.Length);

                // Checking the bolt diameter
                BoltStrengthCheck BoltsChecking = new BoltStrengthCheck(NAJoints.GableWallEndPlate, new UnitsManager(m_joint.Units), Report2,
                                                      m_NAStandard, m_DesignSystem, BoltPattern, dfPlateFu, dfPlateThickness, false, 0.0);
                // Compared with checkBolts, presizing sets UsedForChecking to false. A missing
                // beam bearing check is expressed here by one connected object rather than by
                // skipping edge distance.
                BoltsChecking.UsedForChecking = false;
                BoltsChecking.BoltVerticalTopOffset[0] = 0.0;
                BoltsChecking.BoltVerticalTopOffset[1] = 0.0;
                BoltsChecking.ThreadCondition = m_BoltThreadCondition;
                BoltsChecking.BoltStandard = sBoltStandard;
                BoltsChecking.SecBeamWidth = m_joint.InputObjects[1].getProfType().getGeometricalData(eProfCommonData.Profile_b);
                BoltsChecking.VerfiyConditions = false;

                // Conditions are verified with zero offsets, and only then does the beam-side
                // offset apply, as in checkBolts.
                theStatus = (BoltsChecking.VerifyConditions() == 0) ? eJointStatus.JS_Ok : eJointStatus.JS_NotOk;

                BoltsChecking.BoltVerticalTopOffset[1] = -dfOffsetBeamX;
                if (!bBoltBearing4BeamNeeded)
                    BoltsChecking.NumberOfConnObjs = 1;

                // Checking in shear
                if ((m_dfP_proj[nTorsorsIndex] < 0.0) || Utils.Equals(m_dfP_proj[nTorsorsIndex], 0.0))
                    BoltsChecking.OnlyShearForceExists = true;

                if (theStatus == eJointStatus.JS_Ok)
                {
                    theStatus = (BoltsChecking.Check(m_dfV_proj[nTorsorsIndex], 0.0, 0.0, 0.0) == 0) ? eJointStatus.JS_Ok : eJointStatus.JS_NotOk;
                }
                else
                {
                    BoltsChecking.Check(m_dfV_proj[nTorsorsIndex], 0.0, 0.0, 0.0);
                }

                // 2. Checking the bolt diameter with Check_NonStructural_Bolts_Str_Comb_F_Fv
                if ((m_dfP_proj[nTorsorsIndex] > 0.0) && !Utils.Equals(m_dfP_proj[nTorsorsIndex], 0.0))
                {
                    if (theStatus == eJointStatus.JS_Ok)
                    {
                        theStatus = (BoltsChecking.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex],
                                     m_dfV_proj[nTorsorsIndex]) == 0) ? eJointStatus.JS_Ok : eJointStatus.JS_NotOk;
                    }
                    else
                        BoltsChecking.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]);
                }


                // If bolt diameter is failed, we have to find an another one
                if (theStatus != eJointStatus.JS_Ok)
                {
                    double dfBoltDiameter = m_dfBoltDiameter;
                    // The next diameter depends on the stored bolt standard, assembly and grade
                    // and on the current diameter. Writing it to the BoltDiameter parameter is
                    // what makes getBoltPattern build the next trial with it.
                    BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(sBoltStandard, sBoltAssembly, sBoltMat,
                                               dfBoltDiameter, out bIncreaseNumberOfRows);

                    m_joint.SetJointParam(BoltPattern.BoltDiameter, "BoltDiameter");
                    m_dfBoltDiameter = BoltPattern.BoltDiameter;
                }
            }

            // If no diameter passed, the starting diameter is restored and the bolt count is
            // written back as read at the start. The pattern is then checked once more, so the
            // report shows the failure for the original bolts.
            if (theStatus != eJointStatus.JS_Ok)
            {
                // Bolt are oversized then set to minimum and assume one bolt row
                m_joint.SetJointParam(dfInitBoltDiameter, "BoltDiameter");
                m_dfBoltDiameter = dfInitBoltDiameter;
                m_joint.SetJointParam(nNumberOfBoltsInX, "NumberOfBoltsInX");

                BoltPattern.BoltDiameter = dfInitBoltDiameter;
                getBoltPattern(out BoltPattern, false);
                Report2.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
                Report2.ConnectionCapacity.resetValues();

                // Offset in beam axes
                double dfOffsetBeamX;
                bool bBoltBearing4BeamNeeded, bInvertRowsInBoltPattern;
                getPlateXOffsetToBeam(m_joint.InputObjects[1], m_joint.InputObjects[0], true,
                                      out dfOffsetBeamX, out bBoltBearing4BeamNeeded, out bInvertRowsInBoltPattern);
                if (bInvertRowsInBoltPattern)
                    Array.Reverse(BoltPattern.IntermedDistRows, 0, BoltPattern.IntermedDistRows.Length);

                // Checking the bolt diameter
                BoltStrengthCheck BoltsChecking = new BoltStrengthCheck(NAJoints.GableWallEndPlate, new UnitsManager(m_joint.Units), Report2,
                                                      m_NAStandard, m_DesignSystem, BoltPattern, dfPlateFu, dfPlateThickness, false, 0.0);
                BoltsChecking.UsedForChecking = false;
                BoltsChecking.BoltVerticalTopOffset[0] = 0.0;
                BoltsChecking.BoltVerticalTopOffset[1] = 0.0;
                BoltsChecking.ThreadCondition = m_BoltThreadCondition;
                BoltsChecking.BoltStandard = sBoltStandard;
                BoltsChecking.SecBeamWidth = m_joint.InputObjects[1].getProfType().getGeometricalData(eProfCommonData.Profile_b);
                BoltsChecking.VerfiyConditions = false;

                theStatus = (BoltsChecking.VerifyConditions() == 0) ? eJointStatus.JS_Ok : eJointStatus.JS_NotOk;

                BoltsChecking.BoltVerticalTopOffset[1] = -dfOffsetBeamX;
                if (!bBoltBearing4BeamNeeded)
                    BoltsChecking.NumberOfConnObjs = 1;

                // Checking in shear
                if ((m_dfP_proj[nTorsorsIndex] < 0.0) || Utils.Equals(m_dfP_proj[nTorsorsIndex], 0.0))
                    BoltsChecking.OnlyShearForceExists = true;

                if (theStatus == eJointStatus.JS_Ok)
                {
                    theStatus = (BoltsChecking.Check(m_dfV_proj[nTorsorsIndex], 0.0, 0.0, 0.0) == 0) ? eJointStatus.JS_Ok : eJointStatus.JS_NotOk;
                }
                else
                {
                    BoltsChecking.Check(m_dfV_proj[nTorsorsIndex], 0.0, 0.0, 0.0);
                }

                // 2. Checking the bolt diameter with Check_NonStructural_Bolts_Str_Comb_F_Fv
                if ((m_dfP_proj[nTorsorsIndex] > 0.0) && !Utils.Equals(m_dfP_proj[nTorsorsIndex], 0.0))
                {
                    if (theStatus == eJointStatus.JS_Ok)
                    {
                        theStatus = (BoltsChecking.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex],
                                     m_dfV_proj[nTorsorsIndex]) == 0) ? eJointStatus.JS_Ok : eJointStatus.JS_NotOk;
                    }
                    else
                        BoltsChecking.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]);
                }
            }
            else
            {
                // On success, the passing diameter is kept in the field and in the joint
                // parameter.
                m_dfBoltDiameter = BoltPattern.BoltDiameter;
                m_joint.SetJointParam(m_dfBoltDiameter, "BoltDiameter");
            }
            // The capacity values are copied from the scratch report. An empty bolt chapter is
            // then added to Report, and its slot is overwritten with the last chapter of the
            // scratch report.
            Report.ConnectionCapacity.setNecessaryValuesFrom(Report2.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
            Report.Chapter[Report.Chapter.Length - 1] = Report2.Chapter[Report2.Chapter.Length - 1];
            return theStatus;
        }

        // Checking plate 
        private eJointStatus checkPlate(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            // Builds one end-plate strength check from the current thickness and plate size and
            // runs it with the projected shear of the case.
            eJointStatus theStatus = eJointStatus.JS_NotDone;

            // The thickness of the connected face of input object 0 is handed to the plate check
            // with the plate's own thickness.
            double dWebThickness = getMainBeamFaceThickness();

            // Used for projection connection
            double dhs;
            bool bIsMainBeamRotated;
            IProfType beamProfType = m_joint.InputObjects[1].getProfType();
            // Rotation decides whether the height or the flange width of input object 1 is passed
            // to the plate check.
            Utils.isMainBeamRotated(m_joint.InputObjects[0], m_joint.InputObjects[1], out bIsMainBeamRotated, true);

            if (bIsMainBeamRotated)
                dhs = beamProfType.getGeometricalData(eProfCommonData.Profile_h);
            else
                dhs = beamProfType.getGeometricalData(eProfCommonData.Profile_b);

            Report.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
            // m_dPlateLength and m_dPlateWidth come from the last getBoltPattern call, so the
            // plate size must match the pattern passed in.
            EndPlateStrengthCheck Check = new EndPlateStrengthCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPattern, m_DesignSystem,
                                          m_dfPlateThickness, dWebThickness, m_dPlateLength, m_dPlateWidth, m_PlateMaterial, dhs);

            theStatus = (Check.Check(m_dfV_proj[nTorsorsIndex]) == 0) ? eJointStatus.JS_Ok : eJointStatus.JS_NotOk;

            return theStatus;
        }

        // Presizing plate 
        private eJointStatus presizePlate(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus theStatus = eJointStatus.JS_NotDone;
            // The starting thickness is kept so that it can be restored, and so that a change can
            // be detected afterwards.
            double dfinit = m_dfPlateThickness;
            double dWebThickness = getMainBeamFaceThickness();

            // Used for projection connection
            double dhs;
            bool bIsMainBeamRotated;
            IProfType beamProfType = m_joint.InputObjects[1].getProfType();
            Utils.isMainBeamRotated(m_joint.InputObjects[0], m_joint.InputObjects[1], out bIsMainBeamRotated, true);
            if (bIsMainBeamRotated)
                dhs = beamProfType.getGeometricalData(eProfCommonData.Profile_h);
            else
                dhs = beamProfType.getGeometricalData(eProfCommonData.Profile_b);


            JointDesignReport Report2 = new JointDesignReport(new UnitsManager(m_joint.Units));
            Report2.Name = Prompts.Instance["CurrentReport"];
            // At most 10 trials are run, so the largest thickness tried is the start plus nine
            // steps.
            int nCounter = 0;

            // Metric grows the plate by 1 per failed trial; otherwise it grows by (1/16) × 25.4 =
            // 1.5875. Example: starting at 8 with 11 the first passing value, the trials are 8, 9,
            // 10 and 11.
            while ((theStatus != eJointStatus.JS_Ok) && (nCounter < 10))
            {
                Report2.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
                Report2.ConnectionCapacity.resetValues();
                EndPlateStrengthCheck Check2 = new EndPlateStrengthCheck(new UnitsManager(m_joint.Units), Report2, m_NAStandard, BoltPattern, m_DesignSystem,
                                               m_dfPlateThickness, dWebThickness, m_dPlateLength, m_dPlateWidth, m_PlateMaterial, dhs);

                theStatus = (Check2.Check(m_dfV_proj[nTorsorsIndex]) == 0) ? eJointStatus.JS_Ok : eJointStatus.JS_NotOk;
                if (theStatus != eJointStatus.JS_Ok)
                {
                    // Adding 1 mm to the plate thickness
                    if (m_DesignSystem == DesignSystem.Metric)
                        m_dfPlateThickness += 1.0;
                    else
                        m_dfPlateThickness += (1.0 / 16.0) * 25.4;
                }
                nCounter++;
            }

            // After ten failures, the starting thickness is restored in the field and the
            // parameter. It is then checked once more so the report shows that failure.
            if (theStatus != eJointStatus.JS_Ok)
            {
                m_joint.SetJointParam(dfinit, "PlateThickness");
                m_dfPlateThickness = dfinit;

                Report2.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
                Report2.ConnectionCapacity.resetValues();
                EndPlateStrengthCheck Check2 = new EndPlateStrengthCheck(new UnitsManager(m_joint.Units), Report2, m_NAStandard, BoltPattern, m_DesignSystem,
                                               m_dfPlateThickness, dWebThickness, m_dPlateLength, m_dPlateWidth, m_PlateMaterial, dhs);

                theStatus = (Check2.Check(m_dfV_proj[nTorsorsIndex]) == 0) ? eJointStatus.JS_Ok : eJointStatus.JS_NotOk;
            }
            else
            {
                m_joint.SetJointParam(m_dfPlateThickness, "PlateThickness");
                // Any accepted thickness other than the start sets m_bRedoAllChecking. That makes
                // PresizeJoint rerun every check with the thicker plate.
                if (!Utils.Equals(m_dfPlateThickness, dfinit))
                    m_bRedoAllChecking = true;   // plate is larger then initial plate
            }

            // Same merge as in presizeBolts: copy the capacity values, then replace the newly
            // added plate chapter with the last scratch chapter.
            Report.ConnectionCapacity.setNecessaryValuesFrom(Report2.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
            Report.Chapter[Report.Chapter.Length - 1] = Report2.Chapter[Report2.Chapter.Length - 1];

            return theStatus;
        }

        // Checking welds
        private eJointStatus checkWeld(JointDesignReport Report, int nTorsorsIndex)
        {
            // Checks the web weld and the additional flange weld together against the resultant of
            // the unprojected forces.
            eJointStatus theStatus = eJointStatus.JS_NotDone;

            // The stored weld sizes are used, and the configured default thickness applies where
            // none is stored.
            double dWeldThicknessEndPlateWeb = (double)Utils.getJointParameter(m_joint, "WeldThicknessEndPlateWeb", m_dfDefaultWeldThickness);
            double dWeldThicknessEndPlateFlangeTop = (double)Utils.getJointParameter(m_joint, "WeldThicknessEndPlateFlangeTop", m_dfDefaultWeldThickness);

            // The value 1 enters the weld strength check as its strength type, and also enters the
            // initial size formula in presizeWeld.
            int nWeldStrenghType = 1;    // Strength compared to the base metal;
            double[] dfPlateThickness = new double[2];
            double[] dfPlateFu = new double[2];

            // getWeldLength writes the flange and web lengths straight into the fields that the
            // flange weld settings below read.
            getWeldLength(m_joint.InputObjects[1], m_joint.InputObjects[0], false, out m_dfWeldLengthOnFlange, out m_dfWeldLengthOnWeb);
            // Index 0 is the plate and index 1 is the web thickness and material of input object
            // 1.
            dfPlateThickness[0] = m_dfPlateThickness;
            dfPlateThickness[1] = m_joint.InputObjects[1].getProfType().getGeometricalData(eProfCommonData.Profile_tw);

            dfPlateFu[0] = m_PlateMaterial.Fu;
            dfPlateFu[1] = m_SecBeamMaterial.Fu;

            Report.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
            WeldStrengthCheck Check = new WeldStrengthCheck(NAJoints.GableWallEndPlate, new UnitsManager(m_joint.Units), Report,
                                          m_NAStandard, m_DesignSystem, m_dfWeldLengthOnWeb, dWeldThicknessEndPlateWeb, m_dfFEXX, nWeldStrenghType,
                                          dfPlateThickness, dfPlateFu, true);
            // The flange weld is passed as an additional length and thickness on the same check,
            // and the maximum weld size check is turned off.
            Check.WeldLengthAdditional = m_dfWeldLengthOnFlange;
            Check.WeldThicknessAdditional = dWeldThicknessEndPlateFlangeTop;
            Check.doCheckMaxWeldSize = false;
            Check.StrengthCheck1Obj = true;

            // The shear is the resultant of the unprojected axial force and shear: P 30 and V 40
            // give √(900 + 1600) = 50.
            double dfShear = Math.Pow(m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex] + m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex], 0.5);
            theStatus = (Check.Check(dfShear) == 0) ? eJointStatus.JS_Ok : eJointStatus.JS_NotOk;

            return theStatus;
        }

        // Presizing welds
        private eJointStatus presizeWeld(JointDesignReport Report, int nTorsorsIndex)
        {
            // Sizes the web and flange welds for one case, starting from the stored sizes, writing
            // accepted sizes back to the joint parameters and restoring them on failure.
            eJointStatus theStatus = eJointStatus.JS_NotDone;

            double dfShear = Math.Pow(m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex] + m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex], 0.5);

            // welding value defined by interface
            double dWeldThicknessEndPlateWeb = (double)Utils.getJointParameter(m_joint, "WeldThicknessEndPlateWeb", m_dfDefaultWeldThickness);
            double dWeldThicknessEndPlateFlangeTop = (double)Utils.getJointParameter(m_joint, "WeldThicknessEndPlateFlangeTop", m_dfDefaultWeldThickness);
            // The stored sizes are kept before the lower bound below can raise them, so a failure
            // restores exactly what was stored.
            double dWeldThicknessEndPlateWebinit = dWeldThicknessEndPlateWeb;
            double dWeldThicknessEndPlateFlangeTopinit = dWeldThicknessEndPlateFlangeTop;

            // Passing true for presizing, the weld lengths are recomputed into the shared fields
            // before the size formula reads the web length.
            getWeldLength(m_joint.InputObjects[1], m_joint.InputObjects[0], true, out m_dfWeldLengthOnFlange, out m_dfWeldLengthOnWeb);
            int nWeldStrenghType = 1;    // Strength compared to the base metal;

            double[] dfPlateThickness = new double[2];
            double[] dfPlateFu = new double[2];
            dfPlateThickness[0] = m_dfPlateThickness;
            dfPlateThickness[1] = m_joint.InputObjects[1].getProfType().getGeometricalData(eProfCommonData.Profile_tw);

            dfPlateFu[0] = m_PlateMaterial.Fu;
            dfPlateFu[1] = m_SecBeamMaterial.Fu;

            // first initial value;
            double dfShearSited = 0.0;
            // The first trial size divides the shear by the web capacity per unit size. Example
            // for LRFD with FEXX 413.685, web length 1000 and shear 100000: 0.75 × 1 × 0.6 ×
            // 413.685 × 0.7071 × 1000 ≈ 131,634, giving about 0.76.
            if (m_NAStandard == NAStandard.LRFD)
            {
                double PHI = 0.75;
                dfShearSited = dfShear / (PHI * nWeldStrenghType * 0.6 * m_dfFEXX * Math.Cos(Math.PI / 4.0) * m_dfWeldLengthOnWeb);
            }
            else
            {
                double OMEGA = 2.0;
                // The ASD branch drops PHI and divides the capacity by OMEGA 2.0, which gives a
                // larger starting size than the LRFD branch.
                dfShearSited = dfShear / (nWeldStrenghType * 0.6 * m_dfFEXX * Math.Cos(Math.PI / 4.0) * m_dfWeldLengthOnWeb / OMEGA);
            }

            // The stored sizes are raised to the starting size but never lowered.
            if (dWeldThicknessEndPlateWeb < dfShearSited)
                dWeldThicknessEndPlateWeb = dfShearSited;
            if (dWeldThicknessEndPlateFlangeTop < dfShearSited)
                dWeldThicknessEndPlateFlangeTop = dfShearSited;

            // Up to 10 trials are run, each adding one step to a single weld.
            int nWelCheckCounter = 0;
            JointDesignReport Report2 = new JointDesignReport(new UnitsManager(m_joint.Units));
            Report2.Name = Prompts.Instance["CurrentReport"];

            while ((theStatus != eJointStatus.JS_Ok) && (nWelCheckCounter < 10))
            {
                Report2.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
                Report2.ConnectionCapacity.resetValues();
                WeldStrengthCheck Check2 = new WeldStrengthCheck(NAJoints.GableWallEndPlate, new UnitsManager(m_joint.Units),
                                               Report2, m_NAStandard, m_DesignSystem, m_dfWeldLengthOnWeb, dWeldThicknessEndPlateWeb,
                                               m_dfFEXX, nWeldStrenghType, dfPlateThickness, dfPlateFu, true);
                Check2.WeldLengthAdditional = m_dfWeldLengthOnFlange;
                Check2.WeldThicknessAdditional = dWeldThicknessEndPlateFlangeTop;
                Check2.doCheckMaxWeldSize = false;
                Check2.StrengthCheck1Obj = true;

                theStatus = (Check2.Check(dfShear) == 0) ? eJointStatus.JS_Ok : eJointStatus.JS_NotOk;
                // On odd trial numbers, when a flange weld exists, the flange weld grows;
                // otherwise the web weld grows. With a flange weld the growth alternates web,
                // flange, web, and so on. Without one only the web grows. Metric steps are 1, and
                // otherwise 0.0625 × 25.4 = 1.5875.
                if (theStatus != eJointStatus.JS_Ok)
                {
                    // Increasing weld thickness
                    if (nWelCheckCounter % 2 == 1 && m_dfWeldLengthOnFlange > 0.0 && !Utils.Equals(m_dfWeldLengthOnFlange, 0.0))
                    {
                        // top weld thickness
                        if (m_DesignSystem == DesignSystem.Metric)
                            dWeldThicknessEndPlateFlangeTop++;
                        else
                            dWeldThicknessEndPlateFlangeTop += 0.0625 * 25.4;
                    }
                    else
                    {
                        // web weld thickness
                        if (m_DesignSystem == DesignSystem.Metric)
                            dWeldThicknessEndPlateWeb++;		// Adding 1mm to thickness of weld
                        else
                            dWeldThicknessEndPlateWeb += 0.0625 * 25.4;
                    }
                }
                nWelCheckCounter++;
            }

            // If no trial passes, the stored sizes are written back, with the top flange size also
            // going to the bottom flange parameter. One more check records the failure in the
            // report.
            if (theStatus != eJointStatus.JS_Ok)
            {
                // Restoring the initial weld thicknesses
                m_joint.SetJointParam(dWeldThicknessEndPlateWebinit, "WeldThicknessEndPlateWeb");
                m_joint.SetJointParam(dWeldThicknessEndPlateFlangeTopinit, "WeldThicknessEndPlateFlangeTop");
                m_joint.SetJointParam(dWeldThicknessEndPlateFlangeTopinit, "WeldThicknessEndPlateFlangeBottom");

                Report2.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
                Report2.ConnectionCapacity.resetValues();
                WeldStrengthCheck Check2 = new WeldStrengthCheck(NAJoints.GableWallEndPlate, new UnitsManager(m_joint.Units),
                                               Report2, m_NAStandard, m_DesignSystem, m_dfWeldLengthOnWeb, dWeldThicknessEndPlateWebinit,
                                               m_dfFEXX, nWeldStrenghType, dfPlateThickness, dfPlateFu, true);
                Check2.WeldLengthAdditional = m_dfWeldLengthOnFlange;
                Check2.WeldThicknessAdditional = dWeldThicknessEndPlateFlangeTopinit;
                Check2.doCheckMaxWeldSize = false;
                Check2.StrengthCheck1Obj = true;
                theStatus = (Check2.Check(dfShear) == 0) ? eJointStatus.JS_Ok : eJointStatus.JS_NotOk;
            }
            else
            {
                // On success, the top flange size is written to both flange parameters, so the top
                // and bottom flange welds stay equal.
                m_joint.SetJointParam(dWeldThicknessEndPlateWeb, "WeldThicknessEndPlateWeb");
                m_joint.SetJointParam(dWeldThicknessEndPlateFlangeTop, "WeldThicknessEndPlateFlangeTop");
                m_joint.SetJointParam(dWeldThicknessEndPlateFlangeTop, "WeldThicknessEndPlateFlangeBottom");
            }

            // The chapter and capacity merge works as in presizeBolts and presizePlate.
            Report.ConnectionCapacity.setNecessaryValuesFrom(Report2.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
            Report.Chapter[Report.Chapter.Length - 1] = Report2.Chapter[Report2.Chapter.Length - 1];

            return theStatus;
        }

        // Checking of axial load
        private eJointStatus checkAxialLoad(JointDesignReport Report, RectangularBoltPattern BoltPattern, bool bPryingCheck, int nTorsorsIndex)
        {
            // Checks the plate under the projected axial force of the case, with prying included
            // when bPryingCheck is true.
            eJointStatus theStatus = eJointStatus.JS_NotDone;
            string sBoltStandard = (string)Utils.getJointParameter(m_joint, "BoltType", Utils.getDefaultSTR("C401_Norm"));
            // The web thickness of input object 1 is what goes into the check's last argument.
            double dhs = m_joint.InputObjects[1].getProfType().getGeometricalData(eProfCommonData.Profile_tw);

            // null is passed for the second pattern-like argument, and the object being checked is
            // flagged as a plate rather than a member.
            AxialLoadCheck Check = new AxialLoadCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPattern, null,
                                   m_DesignSystem, m_dfPlateThickness, m_PlateMaterial, sBoltStandard, dhs);
            Check.PryingCheck = bPryingCheck;
            Check.ObjectStrengthOnAxialLoad = false;
            Check.ObjectIsPlate = true;

            theStatus = (Check.Check(m_dfP_proj[nTorsorsIndex]) == 0) ? eJointStatus.JS_Ok : eJointStatus.JS_NotOk;

            return theStatus;
        }

        // Checking of rafter profile and opening size
        private void checkSecondaryBeamProfile(JointDesignReport Report)
        {
            // The flange width and flange thickness of input object 1 are what the profile
            // strength check receives.
            double dhw = m_joint.InputObjects[1].getProfType().getGeometricalData(eProfCommonData.Profile_b);
            double dtw = m_joint.InputObjects[1].getProfType().getGeometricalData(eProfCommonData.Profile_tf);

            ProfileStrengthCheck Check = new ProfileStrengthCheck(new UnitsManager(m_joint.Units), Report, dhw, dtw);
            Check.Check();
        }

        // Getting main beam profile face thickness
        private double getMainBeamFaceThickness()
        {
            // Gives the thickness of the face of input object 0 that the plate bears on: the web
            // thickness when rotated, otherwise the flange thickness.
            bool bIsMainBeamRotated;
            Utils.isMainBeamRotated(m_joint.InputObjects[0], m_joint.InputObjects[1], out bIsMainBeamRotated, true);
            if (bIsMainBeamRotated)
                return m_joint.InputObjects[0].getProfType().getGeometricalData(eProfCommonData.Profile_tw);
            else
                return m_joint.InputObjects[0].getProfType().getGeometricalData(eProfCommonData.Profile_tf);
        }

        // Setting default values for global
        private void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName)
        {
            // Loads the settings shared by every later step, so it must run at the start of each
            // check or presize run.
            string sWeldElectrode;
            int nNAStandard, nThreadCondition, nDefautUFLType, nMomentType;
            // Configuration values are read first. Each is then read again from the module data,
            // with the configuration value passed as the fallback.
            Utils.getConfigurationData(out sWeldElectrode,
                                       out nNAStandard,
                                       out m_nDefaultUniformLoad,
                                       out nDefautUFLType,
                                       out nMomentType,
                                       out m_nBoltCheckMethod);

            // interface setting values
            nNAStandard = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultNAStandard", nNAStandard);
            m_nDefaultUniformLoad = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultUniformLoad", m_nDefaultUniformLoad);
            nDefautUFLType = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "UFLType", nDefautUFLType);
            sWeldElectrode = (string)Utils.getJointNSAModuleSpecificData(m_joint, this, "WeldElectrode", sWeldElectrode);
            // The thread condition falls back to 0 rather than to a configuration value.
            nThreadCondition = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", 0);
            nMomentType = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "MomentType", nMomentType);
            // Whatever the configuration holds, the bolt check method is set to 0 here.
            m_nBoltCheckMethod = 0;     // method = 0 (Slip Test at Service Load) always selected.

            // Detailed report format
            int nDetailedReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", (int)Utils.getDefaultINT("C0_JointDesignReportFormat"));

            // Thread condition 0 maps to N and any other value to X; standard 0 maps to LRFD and
            // any other to ASD; report format 0 maps to RTF and any other to HTML.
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

            // Desifgn system
            m_DesignSystem = DesignSystem.Metric;
            // Reset to Metric first because getDesignSystem takes it by ref and may leave it
            // unchanged.
            Utils.getDesignSystem(m_joint, ref m_DesignSystem);

            // FEXX
            m_dfFEXX = Utils.getFEXXValue(sWeldElectrode);

            // Uniform load rate only no detailed torsors
            int nCalculType = 1;
            // Detailed torsors on the joint make load-case efforts the default (0); otherwise the
            // default is the uniform load (1). The stored AutomaticValues then decides.
            if (Joint.UseDetailedTorsors)
                nCalculType = 0;
            nCalculType = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "AutomaticValues", nCalculType);

            // The uniform-load efforts are fetched in both modes, but only the uniform branch
            // below turns them into case forces.
            Utils.getBeamUniformLoadEffort((StraightBeam)m_joint.InputObjects[0], (StraightBeam)m_joint.InputObjects[1],
                                           m_NAStandard, out m_dfTRPlastic, out m_dfTRElastic, out m_dfVR, out m_dfMPlastic, out m_dfMElastic);

            // In uniform-load mode there is one unnamed case with zero axial force. Headings are
            // turned off so that its null name is never formatted.
            if (1 == nCalculType)
            {
                // No variable at all (VR, TR, MPlastic)
                bShowLoadCaseName = false;
                m_dfV = new double[1];
                m_dfP = new double[1];
                m_dfM = new double[1];
                m_dfP_proj = new double[1];
                m_dfV_proj = new double[1];
                m_sCaseName = new string[1];
                // DefaultUniformLoad 0 takes the shear from m_dfVR. Otherwise UFLType chooses the
                // plastic (0) or the elastic value.
                if (m_nDefaultUniformLoad == 0)
                {
                    m_dfV[0] = m_dfVR;
                }
                else
                {
                    if (nDefautUFLType == 0)
                        m_dfV[0] = m_dfTRPlastic;
                    else
                        m_dfV[0] = m_dfTRElastic;
                }

                if (nMomentType == 0)
                    m_dfM[0] = m_dfMPlastic;
                else
                    m_dfM[0] = m_dfMElastic;
                // With zero axial force the projected axial force is also the basis for skipping
                // the axial and combined bolt checks.
                m_dfP[0] = 0.0;
            }
            else
            {
                // Force is taken in efforts
                bShowLoadCaseName = true;
                // In load-case mode, Utils.computeTheEfforts fills the moment, axial, shear and
                // name arrays for each case. The projected arrays are then sized to the number of
                // case names.
                Utils.computeTheEfforts(m_joint, (JointLoadingCases)m_joint.GetJointNSAModuleLoadingCases(this), m_joint.UseDetailedTorsors, out m_dfM,
                                        out m_dfP, out m_dfV, out m_sCaseName, 1);
                m_dfP_proj = new double[m_sCaseName.Length];
                m_dfV_proj = new double[m_sCaseName.Length];

                // A single case whose name starts with "SimpleMax" is reported without a load-case
                // heading.
                if (m_sCaseName.Length == 1 && m_sCaseName[0].StartsWith("SimpleMax"))
                    bShowLoadCaseName = false;
            }

            // Every case is projected through Utils.getCombinedForcesForGableWallEP, so P and V
            // need at least as many entries as there are case names.
            for (int i = 0; i < m_sCaseName.Length; i++)
            {
                // Projected shear and axial force
                Utils.getCombinedForcesForGableWallEP(m_joint.InputObjects[1], m_joint.InputObjects[0], m_dfV[i], m_dfP[i], out m_dfV_proj[i], out m_dfP_proj[i]);
            }

            // Material objects are built from the material names of the two input objects.
            m_MainBeamMaterial = new Material(m_joint.InputObjects[0].Material.ToString());
            m_SecBeamMaterial = new Material(m_joint.InputObjects[1].Material.ToString());

            // Setting the rule material
            if (bUsedForChecking)
            {
                // Getting the plate createobj (from interface)
                string sPlateMat = "ASTMA36";
                // When checking, the plate material comes from the first created object whose role
                // is named "Endplate". If none is found, "ASTMA36" is used.
                for (int n = 0; n < m_joint.CreatedObjects.Count; n++)
                {
                    if (m_joint.CreatedObjects[n].RoleObject.Name.ToString() == "Endplate")
                    {
                        sPlateMat = m_joint.CreatedObjects[n].Material.ToString();
                        break;
                    }
                }
                m_PlateMaterial = new Material(sPlateMat);
            }
            else
            {
                // getting config file plate material
                m_PlateMaterial = new Material(Utils.getDefaultSTR("C300_Material"));
            }

            // Default setting values
            m_dfDefaultWeldThickness = (double)Utils.getDefaultDBL("C800_Thickness");
            // Hole tolerance, bolt diameter and plate thickness are set last, so the
            // getBoltPattern and plate calls that follow use these values.
            m_dfHoleTolerance = (double)Utils.getDefaultDBL("C401_HoleTolerance");
            m_dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltDiameter", Utils.getDefaultDBL("C401_Diameter"));
            m_dfPlateThickness = (double)Utils.getJointParameter(m_joint, "PlateThickness", 8.0);
        }

        // Setting settings values of presizing
        private void SetPresizeValues(out RectangularBoltPattern BoltPattern)
        {
            // Sets starting sizes for presizing, then builds the first bolt pattern.
            double dfBoltDiameter = 0.0;

            int nNumberOfBolts = 0;
            double dMappedDepth;
            double dfPlateThickness;

            // Getting the mapped depth (1 for intermediate profile)
            dMappedDepth = Utils.getMappedNominalDepth(m_joint.InputObjects[1], m_DesignSystem);

            // When the table lookup for the mapped depth succeeds, the bolt diameter is set from
            // it. The row count is raised to the table's value only if that is larger: table 4
            // with 2 stored gives 4, while 5 stored stays 5.
            if (DbUtils.getGeneralPresizeValues(dMappedDepth, out dfBoltDiameter,
                                                out nNumberOfBolts, out dfPlateThickness))
            {
                m_joint.SetJointParam(dfBoltDiameter, "BoltDiameter");
                m_dfBoltDiameter = dfBoltDiameter;

                // Setting that parameter only if more bolts than existing exist
                int nInitNumberOfBolts = (int)Utils.getJointParameter(m_joint, "NumberOfBoltsInX", 2);
                if (nNumberOfBolts > nInitNumberOfBolts)
                    m_joint.SetJointParam(nNumberOfBolts, "NumberOfBoltsInX");
            }
            // The four bolt parameters are marked with Utils.useSituationParameter before the
            // diameter is read back for the pattern.
            setSituationPresizeValues();
            // Reading the diameter back from the joint keeps the field in line with the parameter
            // getBoltPattern will use.
            m_dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltDiameter", m_dfBoltDiameter);

            // Getting the bolt pattern
            getBoltPattern(out BoltPattern, false);
        }

        // Indicating to the interface that parameters created are needed
        private void setSituationPresizeValues()
        {
            // Marks the bolt type, grade, assembly and diameter with Utils.useSituationParameter,
            // the four bolt parameters that presizing writes or depends on.
            Utils.useSituationParameter(m_joint, "BoltType");
            Utils.useSituationParameter(m_joint, "BoltGrade");
            Utils.useSituationParameter(m_joint, "BoltAssembly");
            Utils.useSituationParameter(m_joint, "BoltDiameter");
        }

        // Setting input beam data 
        private void setInputBeamData(JointDesignReport Report)
        {
            // GenericString is created here, so this call must come before any load-case heading
            // or capacity line is formatted.
            m_UnitFormattableString = new UnitFormattableString(new UnitsManager(m_joint.Units));
            // Setting the standard
            if (m_NAStandard == NAStandard.LRFD)
            {
                // This chapter becomes Chapter[0], to which setConnectionCappacity later adds the
                // capacity section.
                Report.AddChapter(Prompts.Instance["Standard_LRFD"]);
            }
            else
            {
                Report.AddChapter(Prompts.Instance["Standard_ASD"]);
            }

            // Setting the primiary and secondary data and materials
            string sAstID, sRunName;
            // Input object 0 is reported under the "Rafter" prompt and input object 1 under
            // "Beam", each with its run name, identifier and material.
            sAstID = Utils.GetAstID(m_joint, m_joint.InputObjects[0]);
            sRunName = m_joint.InputObjects[0].getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["Rafter"], sRunName, sAstID, m_MainBeamMaterial.MaterialRunName));

            sAstID = Utils.GetAstID(m_joint, m_joint.InputObjects[1]);
            sRunName = m_joint.InputObjects[1].getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["Beam"], sRunName, sAstID, m_SecBeamMaterial.MaterialRunName));
        }

        // Setting the connection cappacity
        private void setConnectionCappacity(JointDesignReport Report)
        {
            // The section is added to the first chapter, so the capacity lines go to the start of
            // the report.
            Report.Chapter[0].AddSection(Prompts.Instance["ConnectionCapacity_Title"]);

            string sCapacityLine;
            // A line is written only for a maximum above zero that Utils.Equals does not treat as
            // zero. Each line goes into the last section of Chapter[0], the one added just above.
            if ((Report.ConnectionCapacity.MaxP > 0.0) && !Utils.Equals(Report.ConnectionCapacity.MaxP, 0.0))
            {
                sCapacityLine = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxP"], Report.ConnectionCapacity.MaxP, Report.ConnectionCapacity.ChapterNameForMaxP);
                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(sCapacityLine, AstDocReport.ParagraphStatus.PS_Normal);
            }

            // The shear line follows the axial line and uses the chapter name recorded for the
            // maximum shear.
            if ((Report.ConnectionCapacity.MaxV > 0.0) && !Utils.Equals(Report.ConnectionCapacity.MaxV, 0.0))
            {
                sCapacityLine = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxV"], Report.ConnectionCapacity.MaxV, Report.ConnectionCapacity.ChapterNameForMaxV);
                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(sCapacityLine, AstDocReport.ParagraphStatus.PS_Normal);
            }
        }
        #endregion
    }
}
