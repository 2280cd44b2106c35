using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using AstSTEELAUTOMATIONLib;
using AstDocReport;
using ValsaVel;

namespace CyvaBex
{
    /// <summary>
    /// The attributes expose the class to COM under a fixed GUID; COM clients resolve the class
    /// through that GUID, so changing it makes it a different COM class.
    /// </summary>
    [ComVisible(true)]
    [Guid("687D923B-6E1E-444d-92A4-40FF00A39FC5")]
    public class DoubleSideEndPlateDesign : INodeStressAppModule,
        INodeStressAppAutoConnection
    {
        #region // private data
        /// <summary>
        /// Joint under design. Input object 0 is used as the main beam and objects 1 and 2 as the
        /// secondary beams of side 1 and side 2; the side number nSide passed to the helpers is
        /// used directly as the input-object index, so it must be 1 or 2. CheckJoint and
        /// PresizeJoint return eJY_None without reports unless exactly three input objects exist.
        /// </summary>
        StressModuleJoint m_joint;
        UnitFormattableString m_UnitFormattableString;
        /// <summary>
        /// Dialog pages created on demand by GetUserSettingsPages, GetUserPages and
        /// GetUserTorsorsPage. Only their window handles are handed to the host pages, so each
        /// object must stay referenced here until FreeUserPages or FreeUserTorsorsPage disposes it
        /// and resets the field to null.
        /// </summary>
        NAStandardDlg m_pSettingsPage;
        TorsorsDlg m_pTorsorsPage;
        SimpleTorsorsDlg m_SimpleTorsorsPage;
        /// <summary>
        /// Standard (LRFD or ASD), unit system, thread condition and detailed report format. The
        /// constructor seeds them, and setDefaultValues replaces them from configuration data and
        /// per-joint module data at the start of every pass; GetLastReportFilename also updates the
        /// report format as a side effect.
        /// </summary>
        NAStandard m_NAStandard;
        DesignSystem m_DesignSystem;
        eBoltThreadCondition m_BoltThreadCondition;
        eDetailedReportFormat m_DetailedReportFormat;
        /// <summary>
        /// Read from configuration in setDefaultValues and then set to 0 there, so after any pass
        /// it holds 0.
        /// </summary>
        int m_nBoltCheckMethod;
        int m_nRecalculateSimpleMaxTorsor;
        /// <summary>
        /// Results of Utils.getBeamUniformLoadEffort. setDefaultValues fills them for side 1 and
        /// again for side 2, reading them immediately after each call to seed the automatic shear
        /// of that side, so once it returns they describe side 2.
        /// </summary>
        double m_dfMPlastic;
        double m_dfMElastic;
        double m_dfTRPlastic;
        double m_dfTRElastic;
        double m_dfVR;
        /// <summary>
        /// Per-load-case data indexed by the torsor index used in CheckJoint and PresizeJoint:
        /// names, shear V and axial P for side 1 and side 2. The constructor gives each a single
        /// element; setDefaultValues reallocates them to the number of load cases of each side.
        /// Loops run only to Math.Min of the two name arrays, so surplus cases on the longer side
        /// are never checked.
        /// </summary>
        string[] m_sCaseName1;
        string[] m_sCaseName2;
        double[] m_dfV1;
        double[] m_dfP1;
        double[] m_dfV2;
        double[] m_dfP2;
        /// <summary>
        /// Side forces after Utils.getCombinedForcesDataAtMain has projected them; the plate,
        /// coped-web and axial checks read these, while the weld checks read the raw m_dfP and
        /// m_dfV values. The combined arrays feed the shared bolt check and are sized to the common
        /// case count.
        /// </summary>
        double[] m_dfV1_proj;
        double[] m_dfP1_proj;
        double[] m_dfV2_proj;
        double[] m_dfP2_proj;
        double[] m_dfV_combined;
        double[] m_dfP_combined;
        /// <summary>
        /// Weld electrode strength from Utils.getFEXXValue for the configured electrode; it enters
        /// both the weld strength checks and the minimum weld size formula used when presizing.
        /// </summary>
        double m_dfFEXX;
        /// <summary>
        /// Materials built from material name strings: the three beams from their input objects,
        /// the plates from the created end-plate objects when checking or from the default plate
        /// material when presizing. Their Fu values are passed per ply to the bolt and weld checks.
        /// </summary>
        Material m_MainBeamMaterial;
        Material m_SecBeamMaterial1;
        Material m_SecBeamMaterial2;
        Material m_PlateMaterial1;
        Material m_PlateMaterial2;
        /// <summary>
        /// Plate size per side plus hole tolerance and bolt diameter. Heights and widths come from
        /// computePlateHeight4Presize and computePlateWidth4Presize, thicknesses from the
        /// PlateThick1 and PlateThick2 parameters and the diameter from BoltsDiameter. Presize
        /// methods step the thickness and diameter fields directly and write accepted values back
        /// to the joint.
        /// </summary>
        double m_dfPlateHeight1;
        double m_dfPlateWidth1;
        double m_dfPlateHeight2;
        double m_dfPlateWidth2;
        double m_dfHoleTolerance;
        double m_dfPlateThickness1;
        double m_dfPlateThickness2;
        double m_dfBoltDiameter;
        /// <summary>
        /// Set by presizePlate4Beam_BeamSituation when an accepted plate thickness differs from the
        /// starting one; PresizeJoint clears it at the start of every pass and repeats the whole
        /// pass while it comes back set.
        /// </summary>
        bool m_bRedoAllChecking;
        /// <summary>
        /// Weld lengths per side from getWeldLengths4Presize. For I, U, T and C profiles the web
        /// length is doubled before it is stored; for other profiles it is the full outer perimeter
        /// and the flange length is 0.
        /// </summary>
        double m_dfWeldLengthOnFlange1;
        double m_dfWeldLengthOnWeb1;
        double m_dfWeldLengthOnFlange2;
        double m_dfWeldLengthOnWeb2;
        /// <summary>
        /// Cope geometry per side, filled by computeCopeData from the modelled body or by
        /// computeCopeData4Presize from joint parameters. checkCopedBeamWebStrength zeroes a side's
        /// top or bottom pair when the cope parameter is above 1, and getWeldLengths4Presize
        /// reduces the weld lengths by these depths.
        /// </summary>
        double m_dfTopCopeDepth1;
        double m_dfTopCopeLength1;
        double m_dfBottomCopeDepth1;
        double m_dfBottomCopeLength1;
        double m_dfTopCopeDepth2;
        double m_dfTopCopeLength2;
        double m_dfBottomCopeDepth2;
        double m_dfBottomCopeLength2;
        /// <summary>
        /// dSecBeamMinHeight holds the web height left between the copes: SetPresizeValues stores
        /// depth minus both cope depths, for example 300 − 40 − 30 = 230, while computeCopeData
        /// stores the distance between the outermost intersection points. The clearances are copied
        /// from PlateClearance1 and PlateClearance2 by computeCopeData.
        /// </summary>
        double m_dfPlateClearance1;
        double dSecBeamMinHeight1;
        double m_dfPlateClearance2;
        double dSecBeamMinHeight2;
        /// <summary>
        /// Chooses the automatic shear for a side: 0 takes the VR result, any other value takes the
        /// plastic or elastic TR result according to the UFLType setting.
        /// </summary>
        int m_nDefaultUniformLoad;
        #endregion

        /// <summary>
        /// Seeds defaults before the first pass: every load array has one zero element, so index 0
        /// is valid until setDefaultValues resizes them, and plate size and bolt diameter start at
        /// fixed values that the first pass replaces from joint parameters.
        /// </summary>
        public DoubleSideEndPlateDesign()
        {
            m_DesignSystem = DesignSystem.Metric;
            m_NAStandard = NAStandard.LRFD;
            m_DetailedReportFormat = eDetailedReportFormat.RTF;
            m_nRecalculateSimpleMaxTorsor = 0;
            m_dfMPlastic = 0.0;
            m_dfMElastic = 0.0;
            m_dfTRPlastic = 50.0;
            m_dfTRElastic = 50.0;
            m_nBoltCheckMethod = 0;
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
            m_nDefaultUniformLoad = 0;
            m_BoltThreadCondition = eBoltThreadCondition.N;
            m_dfPlateThickness1 = 0.0;
            m_dfPlateThickness2 = 0.0;
            m_dfHoleTolerance = 0.0;
            m_dfBoltDiameter = 16.0;
            m_dfPlateWidth1 = 200.0;
            m_dfPlateWidth2 = 200.0;
            m_dfPlateHeight1 = 300.0;
            m_dfPlateHeight2 = 300.0;
            m_bRedoAllChecking = false;
            m_dfWeldLengthOnFlange1 = 0.0;
            m_dfWeldLengthOnWeb1 = 0.0;
            m_dfWeldLengthOnFlange2 = 0.0;
            m_dfWeldLengthOnWeb2 = 0.0;
            m_dfTopCopeDepth1 = 0.0;
            m_dfTopCopeLength1 = 0.0;
            m_dfBottomCopeDepth1 = 0.0;
            m_dfBottomCopeLength1 = 0.0;
            m_dfTopCopeDepth2 = 0.0;
            m_dfTopCopeLength2 = 0.0;
            m_dfBottomCopeDepth2 = 0.0;
            m_dfBottomCopeLength2 = 0.0;
        }

        ~DoubleSideEndPlateDesign()
        {
        }

        /// <summary>
        /// The joint every method works on; it is stored as given, with no validation.
        /// </summary>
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
            get
            {
                return "NA Design";
            }
        }

        /// <summary>
        /// Always reads "Standard"; assigned values are discarded.
        /// </summary>
        public string Standard
        {
            get
            {
                return "Standard";
            }
            set
            {
            }
        }

        /// <summary>
        /// The engine is always reported available. Import and export are not offered: ImportJoint
        /// and ExportJoint return eJY_None and GetProcessingModes reports both as unavailable.
        /// </summary>
        public bool DesignEngineAvailable()
        {
            return true;
        }

        public eJointStatus ExportJoint()
        {
            return eJointStatus.eJY_None;
        }

        /// <summary>
        /// Disposes the settings and torsors dialogs made by GetUserSettingsPages and GetUserPages
        /// and nulls the fields, so a second call, or a call before any page was created, does
        /// nothing.
        /// </summary>
        public void FreeUserPages() {
            if (m_pSettingsPage != null) {
                m_pSettingsPage.Dispose();
                m_pSettingsPage = null;
            }
            if (m_pTorsorsPage != null) {
                m_pTorsorsPage.Dispose();
                m_pTorsorsPage = null;
            }
        }

        /// <summary>
        /// Same release for the simple torsors dialog made by GetUserTorsorsPage.
        /// </summary>
        public void FreeUserTorsorsPage() {
            if (m_SimpleTorsorsPage != null) {
                m_SimpleTorsorsPage.Dispose();
                m_SimpleTorsorsPage = null;
            }
        }

        /// <summary>
        /// Always supplies the fixed feature name and reports success.
        /// </summary>
        public bool GetFeatureName(ref string FeatureName) {
            FeatureName = "JOINT_DESIGN_NA";
            return true;
        }

        public void InvalidFeature(int reserved) {
        }

        public string GetExportName() {
            return "";
        }

        public string GetImportName() {
            return "";
        }

        /// <summary>
        /// Builds the report path from the joint's module output file name. The quick report is
        /// always the .txt file; otherwise the ReportFormat module setting, defaulting to the
        /// configured C0_JointDesignReportFormat value, selects .rtf for 0 and .html for anything
        /// else, and the choice is also stored in m_DetailedReportFormat.
        /// </summary>
        public string GetLastReportFilename(bool bQuickReportFilename) {
            if (bQuickReportFilename) {
                return m_joint.GetModuleOutputFileName(this) + ".txt";
            } else {
                int nReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
                if (0 == nReportFormat) {
                    m_DetailedReportFormat = eDetailedReportFormat.RTF;
                    return m_joint.GetModuleOutputFileName(this) + ".rtf";
                } else {
                    m_DetailedReportFormat = eDetailedReportFormat.HTML;
                    return m_joint.GetModuleOutputFileName(this) + ".html";
                }
            }
        }

        /// <summary>
        /// Check and presize are always offered, import and export never. Load cases are offered
        /// only when the AutomaticValues module data is 0, the same value that makes
        /// setDefaultValues read side 1's loads from load cases instead of the uniform-load
        /// calculation.
        /// </summary>
        public void GetProcessingModes(out bool bCheckAvailable,
            out bool bPresizeAvailable, out bool bImportAvailable, out bool bExportAvailable, out bool bUseLoadCasesAvailable) {
            bCheckAvailable = true;
            bPresizeAvailable = true;
            bImportAvailable = false;
            bExportAvailable = false;
            bUseLoadCasesAvailable = (0 == (int)((IStressModuleJoint)Joint).GetJointNSAModuleSpecificData(this, "AutomaticValues"));
        }

        /// <summary>
        /// Creates the torsors dialog, binds it to this module and hands its native window handle,
        /// cast to int, to a new rule page. The dialog is held in m_pTorsorsPage until
        /// FreeUserPages disposes it.
        /// </summary>
        public void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData) {
            m_pTorsorsPage = new TorsorsDlg(false);
            m_pTorsorsPage.setJoint(this);
            RulePage page = m_joint.CreateRulePage();
            page.title = 88136;
            page.hWnd = (int)m_pTorsorsPage.Handle;
            pagesRet.Add(page);
        }

        /// <summary>
        /// Same pattern for the standard-settings dialog, which also sets the property sheet
        /// prompt; the dialog lives in m_pSettingsPage until FreeUserPages.
        /// </summary>
        public void GetUserSettingsPages(RulePageArray pagesSettingsRet, PropertySheetData pPropSheetData) {
            pPropSheetData.SheetPrompt = 88140;
            m_pSettingsPage = new NAStandardDlg(false);
            m_pSettingsPage.setJoint(this);
            RulePage page = m_joint.CreateRulePage();
            page.title = 88140;
            page.hWnd = (int)m_pSettingsPage.Handle;
            pagesSettingsRet.Add(page);
        }

        /// <summary>
        /// Fills the caller's page with the simple torsors dialog's window handle; released by
        /// FreeUserTorsorsPage.
        /// </summary>
        public void GetUserTorsorsPage(RulePage pageRet) {
            m_SimpleTorsorsPage = new SimpleTorsorsDlg(false);
            m_SimpleTorsorsPage.setJoint(this);
            pageRet.hWnd = (int)m_SimpleTorsorsPage.Handle;
        }

        public eJointStatus ImportJoint()
        {
            return eJointStatus.eJY_None;
        }

        /// <summary>
        /// Checks the current design for every load case and writes the reports. The result starts
        /// at eJY_Valid and any failing sub-check demotes it to eJY_Invalid; later passing checks
        /// never restore it, and every check still runs so the reports contain all output.
        /// </summary>
        public eJointStatus CheckJoint() {
            eJointStatus uRetVal = eJointStatus.eJY_None;
            // Without exactly one main and two secondary beams nothing is checked and no report is
            // written.
            if (m_joint.InputObjects.Count != 3) {
                return uRetVal;
            }
            uRetVal = eJointStatus.eJY_Valid;
            JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));
            Report.Name = Prompts.Instance["DoubleSideEndPlate_ReportTitle"];
            RectangularBoltPattern BoltPattern1, BoltPattern2;
            bool bShowBeamSideNames;
            // Must run before anything below: it loads forces, materials, plate sizes and
            // thicknesses, and sets the out flag that decides whether load-case and beam-side
            // names appear in the report.
            setDefaultValues(true, out bShowBeamSideNames);
            // Also creates the formatter behind GenericString, which the load-case chapter titles
            // below rely on.
            setInputBeamData(Report);
            // Side 2's pattern includes the plate-2 offsets from
            // computePlate2OffsetAccordingToPlate1; side 1's does not.
            getBoltPattern(out BoltPattern1, false, 1);
            getBoltPattern(out BoltPattern2, false, 2);
            // With named load cases the profile checks run once for both sides, labelled by side;
            // otherwise they are repeated inside each side chapter of every case.
            if(bShowBeamSideNames) {
                Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
                checkSecondaryBeamProfile(Report, 1, true);
                checkSecondaryBeamProfile(Report, 2, true);
            }
            for (int i = 0; i < Math.Min(m_sCaseName1.Length, m_sCaseName2.Length); i++) {
                string sCaseName = "";
                if(bShowBeamSideNames) {
                    sCaseName = m_sCaseName1[i];
                    // Joins differing case names, e.g. "LC1" and "LC2" give "LC1-LC2"; identical
                    // names appear once.
                    if (sCaseName != m_sCaseName2[i]) {
                        sCaseName = sCaseName + "-" + m_sCaseName2[i];
                    }
                    Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], sCaseName));
                }
                // One bolt check per case covers the bolt group shared by both plates, using side
                // 1's pattern and the combined forces.
                if(checkBolts4Beam_BeamSituation(Report, BoltPattern1, i) == eJointStatus.eJY_Invalid) {
                    uRetVal = eJointStatus.eJY_Invalid;
                }
                // Side 1 is reported under the RIGHT title and side 2 under the LEFT title.
                for(int j=1; j<3; j++) {
                    if(2 == j) {
                        Report.AddChapter(Prompts.Instance["LEFT_SideCheck_Title"]);
                    } else {
                        Report.AddChapter(Prompts.Instance["RIGHT_SideCheck_Title"]);
                    }
                    if(!bShowBeamSideNames) {
                        Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
                        checkSecondaryBeamProfile(Report, j, false);
                    }
                    // Cope sizes come from the modelled geometry when possible; any exception
                    // there falls back to the parameter-based estimate used for presizing.
                    try {
                        computeCopeData(j);
                    } catch(Exception) {
                        computeCopeData4Presize(j);
                    }
                    // Must follow the cope computation because the weld lengths are reduced by the
                    // cope depths just stored.
                    getWeldLengths4Presize(j);
                    // Each side's plate is checked against its own pattern, so plate 2 sees its
                    // offset bolt positions.
                    if(j == 1) {
                        if(checkPlate4Beam_BeamSituation(Report, BoltPattern1, j, i) == eJointStatus.eJY_Invalid) {
                            uRetVal = eJointStatus.eJY_Invalid;
                        }
                    } else {
                        if(checkPlate4Beam_BeamSituation(Report, BoltPattern2, j, i) == eJointStatus.eJY_Invalid) {
                            uRetVal = eJointStatus.eJY_Invalid;
                        }
                    }
                    // Runs after the weld lengths were taken, so a cope it clears here does not
                    // change this pass's weld lengths.
                    if(checkCopedBeamWebStrength(Report, j, i) == eJointStatus.eJY_Invalid) {
                        uRetVal = eJointStatus.eJY_Invalid;
                    }
                    if(checkWeld4Beam_BeamSituation(Report, j, i) == eJointStatus.eJY_Invalid) {
                        uRetVal = eJointStatus.eJY_Invalid;
                    }
                    // The axial and prying check runs only for a clearly positive projected axial
                    // force; zero, near-zero or negative values skip it.
                    if(j == 1) {
                        if(m_dfP1_proj[i] > 0.0 && !Utils.Equals(m_dfP1_proj[i], 0.0)) {
                            if(checkAxialLoad(Report, BoltPattern1, true, j, i) == eJointStatus.eJY_Invalid) {
                                uRetVal = eJointStatus.eJY_Invalid;
                            }
                        }
                    } else {
                        if(m_dfP2_proj[i] > 0.0 && !Utils.Equals(m_dfP2_proj[i], 0.0)) {
                            if(checkAxialLoad(Report, BoltPattern2, true, j, i) == eJointStatus.eJY_Invalid) {
                                uRetVal = eJointStatus.eJY_Invalid;
                            }
                        }
                    }
                }
            }
            // Capacity data must be in place before the reports are generated, and
            // setConnectionCappacity adds its section to the first chapter.
            Utils.SetParametersConnectionCapacity(m_joint, this, Report);
            setConnectionCappacity(Report);
            // The short text report is always written; the detailed one goes to .rtf or .html
            // according to m_DetailedReportFormat as set by setDefaultValues.
            Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");
            if (eDetailedReportFormat.RTF == m_DetailedReportFormat) {
                Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
            } else {
                Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");
            }
            return uRetVal;
        }

        /// <summary>
        /// Sizes the connection, writing the chosen gauge values, bolt diameter, plate thicknesses
        /// and weld sizes back as joint parameters, and reports with the same layout as CheckJoint.
        /// The returned status is that of the last pass only.
        /// </summary>
        public eJointStatus PresizeJoint() {
            eJointStatus uRetVal = eJointStatus.eJY_None;
            if (m_joint.InputObjects.Count != 3) {
                return uRetVal;
            }
            bool bColumnBeamSitation = false;
            DSCGEOMCOMLib.Vector3d ZAxis0 = new DSCGEOMCOMLib.Vector3dClass();
            ZAxis0.Create(0.0, 0.0, 1.0);
            // The main beam counts as a column when its X axis is parallel to global Z within a
            // tolerance of 0.1.
            bColumnBeamSitation = ZAxis0.IsParallelTo((DSCGEOMCOMLib.Vector3d)((IBeam)m_joint.InputObjects[0]).PhysicalCSMid.XAxis, 0.1);
            int nGaugeType = Utils.GetGaugeType4EndPlateJoints(bColumnBeamSitation);
            bool bVerifySuccess = true;
            // Gauge types are tried from the returned value upward: starting at 0 the loop tries 0
            // and then 1 if verification fails; starting at 1 or above it tries that type only.
            // The last type tried stays written to the joint even when its verification failed.
            do {
                setGaugeValues(nGaugeType, bColumnBeamSitation);
                bVerifySuccess = verifySituation4Presize(bColumnBeamSitation);
                nGaugeType++;
            } while (!bVerifySuccess && nGaugeType <= 1);
            // Every pass rebuilds the report from scratch and re-reads parameters, so values
            // written by the previous pass become the starting values. The loop ends once no side
            // accepts a plate thickness different from the one it started with.
            m_bRedoAllChecking = true;
            while(m_bRedoAllChecking) {
                m_bRedoAllChecking = false;
                JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));
                Report.Name = Prompts.Instance["DoubleSideEndPlate_ReportTitle"];
                bool bShowLoadCaseName;
                // The false argument makes setDefaultValues take default plate materials instead
                // of reading them from created plates.
                setDefaultValues(false, out bShowLoadCaseName);
                setInputBeamData(Report);
                RectangularBoltPattern BoltPattern, BoltPattern1, BoltPattern2;
                // Builds both patterns and, as a side effect, applies table presize values, the
                // cope estimate and the plate sizes for each side; the side-2 call runs last, so
                // its table values remain in the shared parameters.
                SetPresizeValues(out BoltPattern1, 1);
                SetPresizeValues(out BoltPattern2, 2);
                if (bShowLoadCaseName) {
                    Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
                    checkSecondaryBeamProfile(Report, 1, true);
                    checkSecondaryBeamProfile(Report, 2, true);
                }
                for (int i = 0; i < Math.Min(m_sCaseName1.Length, m_sCaseName2.Length); i++) {
                    string sCaseName = "";
                    if(bShowLoadCaseName) {
                        sCaseName = m_sCaseName1[i];
                        if (sCaseName != m_sCaseName2[i]) {
                            sCaseName = sCaseName + "-" + m_sCaseName2[i];
                        }
                        Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], sCaseName));
                    }
                    // The first case's bolt result replaces the initial eJY_None; later cases can
                    // only demote the status to invalid. presizeBolts4Beam_BeamSituation may raise
                    // the bolt diameter and returns its final pattern through BoltPattern1.
                    if(i == 0) {
                        uRetVal = presizeBolts4Beam_BeamSituation(Report, ref BoltPattern1, i);
                    } else {
                        if(presizeBolts4Beam_BeamSituation(Report, ref BoltPattern1, i) == eJointStatus.eJY_Invalid) {
                            uRetVal = eJointStatus.eJY_Invalid;
                        }
                    }
                    for(int j=1; j<3; j++) {
                        if(2 == j) {
                            Report.AddChapter(Prompts.Instance["LEFT_SideCheck_Title"]);
                        } else {
                            Report.AddChapter(Prompts.Instance["RIGHT_SideCheck_Title"]);
                        }
                        // The side's pattern is rebuilt by SetPresizeValues, which reapplies the
                        // table presize values when a table entry exists, recomputes that side's
                        // cope estimate and plate sizes, and builds the pattern from the
                        // BoltsDiameter parameter as it then stands.
                        if(j == 1) {
                            SetPresizeValues(out BoltPattern, 1);
                        } else {
                            SetPresizeValues(out BoltPattern, 2);
                        }
                        if(!bShowLoadCaseName) {
                            Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
                            checkSecondaryBeamProfile(Report, j, false);
                        }
                        if(j == 1) {
                            if(presizePlate4Beam_BeamSituation(Report, BoltPattern, j, i) == eJointStatus.eJY_Invalid) {
                                uRetVal = eJointStatus.eJY_Invalid;
                            }
                        } else {
                            if(presizePlate4Beam_BeamSituation(Report, BoltPattern, j, i) == eJointStatus.eJY_Invalid) {
                                uRetVal = eJointStatus.eJY_Invalid;
                            }
                        }
                        // Runs after SetPresizeValues so it sees that side's parameter-based cope
                        // estimate; it may zero cope fields, and presizeWeld4Beam_BeamSituation
                        // then computes weld lengths from the resulting values.
                        if(checkCopedBeamWebStrength(Report, j, i) == eJointStatus.eJY_Invalid) {
                            uRetVal = eJointStatus.eJY_Invalid;
                        }
                        if(presizeWeld4Beam_BeamSituation(Report, j, i) == eJointStatus.eJY_Invalid) {
                            uRetVal = eJointStatus.eJY_Invalid;
                        }
                    }
                }
                Utils.SetParametersConnectionCapacity(m_joint, this, Report);
                setConnectionCappacity(Report);
                Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");
                if(eDetailedReportFormat.RTF == m_DetailedReportFormat) {
                    Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
                } else {
                    Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");
                }
            }
            return uRetVal;
        }

        /// <summary>
        /// Opens the parameter dialog modally, passing the read-only flag on; the call returns only
        /// after the dialog closes.
        /// </summary>
        public void ShowAutoConnectionSituationPages(bool bReadOnly) {
            DoubleSideEndPlateParametersDlg dlg = new DoubleSideEndPlateParametersDlg();
            dlg.setJoint(this, bReadOnly);
            dlg.ShowDialog();
        }

        #region INodeStressAppAutoConnection Members
        /// <summary>
        /// Stored and returned unchanged.
        /// </summary>
        public int RecalculateSimpleMaxTorsor {
            get {
                return m_nRecalculateSimpleMaxTorsor;
            }
            set {
                m_nRecalculateSimpleMaxTorsor = value;
            }
        }
        #endregion

        #region friends
        /// <summary>
        /// Null until setInputBeamData creates the formatter, so every GenericString.Format call
        /// must come after that method in a pass.
        /// </summary>
        UnitFormattableString GenericString {
            get{
                return m_UnitFormattableString;
            }
        }

        /// <summary>
        /// Checks the bolt group shared by the two plates and the main beam face for one load case,
        /// using the combined forces. The conditions check decides the status first; when it fails
        /// the strength checks still run for report output but cannot restore a valid result.
        /// </summary>
        eJointStatus checkBolts4Beam_BeamSituation(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex) {
            eJointStatus uRetVal;
            // Three plies in bolt order: plate 1, the main beam face and plate 2, with matching Fu
            // values. The main beam face thickness is taken as seen from side 1.
            double[] dPlThk = new double[3];
            double[] dPlFu = new double[3];
            dPlThk[0] = m_dfPlateThickness1;
            dPlThk[1] = getMainBeamFaceThickness(1);
            dPlThk[2] = m_dfPlateThickness2;
            dPlFu[0] = m_PlateMaterial1.Fu;
            dPlFu[1] = m_MainBeamMaterial.Fu;
            dPlFu[2] = m_PlateMaterial2.Fu;
            Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
            BoltStrengthCheck BoltCheck = new BoltStrengthCheck(NAJoints.DoubleSideEndPlate, new UnitsManager(m_joint.Units),
                Report, m_NAStandard, m_DesignSystem, BoltPattern, dPlFu, dPlThk,
                false, 0.0);
            // Tells the bolt check that two identical connected objects share the bolts, one per
            // secondary beam.
            BoltCheck.NumberOfIdenticalConnObjs = 2;
            double dTopOff, dBottomOff, dLeftOff, dRightOff;
            // Only the top offset is used here: it shifts plate 2's ply, while plate 1 and the
            // beam face start at 0.
            computePlate2OffsetAccordingToPlate1(out dTopOff, out dBottomOff, out dLeftOff, out dRightOff);
            BoltCheck.BoltVerticalTopOffset[0] = 0.0;
            BoltCheck.BoltVerticalTopOffset[1] = 0.0;
            BoltCheck.BoltVerticalTopOffset[2] = dTopOff;
            BoltCheck.ThreadCondition = m_BoltThreadCondition;
            string sBoltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            BoltCheck.BoltStandard = sBoltStandard;
            // The narrower of the two secondary beam widths is used, e.g. widths of 180 and 150
            // give 150.
            BoltCheck.SecBeamWidth = Math.Min(
                ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfGeomW),
                ((IBeam)m_joint.InputObjects[2]).getProfType().getGeometricalData(eProfCommonData.eProfGeomW));
            // Zero, near-zero or negative combined axial force means shear alone.
            if (m_dfP_combined[nTorsorsIndex] < 0 || Utils.Equals(m_dfP_combined[nTorsorsIndex], 0.0)) {
                BoltCheck.OnlyShearForceExists = true;
            }
            // Conditions are verified before the main-beam offset is applied to ply 1.
            BoltCheck.VerfiyConditions = false;
            uRetVal = (0 == (int)BoltCheck.VerifyConditions()) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;
            // The offset of the first bolt row from the main beam applies to the strength checks
            // that follow.
            BoltCheck.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToMainBeam();
            // Shear is the only non-zero load passed to Check.
            if (eJointStatus.eJY_Valid == uRetVal) {
                uRetVal = (0 == (int)BoltCheck.Check(m_dfV_combined[nTorsorsIndex], 0, 0, 0)) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;
            } else {
                BoltCheck.Check(m_dfV_combined[nTorsorsIndex], 0, 0, 0);//  all output
            }
            // Combined tension and shear is verified only for a clearly positive combined axial
            // force.
            if (m_dfP_combined[nTorsorsIndex] > 0 && !Utils.Equals(m_dfP_combined[nTorsorsIndex], 0.0)) {
                if (eJointStatus.eJY_Valid == uRetVal) {
                    uRetVal = (0 == (int)BoltCheck.BoltStrengthVerificationAtCombinedForces(
                        m_dfP_combined[nTorsorsIndex], m_dfV_combined[nTorsorsIndex])) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;
                } else {
                    BoltCheck.BoltStrengthVerificationAtCombinedForces(
                        m_dfP_combined[nTorsorsIndex], m_dfV_combined[nTorsorsIndex]);//  all output
                }
            }
            return uRetVal;
        }

        /// <summary>
        /// Checks one side's end plate under that side's projected shear, against that side's
        /// thickness, size and material and the main beam face thickness seen from that side.
        /// </summary>
        eJointStatus checkPlate4Beam_BeamSituation(JointDesignReport Report,
            RectangularBoltPattern BoltPattern, int nSide, int nTorsorsIndex) {
            eJointStatus uRetVal = eJointStatus.eJY_None;
            double dMainBeamFaceThickness = getMainBeamFaceThickness(nSide);
            double dPlThk;
            double dPlHeight;
            double dPlWidth;
            Material PlMaterial;
            if (nSide == 1) {
                dPlThk = m_dfPlateThickness1;
                dPlHeight = m_dfPlateHeight1;
                dPlWidth = m_dfPlateWidth1;
                PlMaterial = m_PlateMaterial1;
            } else {
                dPlThk = m_dfPlateThickness2;
                dPlHeight = m_dfPlateHeight2;
                dPlWidth = m_dfPlateWidth2;
                PlMaterial = m_PlateMaterial2;
            }
            // Secondary beam depth for the side; nSide doubles as the input-object index.
            IProfType BeamType = ((IBeam)m_joint.InputObjects[nSide]).getProfType();
            double dBeamDepth = BeamType.getGeometricalData(eProfCommonData.eProfGeomd);
            Report.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
            EndPlateStrengthCheck PlateCheck = new EndPlateStrengthCheck(new UnitsManager(m_joint.Units),
                Report, m_NAStandard, BoltPattern, m_DesignSystem,
                dPlThk, dMainBeamFaceThickness, dPlHeight, dPlWidth, PlMaterial, dBeamDepth);
            if (nSide == 1) {
                uRetVal = (0 == (int)PlateCheck.Check(m_dfV1_proj[nTorsorsIndex])) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;
            } else {
                uRetVal = (0 == (int)PlateCheck.Check(m_dfV2_proj[nTorsorsIndex])) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;
            }
            return uRetVal;
        }

        /// <summary>
        /// Checks the secondary beam web weakened by copes, under that side's projected shear.
        /// Returns eJY_Valid without adding anything to the report when neither the top nor the
        /// bottom cope is effective.
        /// </summary>
        eJointStatus checkCopedBeamWebStrength(JointDesignReport Report, int nSide, int nTorsorsIndex) {
            eJointStatus uRetVal = eJointStatus.eJY_None;
            string secMat;
            double dPlateClearance;
            int nBottomCope, nTopCope;
            if (nSide == 1) {
                // Clearance passed to the check is the plate clearance parameter plus the plate
                // thickness, e.g. 2 + 12 = 14.
                dPlateClearance = (double)Utils.getJointParameter(m_joint, "PlateClearance1", 0.0);
                dPlateClearance += m_dfPlateThickness1;
                nBottomCope = (int)Utils.getJointParameter(m_joint, "BottomCope1", 0);
                nTopCope = (int)Utils.getJointParameter(m_joint, "TopCope1", 0);
                secMat = m_SecBeamMaterial1.MaterialName;
            } else {
                dPlateClearance = (double)Utils.getJointParameter(m_joint, "PlateClearance2", 0.0);
                dPlateClearance += m_dfPlateThickness2;
                nBottomCope = (int)Utils.getJointParameter(m_joint, "BottomCope2", 0);
                nTopCope = (int)Utils.getJointParameter(m_joint, "TopCope2", 0);
                secMat = m_SecBeamMaterial2.MaterialName;
            }
            double dSecBeamDepth = ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.eProfGeomd);
            double dSecBeamWebThickness = ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.eProfGeomtw);
            // A cope parameter above 1 clears that cope in the shared fields, so steps that run
            // later on this side, such as the weld length calculation in PresizeJoint, also see no
            // cope.
            if (nBottomCope > 1) {
                if(nSide == 1) {
                    m_dfBottomCopeDepth1 = 0.0;
                    m_dfBottomCopeLength1 = 0.0;
                } else {
                    m_dfBottomCopeDepth2 = 0.0;
                    m_dfBottomCopeLength2 = 0.0;
                }
            }
            if (nTopCope > 1) {
                if(nSide == 1) {
                    m_dfTopCopeDepth1 = 0.0;
                    m_dfTopCopeLength1 = 0.0;
                } else {
                    m_dfTopCopeDepth2 = 0.0;
                    m_dfTopCopeLength2 = 0.0;
                }
            }
            // A cope counts as absent when its parameter is above 1 or its depth or length is
            // zero, near zero or negative; the check is skipped only when both top and bottom are
            // absent. For example a top depth of 30 and length of 100 with no bottom cope still
            // runs the check.
            if (nSide == 1) {
                if ((nTopCope > 1 || m_dfTopCopeDepth1 < 0 || Utils.Equals(m_dfTopCopeDepth1, 0.0) || m_dfTopCopeLength1 < 0 || Utils.Equals(m_dfTopCopeLength1, 0.0))
                    &&
                    (nBottomCope > 1 || m_dfBottomCopeDepth1 < 0 || Utils.Equals(m_dfBottomCopeDepth1, 0.0) || m_dfBottomCopeLength1 < 0 || Utils.Equals(m_dfBottomCopeLength1, 0.0))) {
                    return eJointStatus.eJY_Valid;
                }
            }
            if (nSide == 2) {
                if ((nTopCope > 1 || m_dfTopCopeDepth2 < 0 || Utils.Equals(m_dfTopCopeDepth2, 0.0) || m_dfTopCopeLength2 < 0 || Utils.Equals(m_dfTopCopeLength2, 0.0))
                    &&
                    (nBottomCope > 1 || m_dfBottomCopeDepth2 < 0 || Utils.Equals(m_dfBottomCopeDepth2, 0.0) || m_dfBottomCopeLength2 < 0 || Utils.Equals(m_dfBottomCopeLength2, 0.0))) {
                    return eJointStatus.eJY_Valid;
                }
            }
            // Each side builds its own check from its cope fields and its own beam.
            Report.AddChapter(Prompts.Instance["JCheck_CopedBeamWebStrengthChecking"]);
            CopedBeamWebStrengthCheck CopedBeamWebStrengthCheckSlot;
            if (nSide == 1) {
                CopedBeamWebStrengthCheckSlot = new CopedBeamWebStrengthCheck(new UnitsManager(m_joint.Units),
                    Report, m_NAStandard, secMat, dPlateClearance, m_dfTopCopeLength1, m_dfBottomCopeLength1, m_dfTopCopeDepth1, m_dfBottomCopeDepth1,
                    dSecBeamDepth, dSecBeamWebThickness);
                // Net section modulus from Utils.getSectionModulus for the side's beam reduced by
                // both cope depths.
                CopedBeamWebStrengthCheckSlot.Snet = Utils.getSectionModulus((IBeam)m_joint.InputObjects[1], m_dfTopCopeDepth1, m_dfBottomCopeDepth1);
                uRetVal = (0 == (int)CopedBeamWebStrengthCheckSlot.Check(m_dfV1_proj[nTorsorsIndex])) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;
            } else {
                CopedBeamWebStrengthCheckSlot = new CopedBeamWebStrengthCheck(new UnitsManager(m_joint.Units),
                    Report, m_NAStandard, secMat, dPlateClearance, m_dfTopCopeLength2, m_dfBottomCopeLength2, m_dfTopCopeDepth2, m_dfBottomCopeDepth2,
                    dSecBeamDepth, dSecBeamWebThickness);
                CopedBeamWebStrengthCheckSlot.Snet = Utils.getSectionModulus((IBeam)m_joint.InputObjects[2], m_dfTopCopeDepth2, m_dfBottomCopeDepth2);
                uRetVal = (0 == (int)CopedBeamWebStrengthCheckSlot.Check(m_dfV2_proj[nTorsorsIndex])) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;
            }
            return uRetVal;
        }

        /// <summary>
        /// Checks the welds joining one side's plate to its secondary beam, under the resultant of
        /// that side's unprojected axial force and shear.
        /// </summary>
        eJointStatus checkWeld4Beam_BeamSituation(JointDesignReport Report, int nSide, int nTorsorsIndex) {
            eJointStatus uRetVal = eJointStatus.eJY_None;
            double dFlangeThickness;
            double dWebThickness;
            if (nSide == 1) {
                // Weld sizes come from joint parameters Sec1Web and Sec1FlTop or Sec2Web and
                // Sec2FlTop, defaulting to the configured C800_Thickness.
                dWebThickness = (double)Utils.getJointParameter(m_joint, "Sec1Web", Utils.getDefaultDBL("C800_Thickness"));
                dFlangeThickness = (double)Utils.getJointParameter(m_joint, "Sec1FlTop", Utils.getDefaultDBL("C800_Thickness"));
            } else {
                dWebThickness = (double)Utils.getJointParameter(m_joint, "Sec2Web", Utils.getDefaultDBL("C800_Thickness"));
                dFlangeThickness = (double)Utils.getJointParameter(m_joint, "Sec2FlTop", Utils.getDefaultDBL("C800_Thickness"));
            }
            int nBeamTypeW = 1;
            // Two joined parts: the plate and the secondary beam web, with the plate's and the
            // secondary beam's Fu.
            double[] dParts = new double[2];
            double[] dPlFu = new double[2];
            if (nSide == 1) {
                dParts[0] = m_dfPlateThickness1;
                dPlFu[0] = m_PlateMaterial1.Fu;
                dPlFu[1] = m_SecBeamMaterial1.Fu;
            } else {
                dParts[0] = m_dfPlateThickness2;
                dPlFu[0] = m_PlateMaterial2.Fu;
                dPlFu[1] = m_SecBeamMaterial2.Fu;
            }
            dParts[1] = ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.eProfGeomtw);
            Report.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
            WeldStrengthCheck WeldCheck;
            double dP2V2;
            if (nSide == 1) {
                WeldCheck = new WeldStrengthCheck(NAJoints.DoubleSideEndPlate, new UnitsManager(m_joint.Units),
                    Report, m_NAStandard, m_DesignSystem, m_dfWeldLengthOnWeb1, dWebThickness, m_dfFEXX,
                    nBeamTypeW, dParts, dPlFu, true);
                WeldCheck.WeldLengthAdditional = m_dfWeldLengthOnFlange1;
                // Resultant force sqrt(P² + V²), e.g. P = 30 and V = 40 give 50.
                dP2V2 = Math.Pow(m_dfP1[nTorsorsIndex] * m_dfP1[nTorsorsIndex] + m_dfV1[nTorsorsIndex] * m_dfV1[nTorsorsIndex], 0.5);
            } else {
                WeldCheck = new WeldStrengthCheck(NAJoints.DoubleSideEndPlate, new UnitsManager(m_joint.Units),
                    Report, m_NAStandard, m_DesignSystem, m_dfWeldLengthOnWeb2, dWebThickness, m_dfFEXX,
                    nBeamTypeW, dParts, dPlFu, true);
                WeldCheck.WeldLengthAdditional = m_dfWeldLengthOnFlange2;
                dP2V2 = Math.Pow(m_dfP2[nTorsorsIndex] * m_dfP2[nTorsorsIndex] + m_dfV2[nTorsorsIndex] * m_dfV2[nTorsorsIndex], 0.5);
            }
            // One connected object per side; the flange weld enters through the additional length
            // and thickness, and the maximum weld size is not checked.
            WeldCheck.NumberOfIdenticalConnObjs = 1;
            WeldCheck.WeldThicknessAdditional = dFlangeThickness;
            WeldCheck.doCheckMaxWeldSize = false;
            WeldCheck.StrengthCheck1Obj = true;
            uRetVal = (0 == (int)WeldCheck.Check(dP2V2)) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;
            return uRetVal;
        }

        /// <summary>
        /// Checks one side's plate in tension from that side's projected axial force, with prying
        /// when bPryingCheck is true. CheckJoint calls it only for a clearly positive projected
        /// force.
        /// </summary>
        eJointStatus checkAxialLoad(JointDesignReport Report, RectangularBoltPattern BoltPattern, bool bPryingCheck, int nSide, int nTorsorsIndex) {
            eJointStatus uRetVal = eJointStatus.eJY_None;
            string sBoltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            // The secondary beam's web thickness is the beam face value passed on.
            double dBeamFaceThickness = ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.eProfGeomtw);
            AxialLoadCheck AxialCheck;
            if (nSide == 1) {
                AxialCheck = new AxialLoadCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPattern,
                    null, m_DesignSystem, m_dfPlateThickness1, m_PlateMaterial1, sBoltStandard, dBeamFaceThickness);
            } else {
                AxialCheck = new AxialLoadCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPattern,
                    null, m_DesignSystem, m_dfPlateThickness2, m_PlateMaterial2, sBoltStandard, dBeamFaceThickness);
            }
            AxialCheck.PryingCheck = bPryingCheck;
            AxialCheck.ObjectStrengthOnAxialLoad = false;
            AxialCheck.ObjectIsPlate = true;
            if (nSide == 1) {
                uRetVal = (0 == (int)AxialCheck.Check(m_dfP1_proj[nTorsorsIndex])) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;
            } else {
                uRetVal = (0 == (int)AxialCheck.Check(m_dfP2_proj[nTorsorsIndex])) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;
            }
            return uRetVal;
        }

        /// <summary>
        /// Finds a bolt diameter that passes the shared bolt check for one load case by trying
        /// successively larger diameters from Utils.getNextAvailableBoltDiameter until one passes
        /// or none is left. Each attempt writes to a scratch report; only the last attempt's
        /// chapter and capacity values reach Report, and the final pattern is returned through
        /// BoltPattern.
        /// </summary>
        eJointStatus presizeBolts4Beam_BeamSituation(JointDesignReport Report, ref RectangularBoltPattern BoltPattern, int nTorsorsIndex) {
            eJointStatus uRetVal = eJointStatus.eJY_Invalid;
            double[] dPlThk = new double[3];
            double[] dPlFu = new double[3];
            // The incoming row count and diameter are saved so a failed search can restore them.
            int nBoltRows = (int)Utils.getJointParameter(m_joint, "NoBoltsGr1", 2);
            double oldBoltDiameter = m_dfBoltDiameter;
            string sBoltStandard = (string)Utils.getJointParameter(m_joint, "BoltsStandard", Utils.getDefaultSTR("C401_Norm"));
            string sBoltGarnitur = (string)Utils.getJointParameter(m_joint, "BoltsSet", Utils.getDefaultSTR("C401_Garnitur"));
            string sBoltsMaterial = (string)Utils.getJointParameter(m_joint, "BoltsMaterial", Utils.getDefaultSTR("C401_Material"));
            dPlThk[0] = m_dfPlateThickness1;
            dPlThk[1] = getMainBeamFaceThickness(1);
            dPlThk[2] = m_dfPlateThickness2;
            dPlFu[0] = m_PlateMaterial1.Fu;
            dPlFu[1] = m_MainBeamMaterial.Fu;
            dPlFu[2] = m_PlateMaterial2.Fu;
            bool bnextBoltDiamFound = true;
            // Scratch report: each attempt adds a chapter, and the last one is copied into Report
            // at the end.
            JointDesignReport ReportCurrent = new JointDesignReport(new UnitsManager(m_joint.Units));
            ReportCurrent.Name = Prompts.Instance["CurrentReport"];
            // until a correct solution is obtained
            while (uRetVal != eJointStatus.eJY_Valid && bnextBoltDiamFound != false) {
                // The pattern is rebuilt each attempt from m_dfBoltDiameter, which the previous
                // failed attempt raised; it is always side 1's pattern.
                getBoltPattern(out BoltPattern, false, 1);
                ReportCurrent.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
                // Capacity values are cleared so only the current attempt's values survive to be
                // merged.
                ReportCurrent.ConnectionCapacity.resetValues();
                BoltStrengthCheck BoltCheck = new BoltStrengthCheck(NAJoints.DoubleSideEndPlate, new UnitsManager(m_joint.Units),
                    ReportCurrent, m_NAStandard, m_DesignSystem, BoltPattern, dPlFu, dPlThk, true, 0.0);
                BoltCheck.UsedForChecking = false;
                double dTopOff, dBottomOff, dLeftOff, dRightOff;
                computePlate2OffsetAccordingToPlate1(out dTopOff, out dBottomOff, out dLeftOff, out dRightOff);
                BoltCheck.BoltVerticalTopOffset[0] = 0.0;
                BoltCheck.BoltVerticalTopOffset[1] = 0.0;
                BoltCheck.BoltVerticalTopOffset[2] = dTopOff;
                BoltCheck.ThreadCondition = m_BoltThreadCondition;
                BoltCheck.BoltStandard = sBoltStandard;
                BoltCheck.NumberOfIdenticalConnObjs = 2;
                BoltCheck.SecBeamWidth = Math.Min(
                    ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfGeomW),
                    ((IBeam)m_joint.InputObjects[2]).getProfType().getGeometricalData(eProfCommonData.eProfGeomW));
                if (m_dfP_combined[nTorsorsIndex] < 0 || Utils.Equals(m_dfP_combined[nTorsorsIndex], 0.0)) {
                    BoltCheck.OnlyShearForceExists = true;
                }
                BoltCheck.VerfiyConditions = false;
                uRetVal = (0 == (int)BoltCheck.VerifyConditions()) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;
                BoltCheck.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToMainBeam();
                if (eJointStatus.eJY_Valid == uRetVal) {
                    uRetVal = (0 == (int)BoltCheck.Check(m_dfV_combined[nTorsorsIndex], 0, 0, 0)) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;
                } else {
                    BoltCheck.Check(m_dfV_combined[nTorsorsIndex], 0, 0, 0);//  all output
                }
                if (m_dfP_combined[nTorsorsIndex] > 0 && !Utils.Equals(m_dfP_combined[nTorsorsIndex], 0.0)) {
                    if (eJointStatus.eJY_Valid == uRetVal) {
                        uRetVal = (0 == (int)BoltCheck.BoltStrengthVerificationAtCombinedForces(
                            m_dfP_combined[nTorsorsIndex], m_dfV_combined[nTorsorsIndex])) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;
                    } else {
                        BoltCheck.BoltStrengthVerificationAtCombinedForces(
                            m_dfP_combined[nTorsorsIndex], m_dfV_combined[nTorsorsIndex]);//  all output
                    }
                }
                // On failure the next diameter after the current one is stored in the pattern, the
                // BoltsDiameter parameter and m_dfBoltDiameter, e.g. 16 fails and 20 is tried
                // next; the loop also stops when no further diameter is reported.
                if (eJointStatus.eJY_Valid != uRetVal) {
                    double dBoltDiameterOld = m_dfBoltDiameter;
                    BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(sBoltStandard, sBoltGarnitur, sBoltsMaterial,
                        dBoltDiameterOld, out bnextBoltDiamFound);
                    m_joint.SetJointParam(BoltPattern.BoltDiameter, "BoltsDiameter");
                    m_dfBoltDiameter = BoltPattern.BoltDiameter;
                }
            }
            // No diameter passed: the original diameter and NoBoltsGr1 are written back and the
            // check is rerun once with them, so the report shows the unchanged design and the
            // returned status is that of this rerun.
            if (eJointStatus.eJY_Valid != uRetVal) {
                m_joint.SetJointParam(oldBoltDiameter, "BoltsDiameter");
                m_dfBoltDiameter = oldBoltDiameter;
                m_joint.SetJointParam(nBoltRows, "NoBoltsGr1");
                BoltPattern.BoltDiameter = m_dfBoltDiameter;
                double dTopOff, dBottomOff, dLeftOff, dRightOff;
                computePlate2OffsetAccordingToPlate1(out dTopOff, out dBottomOff, out dLeftOff, out dRightOff);
                // Rebuilt from the restored diameter; the offsets computed above are the same ones
                // the loop used.
                getBoltPattern(out BoltPattern, false, 1);
                ReportCurrent.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
                ReportCurrent.ConnectionCapacity.resetValues();
                BoltStrengthCheck BoltCheck = new BoltStrengthCheck(NAJoints.DoubleSideEndPlate, new UnitsManager(m_joint.Units),
                    ReportCurrent, m_NAStandard, m_DesignSystem, BoltPattern, dPlFu, dPlThk, true, 0.0);
                BoltCheck.UsedForChecking = false;
                BoltCheck.BoltVerticalTopOffset[0] = 0.0;
                BoltCheck.BoltVerticalTopOffset[1] = 0.0;
                BoltCheck.BoltVerticalTopOffset[2] = dTopOff;
                BoltCheck.ThreadCondition = m_BoltThreadCondition;
                BoltCheck.BoltStandard = sBoltStandard;
                BoltCheck.NumberOfIdenticalConnObjs = 2;
                BoltCheck.SecBeamWidth = Math.Min(
                    ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfGeomW),
                    ((IBeam)m_joint.InputObjects[2]).getProfType().getGeometricalData(eProfCommonData.eProfGeomW));
                if (m_dfP_combined[nTorsorsIndex] < 0 || Utils.Equals(m_dfP_combined[nTorsorsIndex], 0.0)) {
                    BoltCheck.OnlyShearForceExists = true;
                }
                BoltCheck.VerfiyConditions = false;
                uRetVal = (0 == (int)BoltCheck.VerifyConditions()) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;
                BoltCheck.BoltVerticalTopOffset[1] = getBoltRowsStartDistOffsetToMainBeam();
                if (eJointStatus.eJY_Valid == uRetVal) {
                    uRetVal = (0 == (int)BoltCheck.Check(m_dfV_combined[nTorsorsIndex], 0, 0, 0)) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;
                } else {
                    BoltCheck.Check(m_dfV_combined[nTorsorsIndex], 0, 0, 0);//  all output
                }
                if (m_dfP_combined[nTorsorsIndex] > 0 && !Utils.Equals(m_dfP_combined[nTorsorsIndex], 0.0)) {
                    if (eJointStatus.eJY_Valid == uRetVal) {
                        uRetVal = (0 == (int)BoltCheck.BoltStrengthVerificationAtCombinedForces(
                            m_dfP_combined[nTorsorsIndex], m_dfV_combined[nTorsorsIndex])) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;
                    } else {
                        BoltCheck.BoltStrengthVerificationAtCombinedForces(
                            m_dfP_combined[nTorsorsIndex], m_dfV_combined[nTorsorsIndex]);//  all output
                    }
                }
            } else {
                // Success: the passing diameter is kept in the field and written to BoltsDiameter.
                m_dfBoltDiameter = BoltPattern.BoltDiameter;
                m_joint.SetJointParam(m_dfBoltDiameter, "BoltsDiameter");
            }
            // Capacity values of the final attempt are merged into the main report before its
            // chapter is copied over.
            Report.ConnectionCapacity.setNecessaryValuesFrom(ReportCurrent.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
            // A new chapter is added to Report and then replaced by the scratch report's last
            // chapter, so earlier failed attempts never appear in Report.
            Report.Chapter[Report.Chapter.Length - 1] = ReportCurrent.Chapter[ReportCurrent.Chapter.Length - 1];
            return uRetVal;
        }

        /// <summary>
        /// Finds a passing thickness for one side's plate by trying up to ten thicknesses, each 1
        /// thicker in metric and 0.0625 × 25.4 = 1.5875 thicker otherwise. For example 10 failing
        /// twice and passing at 12 writes 12 to PlateThick1 and sets m_bRedoAllChecking, so
        /// PresizeJoint reruns the pass with the new thickness.
        /// </summary>
        eJointStatus presizePlate4Beam_BeamSituation(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nSide, int nTorsorsIndex) {
            eJointStatus uRetVal = eJointStatus.eJY_None;
            double oldPlateThickness;
            double dEndForce;
            if (nSide == 1) {
                oldPlateThickness = m_dfPlateThickness1;
                dEndForce = m_dfV1_proj[nTorsorsIndex];
            } else {
                oldPlateThickness = m_dfPlateThickness2;
                dEndForce = m_dfV2_proj[nTorsorsIndex];
            }
            // Geometry that does not change between attempts is read once outside the loop.
            double dMainBeamFaceThickness = getMainBeamFaceThickness(nSide);
            IProfType BeamType = ((IBeam)m_joint.InputObjects[nSide]).getProfType();
            double dBeamDepth = BeamType.getGeometricalData(eProfCommonData.eProfGeomd);
            JointDesignReport ReportCurrent = new JointDesignReport(new UnitsManager(m_joint.Units));
            ReportCurrent.Name = Prompts.Instance["CurrentReport"];
            // At most ten attempts; the field itself is stepped, so each new check reads the
            // thickness left by the previous failure.
            for (int i = 0; uRetVal != eJointStatus.eJY_Valid && i < 10; i++) {
                ReportCurrent.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
                ReportCurrent.ConnectionCapacity.resetValues();
                EndPlateStrengthCheck PlateCheck;
                if (nSide == 1) {
                    PlateCheck = new EndPlateStrengthCheck(new UnitsManager(m_joint.Units),
                        ReportCurrent, m_NAStandard, BoltPattern, m_DesignSystem,
                        m_dfPlateThickness1, dMainBeamFaceThickness, m_dfPlateHeight1, m_dfPlateWidth1, m_PlateMaterial1, dBeamDepth);
                    uRetVal = (0 == (int)PlateCheck.Check(dEndForce)) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;
                    if (uRetVal != eJointStatus.eJY_Valid) {
                        if (m_DesignSystem == DesignSystem.Metric) {
                            m_dfPlateThickness1 = m_dfPlateThickness1 + 1.0;
                        } else {
                            m_dfPlateThickness1 = m_dfPlateThickness1 + 0.0625 * 25.4;
                        }
                    }
                } else {
                    PlateCheck = new EndPlateStrengthCheck(new UnitsManager(m_joint.Units),
                        ReportCurrent, m_NAStandard, BoltPattern, m_DesignSystem,
                        m_dfPlateThickness2, dMainBeamFaceThickness, m_dfPlateHeight2, m_dfPlateWidth2, m_PlateMaterial2, dBeamDepth);
                    uRetVal = (0 == (int)PlateCheck.Check(dEndForce)) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;
                    if (uRetVal != eJointStatus.eJY_Valid) {
                        if (m_DesignSystem == DesignSystem.Metric) {
                            m_dfPlateThickness2 = m_dfPlateThickness2 + 1.0;
                        } else {
                            m_dfPlateThickness2 = m_dfPlateThickness2 + 0.0625 * 25.4;
                        }
                    }
                }
            }
            // No thickness passed within ten attempts: the original is restored in the field and
            // the parameter and checked once more so the report shows that result. With ten metric
            // failures the field had reached old + 10 before the restore.
            if (uRetVal != eJointStatus.eJY_Valid) {
                ReportCurrent.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
                ReportCurrent.ConnectionCapacity.resetValues();
                EndPlateStrengthCheck PlateCheck;
                if (nSide == 1) {
                    m_joint.SetJointParam(oldPlateThickness, "PlateThick1");
                    m_dfPlateThickness1 = oldPlateThickness;
                    PlateCheck = new EndPlateStrengthCheck(new UnitsManager(m_joint.Units),
                        ReportCurrent, m_NAStandard, BoltPattern, m_DesignSystem,
                        m_dfPlateThickness1, dMainBeamFaceThickness, m_dfPlateHeight1, m_dfPlateWidth1, m_PlateMaterial1, dBeamDepth);
                } else {
                    m_joint.SetJointParam(oldPlateThickness, "PlateThick2");
                    m_dfPlateThickness2 = oldPlateThickness;
                    PlateCheck = new EndPlateStrengthCheck(new UnitsManager(m_joint.Units),
                        ReportCurrent, m_NAStandard, BoltPattern, m_DesignSystem,
                        m_dfPlateThickness2, dMainBeamFaceThickness, m_dfPlateHeight2, m_dfPlateWidth2, m_PlateMaterial2, dBeamDepth);
                }
                uRetVal = (0 == (int)PlateCheck.Check(dEndForce)) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;  //  all output
            } else if (nSide == 1) {
                // Success: the accepted thickness is written back, and a change from the starting
                // thickness requests another full pass.
                m_joint.SetJointParam(m_dfPlateThickness1, "PlateThick1");
                if (!Utils.Equals(m_dfPlateThickness1, oldPlateThickness)) {
                    m_bRedoAllChecking = true;
                }
            } else {
                m_joint.SetJointParam(m_dfPlateThickness2, "PlateThick2");
                if (!Utils.Equals(m_dfPlateThickness2, oldPlateThickness)) {
                    m_bRedoAllChecking = true;
                }
            }
            // Same scratch-report merge as in bolt presizing: only the final chapter reaches
            // Report.
            Report.ConnectionCapacity.setNecessaryValuesFrom(ReportCurrent.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
            Report.Chapter[Report.Chapter.Length - 1] = ReportCurrent.Chapter[ReportCurrent.Chapter.Length - 1];
            return uRetVal;
        }

        /// <summary>
        /// Sizes one side's web and flange welds. It starts from the current parameter sizes,
        /// raises both to a minimum derived from the resultant force, then steps the sizes for up
        /// to ten attempts; accepted sizes are written back to the side's Sec parameters, otherwise
        /// the old sizes are restored and checked once more for the report.
        /// </summary>
        eJointStatus presizeWeld4Beam_BeamSituation(JointDesignReport Report, int nSide, int nTorsorsIndex) {
            eJointStatus uRetVal = eJointStatus.eJY_None;
            double dP2V2;
            // Resultant of the side's unprojected axial force and shear, as in
            // checkWeld4Beam_BeamSituation.
            if (nSide == 1) {
                dP2V2 = Math.Pow(m_dfP1[nTorsorsIndex] * m_dfP1[nTorsorsIndex] + m_dfV1[nTorsorsIndex] * m_dfV1[nTorsorsIndex], 0.5);
            } else {
                dP2V2 = Math.Pow(m_dfP2[nTorsorsIndex] * m_dfP2[nTorsorsIndex] + m_dfV2[nTorsorsIndex] * m_dfV2[nTorsorsIndex], 0.5);
            }
            double dFlangeThickness;
            double dWebThickness;
            if (nSide == 1) {
                dWebThickness = (double)Utils.getJointParameter(m_joint, "Sec1Web", Utils.getDefaultDBL("C800_Thickness"));
                dFlangeThickness = (double)Utils.getJointParameter(m_joint, "Sec1FlTop", Utils.getDefaultDBL("C800_Thickness"));
            } else {
                dWebThickness = (double)Utils.getJointParameter(m_joint, "Sec2Web", Utils.getDefaultDBL("C800_Thickness"));
                dFlangeThickness = (double)Utils.getJointParameter(m_joint, "Sec2FlTop", Utils.getDefaultDBL("C800_Thickness"));
            }
            // Starting sizes kept for restoring after a failed search.
            double oldWebThickness = dWebThickness;
            double oldFlangeThickness = dFlangeThickness;
            // Weld lengths are recomputed from the current cope fields before the minimum size is
            // derived from them.
            getWeldLengths4Presize(nSide);
            int nBeamTypeW = 1;
            double[] dParts = new double[2];
            double[] dPlFu = new double[2];
            if (nSide == 1) {
                dParts[0] = m_dfPlateThickness1;
                dPlFu[0] = m_PlateMaterial1.Fu;
                dPlFu[1] = m_SecBeamMaterial1.Fu;
            } else {
                dParts[0] = m_dfPlateThickness2;
                dPlFu[0] = m_PlateMaterial2.Fu;
                dPlFu[1] = m_SecBeamMaterial2.Fu;
            }
            dParts[1] = ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.eProfGeomtw);
            double dMinWeldSize = 0.0;
            // cos 45° ≈ 0.7071.
            double dCos45 = System.Math.Cos(45.0 * System.Math.PI / 180.0);
            // LRFD divides the resultant by 0.75 × 0.6 × FEXX × cos45 × web weld length. For
            // example a resultant of 50 with FEXX 0.48 and web length 400 gives 50 / (0.75 × 0.6 ×
            // 0.48 × 0.7071 × 400) ≈ 50 / 61.1 ≈ 0.82. A web weld length of 0 makes the divisor 0,
            // which in double arithmetic gives infinity.
            if (m_NAStandard == NAStandard.LRFD) {
                double dWeldResistanceFactor = 0.75;
                if (nSide == 1) {
                    dMinWeldSize = dP2V2 / (dWeldResistanceFactor * 0.6 * m_dfFEXX * dCos45 * m_dfWeldLengthOnWeb1);
                } else {
                    dMinWeldSize = dP2V2 / (dWeldResistanceFactor * 0.6 * m_dfFEXX * dCos45 * m_dfWeldLengthOnWeb2);
                }
            } else {
                // Otherwise the same expression without the 0.75 factor is divided by 2.0, so the
                // example above gives 50 / (0.6 × 0.48 × 0.7071 × 400 / 2) ≈ 50 / 40.7 ≈ 1.23.
                double dReductionFactor = 2.0;
                if (nSide == 1) {
                    dMinWeldSize = dP2V2 / (0.6 * m_dfFEXX * dCos45 * m_dfWeldLengthOnWeb1 / dReductionFactor);
                } else {
                    dMinWeldSize = dP2V2 / (0.6 * m_dfFEXX * dCos45 * m_dfWeldLengthOnWeb2 / dReductionFactor);
                }
            }
            // Both sizes are raised to at least the minimum; sizes already larger are kept.
            if (dWebThickness < dMinWeldSize) {
                dWebThickness = dMinWeldSize;
            }
            if (dFlangeThickness < dMinWeldSize) {
                dFlangeThickness = dMinWeldSize;
            }
            int ntrials = 0;
            JointDesignReport ReportCurrent = new JointDesignReport(new UnitsManager(m_joint.Units));
            ReportCurrent.Name = Prompts.Instance["CurrentReport"];
            // Up to ten attempts; each failure adds 1 (metric) or 1.5875 to one of the two sizes.
            while (uRetVal != eJointStatus.eJY_Valid && ntrials < 10) {
                ReportCurrent.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
                ReportCurrent.ConnectionCapacity.resetValues();
                WeldStrengthCheck WeldCheck;
                if (nSide == 1) {
                    WeldCheck = new WeldStrengthCheck(NAJoints.DoubleSideEndPlate, new UnitsManager(m_joint.Units),
                        ReportCurrent, m_NAStandard, m_DesignSystem, m_dfWeldLengthOnWeb1, dWebThickness, m_dfFEXX,
                        nBeamTypeW, dParts, dPlFu, true);
                    WeldCheck.WeldLengthAdditional = m_dfWeldLengthOnFlange1;
                    WeldCheck.WeldThicknessAdditional = dFlangeThickness;
                    WeldCheck.doCheckMaxWeldSize = false;
                    WeldCheck.StrengthCheck1Obj = true;
                    uRetVal = (0 == (int)WeldCheck.Check(dP2V2)) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;
                    if (uRetVal != eJointStatus.eJY_Valid) {
                        // Even attempts grow the web weld; odd attempts grow the flange weld when
                        // this side has a positive flange weld length, otherwise the web again.
                        // Ten metric failures with a flange weld add 5 to each size.
                        if (ntrials % 2 == 1 && m_dfWeldLengthOnFlange1 > 0 && !Utils.Equals(m_dfWeldLengthOnFlange1, 0.0)) {
                            if (m_DesignSystem == DesignSystem.Metric) {
                                dFlangeThickness = dFlangeThickness + 1.0;
                            } else {
                                dFlangeThickness = dFlangeThickness + 0.0625 * 25.4;
                            }
                        } else {
                            if (m_DesignSystem == DesignSystem.Metric) {
                                dWebThickness = dWebThickness + 1.0;
                            } else {
                                dWebThickness = dWebThickness + 0.0625 * 25.4;
                            }
                        }
                    }
                } else {
                    WeldCheck = new WeldStrengthCheck(NAJoints.DoubleSideEndPlate, new UnitsManager(m_joint.Units),
                        ReportCurrent, m_NAStandard, m_DesignSystem, m_dfWeldLengthOnWeb2, dWebThickness, m_dfFEXX,
                        nBeamTypeW, dParts, dPlFu, true);
                    WeldCheck.WeldLengthAdditional = m_dfWeldLengthOnFlange2;
                    WeldCheck.WeldThicknessAdditional = dFlangeThickness;
                    WeldCheck.doCheckMaxWeldSize = false;
                    WeldCheck.StrengthCheck1Obj = true;
                    uRetVal = (0 == (int)WeldCheck.Check(dP2V2)) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;
                    if (uRetVal != eJointStatus.eJY_Valid) {
                        if (ntrials % 2 == 1 && m_dfWeldLengthOnFlange2 > 0 && !Utils.Equals(m_dfWeldLengthOnFlange2, 0.0)) {
                            if (m_DesignSystem == DesignSystem.Metric) {
                                dFlangeThickness = dFlangeThickness + 1.0;
                            } else {
                                dFlangeThickness = dFlangeThickness + 0.0625 * 25.4;
                            }
                        } else {
                            if (m_DesignSystem == DesignSystem.Metric) {
                                dWebThickness = dWebThickness + 1.0;
                            } else {
                                dWebThickness = dWebThickness + 0.0625 * 25.4;
                            }
                        }
                    }
                }
                ntrials++;
            }
            // No size passed: the old sizes go back to the parameters and are checked once more so
            // the report shows that result.
            if (uRetVal != eJointStatus.eJY_Valid) {
                ReportCurrent.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
                ReportCurrent.ConnectionCapacity.resetValues();
                WeldStrengthCheck WeldCheck;
                if (nSide == 1) {
                    m_joint.SetJointParam(oldWebThickness, "Sec1Web");
                    m_joint.SetJointParam(oldFlangeThickness, "Sec1FlTop");
                    WeldCheck = new WeldStrengthCheck(NAJoints.DoubleSideEndPlate, new UnitsManager(m_joint.Units),
                        ReportCurrent, m_NAStandard, m_DesignSystem, m_dfWeldLengthOnWeb1, oldWebThickness, m_dfFEXX,
                        nBeamTypeW, dParts, dPlFu, true);
                    WeldCheck.WeldLengthAdditional = m_dfWeldLengthOnFlange1;
                } else {
                    m_joint.SetJointParam(oldWebThickness, "Sec2Web");
                    m_joint.SetJointParam(oldFlangeThickness, "Sec2FlTop");
                    WeldCheck = new WeldStrengthCheck(NAJoints.DoubleSideEndPlate, new UnitsManager(m_joint.Units),
                        ReportCurrent, m_NAStandard, m_DesignSystem, m_dfWeldLengthOnWeb2, oldWebThickness, m_dfFEXX,
                        nBeamTypeW, dParts, dPlFu, true);
                    WeldCheck.WeldLengthAdditional = m_dfWeldLengthOnFlange2;
                }
                WeldCheck.WeldThicknessAdditional = oldFlangeThickness;
                WeldCheck.doCheckMaxWeldSize = false;
                WeldCheck.StrengthCheck1Obj = true;
                uRetVal = (0 == (int)WeldCheck.Check(dP2V2)) ? eJointStatus.eJY_Valid : eJointStatus.eJY_Invalid;  //  all output
            } else if (nSide == 1) {
                // Success: the passing sizes are written to the side's parameters.
                m_joint.SetJointParam(dWebThickness, "Sec1Web");
                m_joint.SetJointParam(dFlangeThickness, "Sec1FlTop");
            } else {
                m_joint.SetJointParam(dWebThickness, "Sec2Web");
                m_joint.SetJointParam(dFlangeThickness, "Sec2FlTop");
            }
            // Scratch-report merge as in the other presize methods.
            Report.ConnectionCapacity.setNecessaryValuesFrom(ReportCurrent.ConnectionCapacity);
            Report.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
            Report.Chapter[Report.Chapter.Length - 1] = ReportCurrent.Chapter[ReportCurrent.Chapter.Length - 1];
            return uRetVal;
        }

        /// <summary>
        /// Runs the profile strength check on the side's beam width and flange thickness; BeamSide
        /// is the side number when names are shown, otherwise 0.
        /// </summary>
        void checkSecondaryBeamProfile(JointDesignReport Report, int nSide, bool bShowBeamSide) {
            double W2 = ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.eProfGeomW);
            double tf2 = ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.eProfGeomtf);
            ProfileStrengthCheck ProfG1 = new ProfileStrengthCheck(new UnitsManager(m_joint.Units), Report, W2, tf2);
            ProfG1.BeamSide = (bShowBeamSide ? nSide : 0);
            ProfG1.Check();
        }

        /// <summary>
        /// Builds the bolt pattern of one side from the joint's layout parameters: row distances
        /// from the bolt groups and layout mode, column distances from the edge, intermediate and
        /// centre distances, and hole sizes per ply from the slot settings. For side 2 the plate-2
        /// offsets are added to the outer distances.
        /// </summary>
        void getBoltPattern(out RectangularBoltPattern BoltPattern, bool bIncreaseNumberOfRows, int nSide) {
            double dBoltDiameter = m_dfBoltDiameter;
            double dBoltStandardDiameter = Utils.getDefaultDBL("C401_Diameter");
            // Default minimum distances scale the configured standard diameter, not the current
            // bolt diameter, and pass through Utils.roundValueUp with step 5.
            double dMinEdgeDistance = (double)Utils.getDefaultDBL("C0_MinEdgeDistanceHoles") * dBoltStandardDiameter;
            double dMinInterDistance = (double)Utils.getDefaultDBL("C0_MinIntermedDistanceHoles") * dBoltStandardDiameter;
            dMinEdgeDistance = Utils.roundValueUp(dMinEdgeDistance, 5);
            dMinInterDistance = Utils.roundValueUp(dMinInterDistance, 5);
            double dInput_Horizontal_CenterDistance = (double)Utils.getJointParameter(m_joint, "CenterDistance", (object)75.0);
            // Bolts across the pattern are twice the per-side count, e.g. NoBoltsPerSide 2 gives 4
            // columns.
            int nInput_NumberOfBolts = 2 * (int)Utils.getJointParameter(m_joint, "NoBoltsPerSide", (object)1);
            double dInput_Horizontal_IntermedDist = (double)Utils.getJointParameter(m_joint, "IntermedDist", (object)dMinInterDistance);
            double dInput_Horizontal_EdgeDist1 = (double)Utils.getJointParameter(m_joint, "EdgeDist1", (object)dMinEdgeDistance);
            double dInput_Horizontal_EdgeDist2 = (double)Utils.getJointParameter(m_joint, "EdgeDist2", (object)dMinEdgeDistance);
            int nLayoutMode = (int)Utils.getJointParameter(m_joint, "Layout", (object)0);
            double dDist2FirstOrSecondRow = (double)Utils.getJointParameter(m_joint, "LayoutDist", (object)(-30.0));
            int nPlateHeightBy = (int)Utils.getJointParameter(m_joint, "PlateHeightBy", (object)0);
            int nNoBoltsGr1 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr1", (object)2);
            int nNoBoltsGr2 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr2", (object)0);
            int nNoBoltsGr3 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr3", (object)0);
            double dEdgeDistance = (double)Utils.getJointParameter(m_joint, "EdgeDistance", dMinEdgeDistance);
            double dDist2FirstGr = (double)Utils.getJointParameter(m_joint, "Dist2FirstGr", (object)(30.0));
            double dDist2SecGr = (double)Utils.getJointParameter(m_joint, "Dist2SecGr", (object)(30.0));
            double dSpacingGr1 = (double)Utils.getJointParameter(m_joint, "SpacingGr1", 2.0 * (double)dMinInterDistance);
            double dSpacingGr2 = (double)Utils.getJointParameter(m_joint, "SpacingGr2", dMinInterDistance);
            double dSpacingGr3 = (double)Utils.getJointParameter(m_joint, "SpacingGr3", dMinInterDistance);
            double dEndDistance = (double)Utils.getJointParameter(m_joint, "EndDistance", (object)(dMinEdgeDistance));
            double dTopOff, dBottomOff, dLeftOff, dRightOff;
            dTopOff = 0.0;
            dBottomOff = 0.0;
            dLeftOff = 0.0;
            dRightOff = 0.0;
            // Only side 2 receives offsets; side 1 keeps all four at 0.
            if(nSide == 2) {
                computePlate2OffsetAccordingToPlate1(out dTopOff, out dBottomOff, out dLeftOff, out dRightOff);
            }
            // Row count is the sum of the three groups; the distance list below has one entry more
            // than that whenever any group is non-empty.
            BoltPattern = new RectangularBoltPattern(m_DesignSystem,
                nNoBoltsGr1 + nNoBoltsGr2 + nNoBoltsGr3,
                nInput_NumberOfBolts, dBoltDiameter, 3, true, false);
            int iD = 0;
            int ik = 0;
            // Row distances are collected here first so they can be copied in order or reversed;
            // the 50 slots hold up to 49 rows.
            double[] TempAr = new double[50];
            // The first distance leads to the first non-empty group (EdgeDistance, Dist2FirstGr or
            // Dist2SecGr), or is LayoutDist in layout mode 2, plus the top offset.
            if (nLayoutMode != 2) {
                if (nNoBoltsGr1 != 0) {
                    TempAr[iD++] = dEdgeDistance + dTopOff;
                } else if (nNoBoltsGr2 != 0) {
                    TempAr[iD++] = dDist2FirstGr + dTopOff;
                } else {
                    TempAr[iD++] = dDist2SecGr + dTopOff;
                }
            } else {
                TempAr[iD++] = dDist2FirstOrSecondRow + dTopOff;
            }
            // Each group adds spacings between its own rows and a gap distance before it when an
            // earlier group exists, e.g. groups of 2 and 3 rows give spacing1, Dist2FirstGr,
            // spacing2, spacing2 after the first distance.
            for (int j = 1; j < nNoBoltsGr1; j++) {
                TempAr[iD++] = dSpacingGr1;
            }
            if (nNoBoltsGr2 != 0)
                if (nNoBoltsGr1 != 0)
                    TempAr[iD++] = dDist2FirstGr;
            for (int j = 1; j < nNoBoltsGr2; j++) {
                TempAr[iD++] = dSpacingGr2;
            }
            if (nNoBoltsGr3 != 0){
                if ((nNoBoltsGr1 != 0) || (nNoBoltsGr2 != 0))
                    TempAr[iD++] = dDist2SecGr;
            }
            for (int j = 1; j < nNoBoltsGr3; j++) {
                TempAr[iD++] = dSpacingGr3;
            }
            // The last entry is EndDistance plus the bottom offset. Example for layout 0, one
            // group of 2 rows, EdgeDistance 40, spacing 70 and EndDistance 35: 40, 70, 35.
            TempAr[iD++] = dEndDistance + dBottomOff;
            // PlateHeightBy 0 or 2 keeps the order; any other value reverses it, so 40, 70, 35
            // becomes 35, 70, 40.
            if (nPlateHeightBy == (int)0 || nPlateHeightBy == (int)2) {//Y_beam=Y_Distance
                for (int j = 0; j < iD; j++) {
                    BoltPattern.IntermedDistRows[j] = TempAr[j];
                }
            } else {//X_column=Y_Distance
                for (int j = iD - 1; j >= 0; j--) {
                    BoltPattern.IntermedDistRows[iD - 1 - j] = TempAr[j];
                }
            }
            // Columns: first edge distance plus left offset, intermediate distances, the centre
            // distance, the mirrored intermediate distances and the second edge distance plus
            // right offset; 2 bolts per side give 5 entries, E1, I, C, I, E2.
            BoltPattern.IntermedDistCols[ik++] = dInput_Horizontal_EdgeDist1 + dLeftOff;
            for (int j = 1; j < nInput_NumberOfBolts / 2; j++) {
                BoltPattern.IntermedDistCols[ik++] = dInput_Horizontal_IntermedDist;
            }
            BoltPattern.IntermedDistCols[ik++] = dInput_Horizontal_CenterDistance;
            for (int j = 1; j < nInput_NumberOfBolts / 2; j++) {
                BoltPattern.IntermedDistCols[ik++] = dInput_Horizontal_IntermedDist;
            }
            BoltPattern.IntermedDistCols[ik++] = dInput_Horizontal_EdgeDist2 + dRightOff;
            // SlottedPart selects the slotted plies (1, 3 or 5 for ply 0; 4 or 5 for ply 1; 2, 3
            // or 5 for ply 2), so 3 slots plies 0 and 2; SlotDirection 0 makes slots horizontal,
            // any other value vertical.
            int SlottedPart = (int)Utils.getJointParameter(m_joint, "SlottedPart", (object)(0));
            int SD = (int)Utils.getJointParameter(m_joint, "SlotDirection", (object)(0));
            double SO = (double)Utils.getJointParameter(m_joint, "SlotOffset", (object)(0.0));
            double SL = (double)Utils.getJointParameter(m_joint, "SlotLength", (object)(2.0 * dBoltStandardDiameter));
            for (int j = 0; j < 3; j++) {
                if ((j == 0 && (SlottedPart == 1 || SlottedPart == 3 || SlottedPart == 5)) ||
                    (j == 1 && (SlottedPart == 4 || SlottedPart == 5)) ||
                    (j == 2 && (SlottedPart == 2 || SlottedPart == 3 || SlottedPart == 5))) {
                    // A slot has SlotLength along its direction, the bolt diameter plus tolerance
                    // across it, and SlotOffset along its direction; unslotted plies get a round
                    // hole of diameter plus tolerance with no offset.
                    if (SD == (int)0) {
                        BoltPattern.Hole.HorizLength[j] = SL;
                        BoltPattern.Hole.VertLength[j] = dBoltDiameter + m_dfHoleTolerance;
                        BoltPattern.Hole.HorizOffset[j] = SO;
                        BoltPattern.Hole.VertOffset[j] = 0.0;
                    } else {
                        BoltPattern.Hole.HorizLength[j] = dBoltDiameter + m_dfHoleTolerance;
                        BoltPattern.Hole.VertLength[j] = SL;
                        BoltPattern.Hole.HorizOffset[j] = 0.0;
                        BoltPattern.Hole.VertOffset[j] = SO;
                    }
                } else {
                    BoltPattern.Hole.HorizLength[j] = dBoltDiameter + m_dfHoleTolerance;
                    BoltPattern.Hole.VertLength[j] = dBoltDiameter + m_dfHoleTolerance;
                    BoltPattern.Hole.HorizOffset[j] = 0.0;
                    BoltPattern.Hole.VertOffset[j] = 0.0;
                }
            }
        }

        /// <summary>
        /// Computes one side's flange and web weld lengths from the plate height, its vertical
        /// position against the secondary beam and that side's cope fields, and stores them in the
        /// side's weld length fields. Callers must fill the cope fields first.
        /// </summary>
        void getWeldLengths4Presize(int nSide) {
            double flangeWeldLength = 0.0;
            double webWeldLength = 0.0;
            double dTopCopeDepth;
            double dTopCopeLength;
            double dBottomCopeDepth;
            double dBottomCopeLength;
            double dPlHeight;
            // Copies the side's cope values and plate height so the formulas below serve both
            // sides.
            if (nSide == 1) {
                dTopCopeDepth = m_dfTopCopeDepth1;
                dTopCopeLength = m_dfTopCopeLength1;
                dBottomCopeDepth = m_dfBottomCopeDepth1;
                dBottomCopeLength = m_dfBottomCopeLength1;
                dPlHeight = m_dfPlateHeight1;
            } else {
                dTopCopeDepth = m_dfTopCopeDepth2;
                dTopCopeLength = m_dfTopCopeLength2;
                dBottomCopeDepth = m_dfBottomCopeDepth2;
                dBottomCopeLength = m_dfBottomCopeLength2;
                dPlHeight = m_dfPlateHeight2;
            }
            //  for one side
            double YInput = 0.0;
            // YInput is the plate's distance from the upper flange as given by the shared helper
            // for this pair of beams; side 2 then adjusts it by the plate-2 layout.
            Utils.getDistPlFromUpperFl_SSEndPLate(m_joint, (IStraightBeam)m_joint.InputObjects[0], (IStraightBeam)m_joint.InputObjects[nSide], ref YInput);
            // LayoutPl2 1 adds Proj1, 2 replaces the value with Proj1, 4 sets it to 0, other modes
            // keep it.
            if (nSide == 2) {
                int nLayoutMode = (int)Utils.getJointParameter(m_joint, "LayoutPl2", (object)0);
                double dDistProjT1 = (double)Utils.getJointParameter(m_joint, "Proj1", (object)(0.0));
                if (nLayoutMode == 1) {
                    YInput += dDistProjT1;
                } else if (nLayoutMode == 2) {
                    YInput = dDistProjT1;
                } else if (nLayoutMode == 4) {
                    YInput = 0.0;
                }
            }
            IBeam Beam1 = (IBeam)m_joint.InputObjects[nSide];
            double dBeamWebThickness = (double)Beam1.getProfType().getGeometricalData(eProfCommonData.eProfGeomtw);
            double dBeamFlangeThickness = (double)Beam1.getProfType().getGeometricalData(eProfCommonData.eProfGeomtf);
            double dBeamHeight = (double)Beam1.getProfType().getGeometricalData(eProfCommonData.eProfGeomd);
            double dBeamWidth = (double)Beam1.getProfType().getGeometricalData(eProfCommonData.eProfGeomW);
            string beamType = Utils.getBeamType(Beam1);
            // 1. Determines if beam is a T and if so determine if there is any flange on the side of the connection
            bool bBeamSideIsFlange = true;
            // For a T profile, decides which side faces the connection by intersecting the body
            // with a line along the beam's mid Z axis; the flag starts true and is cleared for the
            // web side.
            if (beamType == "T") { //  is a T beam
                IVector3d AxisX = Beam1.PhysicalCSMid.ZAxis;
                IPoint3d Origin = Beam1.PhysicalCSMid.Origin;
                DSCGEOMCOMLib.Vector3d BeamAxis = new DSCGEOMCOMLib.Vector3dClass();
                DSCGEOMCOMLib.Line3d Line = new DSCGEOMCOMLib.Line3dClass();
                BeamAxis.Create(0, 0, 1);
                Line.CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)Origin, (DSCGEOMCOMLib.Vector3d)AxisX);
                try {
                    IAstModeler AstperAvm = Beam1.getAstModeler(eBodyContext.eBCINTERNAL);
                    IPoint3dArray IntPoints = AstperAvm.intersectWithLine((ILine3d)Line);
                    Utils.SortPoints(ref IntPoints, (IVector3d)BeamAxis);
                    if (IntPoints.Count > 0) {
                        IPoint3d P1 = IntPoints[0];
                        Utils.SortPoints(ref IntPoints, AxisX);
                        IPoint3d P2 = IntPoints[0];
                        // If the first intersection after sorting along global Z is also the first
                        // after sorting along the beam's own Z axis, the flag is cleared.
                        if ((double)P1.DistanceTo(P2) < 1e-6) {
                            bBeamSideIsFlange = false;  //  T Beam Side Is Web
                        }
                    }
                } catch (Exception) {
                    //  reverse Beam axis examinations
                    bool bReverse = BeamAxis.IsCodirectionalWith((DSCGEOMCOMLib.Vector3d)AxisX);
                    // When the intersection throws, the flag is cleared if the beam's Z axis
                    // points the same way as global Z.
                    if (bReverse) {
                        bBeamSideIsFlange = false;
                    }
                }
            }
            // Open profiles get lengths from the formulas below; any other type falls back to the
            // perimeter of the outer profile polygon.
            if ((beamType == "I" || beamType == "U" || beamType == "T" || beamType == "C")) {
                // && binds tighter than ||, so this branch covers YInput below 0 or strictly
                // between 0 and the web thickness; YInput of exactly 0 or at least the web
                // thickness goes to the final branch.
                if(YInput < 0.0 || YInput > 0.0 && YInput < dBeamWebThickness) {
                    // A plate taller than depth − tw + |YInput| takes the full-web formula: e.g.
                    // depth 300, tw 8 and YInput −5 give 297, so a 400 plate gives a web length of
                    // 300 − 16 = 284 for a non-T profile.
                    if (dPlHeight > dBeamHeight - dBeamWebThickness + Math.Abs(YInput)) {
                        if (beamType != "T") {
                            webWeldLength = webWeldLength + dBeamHeight - 2.0 * dBeamWebThickness;
                        } else {
                            webWeldLength = webWeldLength + dBeamHeight - dBeamWebThickness;
                        }
                        // A top cope (depth and length both positive) shortens the web weld;
                        // without one, non-T profiles and flanged T sides get a flange weld of 2tf
                        // − tw + 2tw = 2tf + tw, e.g. tf 12 and tw 8 give 32.
                        if (dTopCopeDepth > 0.0 && dTopCopeLength > 0.0) {
                            if (beamType != "T" || beamType == "T" && bBeamSideIsFlange != false) {
                                webWeldLength = webWeldLength - dTopCopeDepth + dBeamWebThickness;
                            } else {
                                webWeldLength = webWeldLength - dTopCopeDepth;
                            }
                        } else {
                            if (beamType != "T" || beamType == "T" && bBeamSideIsFlange != false) {
                                flangeWeldLength = flangeWeldLength + 2.0 * dBeamFlangeThickness - dBeamWebThickness + 2.0 * dBeamWebThickness;
                            }
                        }
                        // The bottom end repeats the rule, but for a T profile the tw terms and
                        // the flange weld apply when the flag is false, the reverse of the top
                        // test.
                        if (dBottomCopeDepth > 0.0 && dBottomCopeLength > 0.0) {
                            if (beamType != "T" || beamType == "T" && !bBeamSideIsFlange) {
                                webWeldLength = webWeldLength - dBottomCopeDepth + dBeamWebThickness;
                            } else {
                                webWeldLength = webWeldLength - dBottomCopeDepth;
                            }
                        } else {
                            if (beamType != "T" || beamType == "T" && !bBeamSideIsFlange) {
                                flangeWeldLength = flangeWeldLength + 2.0 * dBeamFlangeThickness - dBeamWebThickness + 2.0 * dBeamWebThickness;
                            }
                        }
                    } else {
                        // A shorter plate welds only its own height less |YInput| and, except for
                        // a T whose flag is false, less the web thickness.
                        if (beamType != "T" || beamType == "T" && bBeamSideIsFlange != false) {
                            webWeldLength = webWeldLength + dPlHeight - Math.Abs(YInput) - dBeamWebThickness;
                        } else {
                            webWeldLength = webWeldLength + dPlHeight - Math.Abs(YInput);
                        }
                        if (dTopCopeDepth > 0.0 && dTopCopeLength > 0.0) {
                            if (beamType != "T" || beamType == "T" && bBeamSideIsFlange != false) {
                                webWeldLength = webWeldLength - dTopCopeDepth + dBeamWebThickness;
                            } else {
                                webWeldLength = webWeldLength - dTopCopeDepth;
                            }
                        } else {
                            if (beamType != "T" || beamType == "T" && bBeamSideIsFlange != false) {
                                flangeWeldLength = flangeWeldLength + 2.0 * dBeamFlangeThickness - dBeamWebThickness + 2.0 * dBeamWebThickness;
                            }
                        }
                        // With a bottom cope the web length is capped at the height between the
                        // copes, e.g. 300 − 40 − 30 = 230.
                        if (dBottomCopeDepth > 0.0 && dBottomCopeLength > 0.0) {
                            //   Bottom offset cope
                            double L3 = dBeamHeight - dTopCopeDepth - dBottomCopeDepth;
                            if (webWeldLength > L3) {
                                webWeldLength = L3;
                            }
                        }
                    }
                } else {
                    // There is a cope at the top of the flange
                    double Perimeter2 = 0.0;
                    // Perimeter2 is depth − YInput, less tw except for a T whose flag is true,
                    // e.g. depth 300, YInput 20 and tw 8 give 272.
                    if (beamType != "T" || beamType == "T" && !bBeamSideIsFlange) {
                        Perimeter2 += dBeamHeight - YInput - dBeamWebThickness;
                    } else {
                        Perimeter2 += dBeamHeight - YInput;
                    }
                    // A plate that fits within Perimeter2 is welded over its height, less the part
                    // of a top cope deeper than YInput: plate 200 with top cope depth 50 and
                    // YInput 20 gives 170.
                    if (dPlHeight <= Perimeter2) {
                        webWeldLength = dPlHeight;
                        if (dTopCopeDepth > 0.0 && dTopCopeLength > 0.0 && dTopCopeDepth > YInput) {
                            webWeldLength = webWeldLength - (dTopCopeDepth - YInput);
                        }
                        if (dBottomCopeDepth > 0.0 && dBottomCopeLength > 0.0) {
                            double L3 = dBeamHeight - dTopCopeDepth - dBottomCopeDepth;
                            if (webWeldLength > L3) {
                                webWeldLength = L3;
                            }
                        }
                    } else {
                        // A longer plate is limited to Perimeter2, with the same top-cope
                        // reduction and bottom-cope cap; without a bottom cope, non-T profiles and
                        // T sides whose flag is false also get a flange weld.
                        webWeldLength = webWeldLength + Perimeter2;
                        if (dTopCopeDepth > 0.0 && dTopCopeLength > 0.0 && dTopCopeDepth > YInput) {
                            webWeldLength = webWeldLength - (dTopCopeDepth - YInput);
                        }
                        if (dBottomCopeDepth > 0.0 && dBottomCopeLength > 0.0) {
                            double L3 = dBeamHeight - dTopCopeDepth - dBottomCopeDepth;
                            if (webWeldLength > L3) {
                                webWeldLength = L3;
                            }
                        } else {
                            if (beamType != "T" || beamType == "T" && !bBeamSideIsFlange) {
                                flangeWeldLength = flangeWeldLength + 2.0 * dBeamFlangeThickness - dBeamWebThickness + 2.0 * dBeamWebThickness;
                            }
                        }
                    }
                }
                // The one-sided web length is doubled before storing, e.g. 170 becomes 340.
                webWeldLength = 2.0 * webWeldLength;
            } else {
                // Other profiles use the perimeter of the outer profile polygon after transforming
                // it by the beam's matrix and its start physical coordinate system; the flange
                // length stays 0.
                IAugPolygon3d BeamAugpolygon = Beam1.getProfType().getOuterAugPolygon(false, 1e-4, false, false);
                IMatrix3d Mat1 = Beam1.getMatSysAsXY2Sys();
                ICS3d Mat2 = Beam1.get_PhysicalCSAt(eBeamEnd.eBeamEndStart);
                IMatrix3d Mat2Matrix = Mat2.Matrix3d;
                BeamAugpolygon.TransformBy(Mat1);
                BeamAugpolygon.TransformBy(Mat2Matrix);
                webWeldLength = (double)BeamAugpolygon.Perimeter;
            }
            // Results overwrite the side's weld length fields on every call.
            if (nSide == 1) {
                m_dfWeldLengthOnFlange1 = flangeWeldLength;
                m_dfWeldLengthOnWeb1 = webWeldLength;
            } else {
                m_dfWeldLengthOnFlange2 = flangeWeldLength;
                m_dfWeldLengthOnWeb2 = webWeldLength;
            }
        }

        /// <summary>
        /// Measures the cope depths and lengths of one side's secondary beam from the modelled body
        /// near its cut end and stores them in the side's cope fields, together with the remaining
        /// web height and plate clearance. Exceptions from the geometry calls propagate; CheckJoint
        /// catches them and falls back on computeCopeData4Presize.
        /// </summary>
        void computeCopeData(int nSide) {
            double dTopCopeDepth = 0.0;
            double dTopCopeLength = 0.0;
            double dBottomCopeDepth = 0.0;
            double dBottomCopeLength = 0.0;
            IBeam StrBeam = (IBeam)m_joint.InputObjects[0];
            IBeam Beam = (IBeam)m_joint.InputObjects[nSide];
            ICS3d CS4Beam1 = null, CS4Beam2 = null, CS1;
            eBeamEnd be1 = default(eBeamEnd), be2 = default(eBeamEnd);
            DSCGEOMCOMLib.plane Plane1 = new DSCGEOMCOMLib.planeClass();
            DSCGEOMCOMLib.plane Plane2 = new DSCGEOMCOMLib.planeClass();
            DSCGEOMCOMLib.plane Plane3 = new DSCGEOMCOMLib.planeClass();
            IVector3d Norm;
            IVector3d AxisXDS, AxisZDSPt, AxisZDS;
            double dSecBeamMinHeight = 0.0;
            Norm = (IVector3d)Beam.PhysicalCSStart.XAxis;
            AxisZDS = (IVector3d)Beam.PhysicalCSStart.XAxis;
            AxisXDS = (IVector3d)Beam.PhysicalCSStart.XAxis;
            CS1 = Beam.PhysicalCSStart;
            // Finds the cut coordinate systems and which beam end meets the main beam; be1 selects
            // the shortening feature below.
            Beam.getCutOuterCS(true, StrBeam, ref CS4Beam1, ref CS4Beam2, ref be1, ref be2, true);
            //      get norm 4 Cope Cs
            for (int i = 0; i < (int)Beam.getFeatures().Count; i++) {
                // Among the beam's features, a shortening at end be1 supplies the plane normal and
                // origin system; if several match, the last one wins.
                if (Beam.getFeatures()[i].Type == eFeatureType.FeatureType_BeamShortening) {
                    if (((IBeamShortening)Beam.getFeatures()[i]).BeamEnd == be1) {
                        //Find CS to get the proper point of origin of the Plane2
                        Norm = ((IBeamShortening)Beam.getFeatures()[i]).Normal;
                        CS1 = ((IBeamShortening)Beam.getFeatures()[i]).cs;
                    }
                }
            }
            // At the finish end the two directions are reversed.
            if (be1 == eBeamEnd.eBeamEndFinish) {
                //  For the beam 2
                AxisZDS.Multiply(-1.0);
                AxisXDS.Multiply(-1.0);
            }
            IPoint3d Org = (IPoint3d)CS1.Origin;
            // AxisXDS is scaled in place by −0.001, moving the plane origin a tiny step along it;
            // later uses read it as a direction, now reversed.
            AxisXDS.Multiply(-0.001); //for infinite plane, to avoid a not find shortening feature
            Org.Add((IVector3d)AxisXDS);
            ((DSCGEOMCOMLib.plane)Plane1).CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)Org, (DSCGEOMCOMLib.Vector3d)Norm);
            ((DSCGEOMCOMLib.plane)Plane2).CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)Beam.PhysicalCSMid.Origin, (DSCGEOMCOMLib.Vector3d)Beam.PhysicalCSMid.XAxis);
            ((DSCGEOMCOMLib.plane)Plane3).CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)Beam.PhysicalCSMid.Origin, (DSCGEOMCOMLib.Vector3d)Beam.PhysicalCSMid.ZAxis);
            // The reference point starts at the beam's mid origin and, for W, C, U and T profiles,
            // is replaced by the point getRefAxisWCS returns for the Y reference axis.
            IPoint3d PtInters = (IPoint3d)Beam.PhysicalCSMid.Origin;
            string beamType = Utils.getBeamType(Beam);
            if (beamType == "W" || beamType == "C" || beamType == "U" || beamType == "T") {
                IVector3d TempBetaDS = null;
                Beam.getRefAxisWCS(eProfRefAxis.eProfRefY, ref PtInters, ref TempBetaDS);
            }
            // Projects the reference point onto the plane near the cut along AxisXDS.
            PtInters.Project((IPlane)Plane1, AxisXDS);
            DSCGEOMCOMLib.Line3d Line1D = new DSCGEOMCOMLib.Line3dClass();
            DSCGEOMCOMLib.Line3d Line2D = new DSCGEOMCOMLib.Line3dClass();
            AxisZDSPt = (IVector3d)Beam.PhysicalCSMid.ZAxis;
            AxisZDSPt.Project((IPlane)Plane1);
            ((DSCGEOMCOMLib.Line3d)Line1D).CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)PtInters, (DSCGEOMCOMLib.Vector3d)AxisZDSPt);
            ((DSCGEOMCOMLib.Line3d)Line2D).CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)Beam.PhysicalCSMid.Origin, (DSCGEOMCOMLib.Vector3d)AxisZDSPt);
            // Two bodies of the same beam, from contexts eBCINTERNALB and eBCINTERNALC, are
            // intersected with lines along the projected Z axis: R1 through the mid origin on the
            // eBCINTERNALC body, R2 through the projected point on the eBCINTERNALB body.
            IAstModeler AstperAvmX2Y3, AstperAvm;
            AstperAvmX2Y3 = Beam.getAstModeler(eBodyContext.eBCINTERNALB);
            AstperAvm = Beam.getAstModeler(eBodyContext.eBCINTERNALC);
            IPoint3dArray IntPointsR1 = AstperAvm.intersectWithLine((ILine3d)Line2D);
            IPoint3dArray IntPointsR2 = AstperAvmX2Y3.intersectWithLine((ILine3d)Line1D);
            // R1's points are brought onto the plane near the cut so both sets lie in the same
            // section.
            for (int i = 0; i < IntPointsR1.Count; i++) {
                IntPointsR1[i].Project((IPlane)Plane1, AxisXDS);
            }
            // Depths are measured only when both lines hit: the top depth is the distance between
            // the first points of the two sets after sorting along AxisZDS, the bottom depth
            // between the last points, each projected onto the plane normal to the beam's mid X
            // axis.
            if (IntPointsR2.Count > 0 && IntPointsR1.Count > 0) {
                // Taken before sorting, from the first and last points in the order returned.
                dSecBeamMinHeight = (double)IntPointsR2[0].DistanceTo(IntPointsR2[IntPointsR2.Count - 1]);
                Utils.SortPoints(ref IntPointsR2, AxisZDS);
                Utils.SortPoints(ref IntPointsR1, AxisZDS);
                AxisZDS = (IVector3d)IntPointsR1[0].Subtract((IPoint3d)IntPointsR2[0]);
                AxisZDS.Project((IPlane)Plane2);
                dTopCopeDepth = AxisZDS.Length;
                AxisZDS = (IVector3d)IntPointsR1[IntPointsR1.Count - 1].Subtract((IPoint3d)IntPointsR2[IntPointsR2.Count - 1]);
                AxisZDS.Project((IPlane)Plane2);
                dBottomCopeDepth = AxisZDS.Length;
            }
            // Lengths: from the first and last R1 points a line along AxisXDS is intersected with
            // the eBCINTERNALB body, and the distance to the first hit after sorting, projected
            // onto the plane normal to the beam's mid Z axis, is the cope length.
            if (IntPointsR1.Count > 0) {
                ((DSCGEOMCOMLib.Line3d)Line1D).CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)IntPointsR1[0], (DSCGEOMCOMLib.Vector3d)AxisXDS);
                IPoint3dArray IntPoints = AstperAvmX2Y3.intersectWithLine((ILine3d)Line1D);
                if (IntPoints.Count > 0) {
                    Utils.SortPoints(ref IntPoints, AxisXDS);
                    AxisZDS = (IVector3d)IntPoints[0].Subtract((IPoint3d)IntPointsR1[0]);
                    AxisZDS.Project((IPlane)Plane3);
                    dTopCopeLength = AxisZDS.Length;
                }
                ((DSCGEOMCOMLib.Line3d)Line1D).CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)IntPointsR1[IntPointsR1.Count - 1], (DSCGEOMCOMLib.Vector3d)AxisXDS);
                IPoint3dArray IntPoints2 = AstperAvmX2Y3.intersectWithLine((ILine3d)Line1D);
                if (IntPoints2.Count > 0) {
                    Utils.SortPoints(ref IntPoints2, AxisXDS);
                    AxisZDS = (IVector3d)IntPoints2[0].Subtract((IPoint3d)IntPointsR1[IntPointsR1.Count - 1]);
                    AxisZDS.Project((IPlane)Plane3);
                    dBottomCopeLength = AxisZDS.Length;
                }
            }
            // When this side's TopDir4CopeIsSameAsZAxis parameter is 0, top and bottom values are
            // swapped; the default 1 keeps them.
            if ((int)Utils.getJointParameter(m_joint, "TopDir4CopeIsSameAsZAxisBeam1", 1) == 0 && nSide == 1 ||
                (int)Utils.getJointParameter(m_joint, "TopDir4CopeIsSameAsZAxisBeam2", 1) == 0 && nSide == 2) {
                //  X_direction is the same as Z_axes of beam
                double dTmp;
                dTmp = dBottomCopeLength;
                dBottomCopeLength = dTopCopeLength;
                dTopCopeLength = dTmp;
                dTmp = dBottomCopeDepth;
                dBottomCopeDepth = dTopCopeDepth;
                dTopCopeDepth = dTmp;
            }
            // Results go to the side's fields; the clearance is read from the side's parameter.
            if (nSide == 1) {
                m_dfTopCopeDepth1 = dTopCopeDepth;
                m_dfTopCopeLength1 = dTopCopeLength;
                m_dfBottomCopeDepth1 = dBottomCopeDepth;
                m_dfBottomCopeLength1 = dBottomCopeLength;
                dSecBeamMinHeight1 = dSecBeamMinHeight;
                m_dfPlateClearance1 = (double)Utils.getJointParameter(m_joint, "PlateClearance1", 0.0);
            } else {
                m_dfTopCopeDepth2 = dTopCopeDepth;
                m_dfTopCopeLength2 = dTopCopeLength;
                m_dfBottomCopeDepth2 = dBottomCopeDepth;
                m_dfBottomCopeLength2 = dBottomCopeLength;
                dSecBeamMinHeight2 = dSecBeamMinHeight;
                m_dfPlateClearance2 = (double)Utils.getJointParameter(m_joint, "PlateClearance2", 0.0);
            }
        }

        /// <summary>
        /// Estimates one side's cope sizes from joint parameters instead of geometry: lengths and
        /// depths are adjusted by the main beam size and plate clearance according to the setting
        /// parameters, cleared when the cope is switched off or its flag is neither 0 nor 1, and
        /// clamped at 0.
        /// </summary>
        void computeCopeData4Presize(int nSide) {
            IBeam MainBeam = (IBeam)m_joint.InputObjects[0];
            IBeam SecBeam = (IBeam)m_joint.InputObjects[nSide];
            double dFlangeThicknessB = MainBeam.getProfType().getGeometricalData(eProfCommonData.eProfGeomtf);
            double dProfWidthB = MainBeam.getProfType().getGeometricalData(eProfCommonData.eProfGeomW);
            double dWebThicknessB = MainBeam.getProfType().getGeometricalData(eProfCommonData.eProfGeomtw);
            double dProfHeightB = MainBeam.getProfType().getGeometricalData(eProfCommonData.eProfGeomd);
            // Clearance is the plate clearance plus the plate thickness, as in the coped-web
            // check.
            double dClearance;
            if (nSide == 1) {
                dClearance = (double)Utils.getJointParameter(m_joint, "PlateClearance1", 0.0);
                dClearance += m_dfPlateThickness1;
            } else {
                dClearance = (double)Utils.getJointParameter(m_joint, "PlateClearance2", 0.0);
                dClearance += m_dfPlateThickness2;
            }
            double dFlangeThicknessOB = SecBeam.getProfType().getGeometricalData(eProfCommonData.eProfGeomtf);
            double dRootRadiusOB = SecBeam.getProfType().getGeometricalData(eProfCommonData.eProfGeomr);
            double dProfHeightOB = SecBeam.getProfType().getGeometricalData(eProfCommonData.eProfGeomd);
            // Data retrieval
            double XgTopCopeDepth, XgTopCopeLength, XgBottomCopeDepth, XgBottomCopeLength;
            int TopCopeSettingHoriz, TopCopeSettingVert, BottomCopeSettingHoriz, BottomCopeSettingVert;
            int TopCope, BottomCope;
            if (nSide == 1) {
                TopCope = (int)Utils.getJointParameter(m_joint, "TopCope1", 0);
                BottomCope = (int)Utils.getJointParameter(m_joint, "BottomCope1", 0);
                XgTopCopeLength = (double)Utils.getJointParameter(m_joint, "TopCopeLength1", (object)5.0);
                XgTopCopeDepth = (double)Utils.getJointParameter(m_joint, "TopCopeDepth1", (object)10.0);
                XgBottomCopeLength = (double)Utils.getJointParameter(m_joint, "BottomCopeLength1", (object)5.0);
                XgBottomCopeDepth = (double)Utils.getJointParameter(m_joint, "BottomCopeDepth1", (object)10.0);
                TopCopeSettingHoriz = (int)Utils.getJointParameter(m_joint, "TopCopeSettingHoriz1", (object)1);
                TopCopeSettingVert = (int)Utils.getJointParameter(m_joint, "TopCopeSettingVert1", (object)1);
                BottomCopeSettingHoriz = (int)Utils.getJointParameter(m_joint, "BottomCopeSettingHoriz1", (object)1);
                BottomCopeSettingVert = (int) Utils.getJointParameter(m_joint, "BottomCopeSettingVert1", (object)1);
            } else {
                TopCope = (int)Utils.getJointParameter(m_joint, "TopCope2", 0);
                BottomCope = (int)Utils.getJointParameter(m_joint, "BottomCope2", 0);
                XgTopCopeLength = (double)Utils.getJointParameter(m_joint, "TopCopeLength2", (object)5.0);
                XgTopCopeDepth = (double)Utils.getJointParameter(m_joint, "TopCopeDepth2", (object)10.0);
                XgBottomCopeLength = (double)Utils.getJointParameter(m_joint, "BottomCopeLength2", (object)5.0);
                XgBottomCopeDepth = (double)Utils.getJointParameter(m_joint, "BottomCopeDepth2", (object)10.0);
                TopCopeSettingHoriz = (int)Utils.getJointParameter(m_joint, "TopCopeSettingHoriz2", (object)1);
                TopCopeSettingVert = (int)Utils.getJointParameter(m_joint, "TopCopeSettingVert2", (object)1);
                BottomCopeSettingHoriz = (int)Utils.getJointParameter(m_joint, "BottomCopeSettingHoriz2", (object)1);
                BottomCopeSettingVert = (int)Utils.getJointParameter(m_joint, "BottomCopeSettingVert2", (object)1);
            }
            // Rotation flags of the main beam against the secondary beam and of the secondary beam
            // against the main; vertical settings apply only when both are true.
            bool bBetaAlpha;
            Utils.isMainBeamRotated(MainBeam, SecBeam, out bBetaAlpha, true);
            bool bBetaBeta;
            Utils.isMainBeamRotated(SecBeam, MainBeam, out bBetaBeta, true);
            // Horizontal setting 1 adds (W − tw) / 2 of the main beam less the clearance, 2
            // subtracts tw / 2 plus the clearance, 0 leaves the length. E.g. length 5, W 200, tw
            // 10 and clearance 12 with setting 1 give 5 + 95 − 12 = 88.
            switch (TopCopeSettingHoriz) {
                case 0:
                    //                  nothing to work here
                    break;
                case 1:
                    XgTopCopeLength += (dProfWidthB - dWebThicknessB) / 2.0 - dClearance;
                    break;
                case 2:
                    XgTopCopeLength -= dWebThicknessB / 2.0 + dClearance;
                    break;
            }
            ////Bottom Cope only the in the Horizontal
            switch (BottomCopeSettingHoriz) {
                case 0:
                    //                  nothing to work here
                    break;
                case 1:
                    XgBottomCopeLength += (dProfWidthB - dWebThicknessB) / 2.0 - dClearance;
                    break;
                case 2:
                    XgBottomCopeLength -= dWebThicknessB / 2.0 + dClearance;
                    break;
            }
            // Vertical setting 0 subtracts half the depth difference, 1 also adds the main flange
            // thickness, 3 replaces the depth by the secondary flange thickness plus root radius,
            // other values leave it. E.g. depths 400 and 300, tf 15, depth 10 and setting 1 give
            // 10 − 50 + 15 = −25, later clamped to 0.
            if (bBetaAlpha && bBetaBeta) {
                double A = 0.0;
                switch (TopCopeSettingVert) {
                    case 0:
                        XgTopCopeDepth += -(dProfHeightB - dProfHeightOB) / 2.0 - A;
                        break;
                    case 1:
                        XgTopCopeDepth += -(dProfHeightB - dProfHeightOB) / 2.0 + dFlangeThicknessB - A;
                        break;
                    case 3:
                        XgTopCopeDepth = dFlangeThicknessOB + dRootRadiusOB;
                        break;
                }
            }
            if (bBetaAlpha && bBetaBeta) {
                double A = 0.0;
                switch (BottomCopeSettingVert) {
                    case 0:
                        XgBottomCopeDepth += -(dProfHeightB - dProfHeightOB) / 2.0 - A;
                        break;
                    case 1:
                        XgBottomCopeDepth += -(dProfHeightB - dProfHeightOB) / 2.0 + dFlangeThicknessB - A;
                        break;
                    case 3:
                        XgBottomCopeDepth = dFlangeThicknessOB + dRootRadiusOB;
                        break;
                }
            }
            // A cope flag of 0 clears that cope only when the beams are not both rotated; when
            // both flags are true the values stay.
            if (!bBetaAlpha || (bBetaAlpha && !bBetaBeta)) {
                if (TopCope == 0) {
                    XgTopCopeDepth = 0.0;
                    XgTopCopeLength = 0.0;
                }
                if (BottomCope == 0) {
                    XgBottomCopeDepth = 0.0;
                    XgBottomCopeLength = 0.0;
                }
            }
            //Change the values
            if (TopCope != 0 && TopCope != 1) {
                // Flags other than 0 and 1 always clear the cope.
                XgTopCopeDepth = 0.0;
                XgTopCopeLength = 0.0;
            }
            if (BottomCope != 0 && BottomCope != 1) {
                XgBottomCopeDepth = 0.0;
                XgBottomCopeLength = 0.0;
            }
            // Negative results from the adjustments are clamped to 0.
            if (XgTopCopeLength < 0.0) {
                XgTopCopeLength = 0.0;
            }
            if (XgTopCopeDepth < 0.0) {
                XgTopCopeDepth = 0.0;
            }
            if (XgBottomCopeLength < 0.0) {
                XgBottomCopeLength = 0.0;
            }
            if (XgBottomCopeDepth < 0.0) {
                XgBottomCopeDepth = 0.0;
            }
            //data storage from local to general variable (main primary or secondary beam)
            if (nSide == 1) {
                m_dfTopCopeDepth1 = XgTopCopeDepth;
                m_dfBottomCopeDepth1 = XgBottomCopeDepth;
                m_dfTopCopeLength1 = XgTopCopeLength;
                m_dfBottomCopeLength1 = XgBottomCopeLength;
            } else {
                m_dfTopCopeDepth2 = XgTopCopeDepth;
                m_dfBottomCopeDepth2 = XgBottomCopeDepth;
                m_dfTopCopeLength2 = XgTopCopeLength;
                m_dfBottomCopeLength2 = XgBottomCopeLength;
            }
        }

        /// <summary>
        /// Returns the distance from the main beam to the start of the bolt rows, measured on the
        /// body geometry or, when that throws, estimated from profile sizes, then adjusted by the
        /// layout mode and layout distance. The bolt checks use it as the top offset of the main
        /// beam ply.
        /// </summary>
        double getBoltRowsStartDistOffsetToMainBeam() {
            double dOutput = 0.0;
            int nSide = 1;
            // Layout 1 or 4 measures against side 2's beam; any other layout against side 1's.
            int nLayoutMode = (int)Utils.getJointParameter(m_joint, "Layout", 0);
            if (nLayoutMode == 1 || nLayoutMode == 4) {
                nSide = 2;
            }
            DSCGEOMCOMLib.Vector3d ZAxis0 = new DSCGEOMCOMLib.Vector3dClass();
            ZAxis0.Create(0, 0, 1);
            IVector3d Z, Y, X6;
            // determine if the main beam is rotated
            bool bRotatedBeam;
            // The main beam's Z and Y axes swap roles depending on whether it is rotated against
            // the measured beam.
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[nSide], out bRotatedBeam, true);
            if (bRotatedBeam) {
                Z = ((IBeam)m_joint.InputObjects[0]).PhysicalCSMid.ZAxis;
                Y = ((IBeam)m_joint.InputObjects[0]).PhysicalCSMid.YAxis;
            } else {
                Z = ((IBeam)m_joint.InputObjects[0]).PhysicalCSMid.YAxis;
                Y = ((IBeam)m_joint.InputObjects[0]).PhysicalCSMid.ZAxis;
            }
            X6 = ((IBeam)m_joint.InputObjects[nSide]).PhysicalCSMid.XAxis;
            double res = (double)X6.GetAngle((IVector3d)ZAxis0);
            // A secondary beam whose X axis makes an angle within 1e-4 of π with global +Z gives 0
            // at once.
            if ((Math.PI - res) < 1.0e-4) {
                return 0.0;
            }
            DSCGEOMCOMLib.Line3d Line = new DSCGEOMCOMLib.Line3dClass();
            IAstModeler AstperAvm6 = ((IBeam)m_joint.InputObjects[0]).getAstModeler(eBodyContext.eBCINTERNAL);
            IAstModeler AstperAvm2 = ((IBeam)m_joint.InputObjects[nSide]).getAstModeler(eBodyContext.eBCINTERNAL);
            IPoint3d PMainBeam = ((IBeam)m_joint.InputObjects[nSide]).PhysicalCSMid.Origin;
            // Geometric route: hit the main beam along the secondary axis, then search along Y for
            // the secondary body and along Z for the main body, and measure between these points
            // across the secondary axis.
            try {
                ((DSCGEOMCOMLib.Line3d)Line).CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)PMainBeam, (DSCGEOMCOMLib.Vector3d)((IBeam)m_joint.InputObjects[nSide]).PhysicalCSMid.XAxis);
                IPoint3dArray IntPoints6 = AstperAvm6.intersectWithLine((ILine3d)Line);
                IPoint3d FirstPInt = IntPoints6[0];
                ((DSCGEOMCOMLib.Line3d)Line).CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)FirstPInt, (DSCGEOMCOMLib.Vector3d)Y);
                IPoint3dArray IntPoints2 = AstperAvm2.intersectWithLine((ILine3d)Line);
                Utils.SortPoints(ref IntPoints2, (IVector3d)ZAxis0);
                if (IntPoints2.Count > 0) {
                    IPoint3d P2 = IntPoints2[0];
                    ((DSCGEOMCOMLib.Line3d)Line).CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)FirstPInt, (DSCGEOMCOMLib.Vector3d)Z);
                    IPoint3dArray IntPoints = AstperAvm6.intersectWithLine((ILine3d)Line);
                    Utils.SortPoints(ref IntPoints, (IVector3d)ZAxis0);
                    IPoint3d P1 = IntPoints[0];
                    DSCGEOMCOMLib.plane Plane3 = new DSCGEOMCOMLib.planeClass();
                    ((DSCGEOMCOMLib.plane)Plane3).CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)P1, (DSCGEOMCOMLib.Vector3d)X6);
                    P2.Project((IPlane)Plane3, X6);
                    // P2 is projected along X6 onto the plane through P1 normal to X6 before the
                    // distance is taken, so only the offset across the secondary axis counts.
                    dOutput = (double)P2.DistanceTo(P1);
                }
            } catch(Exception) {
                // Fallback estimate: the cut coordinate system gives a plane through the main
                // beam, the secondary axis line meets it, and half the depth or width of each beam
                // along Z gives candidate edge points, of which the first after sorting along
                // global Z is used.
                IBeam Beam6 = (IBeam)m_joint.InputObjects[0];
                IBeam Beam2 = (IBeam)m_joint.InputObjects[nSide];
                ICS3d CS4Beam6 = null, CS4Beam2 = null;
                eBeamEnd be6 = default(eBeamEnd), be2 = default(eBeamEnd);
                Beam2.getCutOuterCS(true, Beam6, ref CS4Beam6, ref CS4Beam2, ref be6, ref be2, true);
                IPoint3d ModelOrigin = CS4Beam6.Origin;
                IPlane ModelPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
                ModelPlane.CreateFromPointAndNormal(ModelOrigin, X6);
                IPoint3d TestModelOrigin = ((IBeam)m_joint.InputObjects[nSide]).PhysicalCSMid.Origin;
                Line = new DSCGEOMCOMLib.Line3dClass();
                ((DSCGEOMCOMLib.Line3d)Line).CreateFromVectorAndPoint((DSCGEOMCOMLib.Point3d)TestModelOrigin, (DSCGEOMCOMLib.Vector3d)((IBeam)m_joint.InputObjects[nSide]).PhysicalCSMid.XAxis);
                IPoint3d ModelPoint = null;
                ModelPlane.intersectWithLine((ILine3d)Line, ref ModelPoint);
                bool bRotatedBeam2;
                Utils.isMainBeamRotated(Beam2, Beam6, out bRotatedBeam2, true);
                double ModelDim;
                // A rotated secondary beam uses its depth, otherwise its width; the main beam
                // below does the same with its own rotation flag.
                if (bRotatedBeam2) {
                    ModelDim = Beam2.getProfType().getGeometricalData(eProfCommonData.eProfGeomd);
                } else {
                    ModelDim = Beam2.getProfType().getGeometricalData(eProfCommonData.eProfGeomW);
                }
                IPoint3d PCSOrigin = Beam2.PhysicalCSMid.Origin;
                IPoint3d POrigin = Beam2.PhysicalCSMid.Origin;
                IVector3d V = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
                V.setFrom(Z);
                V.Normalize();
                V.Multiply(ModelDim / 2.0);
                PCSOrigin.Add(V);
                V.Multiply(-1);
                POrigin.Add(V);
                //Find the nearest IPoint
                IPoint3dArray ptA = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
                ptA.Add(PCSOrigin);
                ptA.Add(POrigin);
                Utils.SortPoints(ref ptA, (IVector3d)ZAxis0);
                IPoint3d FirstPoint = ptA[0];
                IPoint3d BeamStartPoint = Beam6.PhysicalCSMid.Origin;
                IPoint3d BeamEndPoint = Beam6.PhysicalCSMid.Origin;
                double Dim;
                if (bRotatedBeam) {
                    Dim = Beam6.getProfType().getGeometricalData(eProfCommonData.eProfGeomd);
                } else {
                    Dim = Beam6.getProfType().getGeometricalData(eProfCommonData.eProfGeomW);
                }
                // V still holds Z scaled and negated from above, so it is renormalized before
                // being scaled to the main beam's half-dimension.
                V.Normalize();
                V.Multiply(Dim / 2.0);
                BeamStartPoint.Add(V);
                V.Multiply(-1);
                BeamEndPoint.Add(V);
                //Find the nearest point
                IPoint3dArray BeamptA = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
                BeamptA.Add(BeamStartPoint);
                BeamptA.Add(BeamEndPoint);
                Utils.SortPoints(ref BeamptA, (IVector3d)ZAxis0);
                IPoint3d NearestBeamPoint = BeamptA[0];
                //Compute The plane intersect by the closest beam point
                DSCGEOMCOMLib.plane beamPlane = new DSCGEOMCOMLib.planeClass();
                // Projecting the intersection onto a plane through the chosen main beam point,
                // then projecting the secondary edge point along X6, gives the fallback distance.
                beamPlane.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)NearestBeamPoint, (DSCGEOMCOMLib.Vector3d)((IBeam)m_joint.InputObjects[0]).PhysicalCSMid.XAxis);
                //projec current point on the plane
                IPoint3d ToProject = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                ToProject.setFrom(ModelPoint);
                ToProject.orthoProject((IPlane)beamPlane);
                //Create a Plane with the current point and the beam normal
                DSCGEOMCOMLib.plane FinalPlane = new DSCGEOMCOMLib.planeClass();
                FinalPlane.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)ToProject, (DSCGEOMCOMLib.Vector3d)X6);
                //Created vector to find the distance
                FirstPoint.Project((IPlane)FinalPlane, X6);
                dOutput = (double)FirstPoint.DistanceTo(ToProject);
            }
            // PlateHeightBy and LayoutDist (default −30) adjust the measured distance below.
            int LayoutPlateMode = (int)Utils.getJointParameter(m_joint, "PlateHeightBy", (object)(0));
            double dLayoutDist = (double)Utils.getJointParameter(m_joint, "LayoutDist", (object)(-30.0));
            // check mode by Y_beam or X_column
            if (nLayoutMode == 3 || nLayoutMode == 4) {
                // Layouts 3 and 4 measure LayoutDist from the edge distance: EdgeDistance 35 and
                // LayoutDist −30 give 65.
                double dEdgeDistance = (double)Utils.getJointParameter(m_joint, "EdgeDistance", Utils.roundValueUp((double)Utils.getDefaultDBL("C0_MinEdgeDistanceHoles") *
                    (double)Utils.getDefaultDBL("C401_Diameter"), 5));
                dLayoutDist = dEdgeDistance - dLayoutDist;
            }
            // Outside layout 2, PlateHeightBy 0 or 2 subtracts the layout distance, e.g. measured
            // 50 with −30 gives 80; other values add the beam depth minus (plate height − layout
            // distance).
            if (nLayoutMode != 2) {//not Main End Plate
                if (LayoutPlateMode == 0 || LayoutPlateMode == 2) {
                    return dOutput - dLayoutDist;
                } else {
                    double dMainBeamDY = (double)((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.eProfGeomd);
                    double Offset = 0.0;
                    if (nSide == 1) {
                        Offset = dMainBeamDY - (m_dfPlateHeight1 - dLayoutDist);
                    } else {
                        Offset = dMainBeamDY - (m_dfPlateHeight2 - dLayoutDist);
                    }
                    return dOutput + Offset;
                }
            } else {//Main End Plate
                // Layout 2 offsets by half the difference between side 1's beam depth and the bolt
                // span: plate height 210, EndDistance 35 and LayoutDist −30 give a span of 205,
                // depth 300 gives (300 − 205) / 2 = 47.5, and PlateHeightBy 0 or 2 subtracts −30
                // for 77.5 added to the measured distance.
                double dEndDistance = (double)Utils.getJointParameter(m_joint, "EndDistance", Utils.roundValueUp((double)Utils.getDefaultDBL("C0_MinEdgeDistanceHoles") *
                    (double)Utils.getDefaultDBL("C401_Diameter"), 5));
                double dMainBeamDYCol = 0.0;
                dMainBeamDYCol = m_dfPlateHeight1 - dEndDistance - dLayoutDist;
                double dMainBeamDYColBO = (double)((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfGeomd);
                double Offset = (dMainBeamDYColBO - dMainBeamDYCol) / 2.0;
                if (LayoutPlateMode == 0 || LayoutPlateMode == 2) {
                    Offset -= dLayoutDist;
                } else {
                    Offset -= dEndDistance;
                }
                return dOutput + Offset;
            }
        }

        /// <summary>
        /// Sets both plate widths for presizing. PlateLayout 0 uses the Width parameter, 1 the
        /// secondary beam width plus both edge distances, anything else the bolt spread plus both
        /// edge distances, e.g. 35 + 35 + 75 + 2 × (2 − 1) × 70 = 285 for two bolts per side.
        /// </summary>
        void computePlateWidth4Presize() {
            m_dfPlateWidth1 = 0.0;
            m_dfPlateWidth2 = 0.0;
            double dStandardDiameter = Utils.getDefaultDBL("C401_Diameter");
            double dMinEdgeDistance = Utils.roundValueUp((double)Utils.getDefaultDBL("C0_MinEdgeDistanceHoles") * dStandardDiameter, 5);
            double dMinInterDistance = Utils.roundValueUp((double)Utils.getDefaultDBL("C0_MinIntermedDistanceHoles") * dStandardDiameter, 5);
            int nPlateLayout = (int)Utils.getJointParameter(m_joint, "PlateLayout", (object)2);
            double dInput_Width = (double)Utils.getJointParameter(m_joint, "Width", (object)100.0);
            double dInput_Horizontal_CenterDistance = (double)Utils.getJointParameter(m_joint, "CenterDistance", (object)75.0);
            int nInput_NumberOfBoltsPerSide = (int)Utils.getJointParameter(m_joint, "NoBoltsPerSide", (object)1);
            dMinInterDistance = (double)Utils.getJointParameter(m_joint, "IntermedDist", (object)dMinInterDistance);
            double dInput_Horizontal_EdgeDist1 = (double)Utils.getJointParameter(m_joint, "EdgeDist1", (object)dMinEdgeDistance);
            double dInput_Horizontal_EdgeDist2 = (double)Utils.getJointParameter(m_joint, "EdgeDist2", (object)dMinEdgeDistance);
            switch (nPlateLayout) {
                case 0:
                    m_dfPlateWidth1 = dInput_Width;
                    break;
                case 1:
                    m_dfPlateWidth1 = dInput_Horizontal_EdgeDist1 + dInput_Horizontal_EdgeDist2 +
                        ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.eProfGeomW);
                    break;
                default:
                    m_dfPlateWidth1 = dInput_Horizontal_EdgeDist1 + dInput_Horizontal_EdgeDist2 + dInput_Horizontal_CenterDistance +
                        2 * (nInput_NumberOfBoltsPerSide - 1) * dMinInterDistance;
                    break;
            }
            // LayoutPl2 0 copies plate 1, 3 or 4 take WidthPl2, 1 takes plate 1 less Proj3 and
            // Proj4, other values take side 2's beam width less those projections.
            int nLayoutMode = (int)Utils.getJointParameter(m_joint, "LayoutPl2", (object)0);
            if (nLayoutMode == 0) {
                m_dfPlateWidth2 = m_dfPlateWidth1;
            } else if (nLayoutMode == 3 || nLayoutMode == 4) {
                m_dfPlateWidth2 = (double)Utils.getJointParameter(m_joint, "WidthPl2", (object)200.0);
            } else if (nLayoutMode == 1) {
                m_dfPlateWidth2 = m_dfPlateWidth1;
                double dDist3 = (double)Utils.getJointParameter(m_joint, "Proj3", (object)(0.0));
                double dDist4 = (double)Utils.getJointParameter(m_joint, "Proj4", (object)(0.0));
                m_dfPlateWidth2 = m_dfPlateWidth2 - (dDist3 + dDist4);
            } else {
                m_dfPlateWidth2 = ((IBeam)m_joint.InputObjects[2]).getProfType().getGeometricalData(eProfCommonData.eProfGeomW);
                double dDist3 = (double)Utils.getJointParameter(m_joint, "Proj3", (object)(0.0));
                double dDist4 = (double)Utils.getJointParameter(m_joint, "Proj4", (object)(0.0));
                m_dfPlateWidth2 = m_dfPlateWidth2 - (dDist3 + dDist4);
            }
        }

        /// <summary>
        /// Sets both plate heights for presizing from the bolt groups and layout. PlateHeightBy 2
        /// or 3 takes the PlateHeight parameter for plate 1 and returns at once, leaving plate 2 at
        /// 0.
        /// </summary>
        void computePlateHeight4Presize() {
            m_dfPlateHeight1 = 0.0;
            m_dfPlateHeight2 = 0.0;
            if ((int)Utils.getJointParameter(m_joint, "PlateHeightBy", (object)(0)) == 2 ||
                (int)Utils.getJointParameter(m_joint, "PlateHeightBy", (object)(0)) == 3) {
                m_dfPlateHeight1 = (double)Utils.getJointParameter(m_joint, "PlateHeight", (object)100.0);
                return;
            }
            // Defaults here: the intermediate distance passes through Utils.roundValueUp, the edge
            // distance does not.
            double dStandardDiameter = Utils.getDefaultDBL("C401_Diameter");
            double dMinInterDistance = (double)Utils.getDefaultDBL("C0_MinIntermedDistanceHoles");
            double dMinEdgeDistance = Utils.getDefaultDBL("C0_MinEdgeDistanceHoles") * Utils.getDefaultDBL("C401_Diameter");
            dMinInterDistance *= dStandardDiameter;
            dMinInterDistance = Utils.roundValueUp(dMinInterDistance, 5);
            int nPlateHeightBy = (int)Utils.getJointParameter(m_joint, "PlateHeightBy", (object)(0));
            int nLayoutMode = (int) Utils.getJointParameter(m_joint, "Layout", (object)0);
            double dLayoutDist = (double) Utils.getJointParameter(m_joint, "LayoutDist", (object)(-30.0));
            double dInput_Height = (double)Utils.getJointParameter(m_joint, "PlateHeight", (object)(100.0));
            int nNoBoltsGr1 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr1", (object)2);
            int nNoBoltsGr2 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr2", (object)0);
            int nNoBoltsGr3 = (int)Utils.getJointParameter(m_joint, "NoBoltsGr3", (object)0);
            double dEdgeDistance = (double)Utils.getJointParameter(m_joint, "EdgeDistance", (object)dMinEdgeDistance);
            double dDist2FirstGr = (double)Utils.getJointParameter(m_joint, "Dist2FirstGr", (object)(30.0));
            double dDist2SecGr = (double)Utils.getJointParameter(m_joint, "Dist2SecGr", (object)(30.0));
            double dSpacingGr1 = (double)Utils.getJointParameter(m_joint, "SpacingGr1", 2.0 * (double)dMinInterDistance);
            double dSpacingGr2 = (double)Utils.getJointParameter(m_joint, "SpacingGr2", dMinInterDistance);
            double dSpacingGr3 = (double)Utils.getJointParameter(m_joint, "SpacingGr3", dMinInterDistance);
            double dEndDistance = (double)Utils.getJointParameter(m_joint, "EndDistance", (object)(dMinEdgeDistance));
            // Layouts 0, 1, 3 and 4 sum each non-empty group's lead distance and spacings plus
            // EndDistance, e.g. one group of 3 rows with EdgeDistance 35, spacing 70 and
            // EndDistance 35 gives 35 + 140 + 35 = 210.
            if (nLayoutMode == 0 || nLayoutMode == 1 || nLayoutMode == 3 || nLayoutMode == 4) {
                if (nNoBoltsGr1 != 0) {
                    m_dfPlateHeight1 = m_dfPlateHeight1 + (double)(dEdgeDistance + (nNoBoltsGr1 - 1) * dSpacingGr1);
                }
                if (nNoBoltsGr2 != 0) {
                    m_dfPlateHeight1 = m_dfPlateHeight1 + (double)(dDist2FirstGr + (nNoBoltsGr2 - 1) * dSpacingGr2);
                }
                if (nNoBoltsGr3 != 0) {
                    m_dfPlateHeight1 = m_dfPlateHeight1 + (double)(dDist2SecGr + (nNoBoltsGr3 - 1) * dSpacingGr3);
                }
                m_dfPlateHeight1 = m_dfPlateHeight1 + (double)dEndDistance;
            } else if (nLayoutMode == 2) {
                m_dfPlateHeight1 = m_dfPlateHeight1 + (double)dLayoutDist;
                if (nNoBoltsGr1 != 0) {
                    m_dfPlateHeight1 = m_dfPlateHeight1 + (double)((nNoBoltsGr1 - 1) * dSpacingGr1);
                }
                if (nNoBoltsGr2 != 0 && nNoBoltsGr1 != 0) {
                    m_dfPlateHeight1 = m_dfPlateHeight1 + (double)(dDist2FirstGr + (nNoBoltsGr2 - 1) * dSpacingGr2);
                } else if (nNoBoltsGr2 != 0 && nNoBoltsGr1 == 0) {
                    m_dfPlateHeight1 = m_dfPlateHeight1 + (double)((nNoBoltsGr2 - 1) * dSpacingGr2);
                }
                if (nNoBoltsGr3 != 0) {
                    if (nNoBoltsGr1 != 0 || nNoBoltsGr2 != 0) {
                        m_dfPlateHeight1 = m_dfPlateHeight1 + (double)(dDist2SecGr + (nNoBoltsGr3 - 1) * dSpacingGr3);
                    } else {
                        m_dfPlateHeight1 = m_dfPlateHeight1 + (double)((nNoBoltsGr3 - 1) * dSpacingGr3);
                    }
                }
                m_dfPlateHeight1 = m_dfPlateHeight1 + (double)dEndDistance;
            }
            // Plate 2 by LayoutPl2: 0 copies plate 1, 3 or 4 take HeightPl2, 1 takes plate 1 less
            // Proj1 and Proj2, other values take side 2's beam depth less those.
            int nLayoutMode2Plate = (int)Utils.getJointParameter(m_joint, "LayoutPl2", (object)0);
            if (nLayoutMode2Plate == 0) {
                m_dfPlateHeight2 = m_dfPlateHeight1;
            } else if (nLayoutMode2Plate == 3 || nLayoutMode2Plate == 4) {
                m_dfPlateHeight2 = (double)Utils.getJointParameter(m_joint, "HeightPl2", (object)(300.0));
            } else if (nLayoutMode2Plate == 1) {
                double dDist1 = (double)Utils.getJointParameter(m_joint, "Proj1", (object)(0.0));
                double dDist2 = (double)Utils.getJointParameter(m_joint, "Proj2", (object)(0.0));
                m_dfPlateHeight2 = m_dfPlateHeight1 - dDist1 - dDist2;
            } else {
                double dDist1 = (double)Utils.getJointParameter(m_joint, "Proj1", (object)(0.0));
                double dDist2 = (double)Utils.getJointParameter(m_joint, "Proj2", (object)(0.0));
                m_dfPlateHeight2 = ((IBeam)m_joint.InputObjects[2]).getProfType().getGeometricalData(eProfCommonData.eProfGeomd);
                m_dfPlateHeight2 = m_dfPlateHeight2 - dDist1 - dDist2;
            }
            // Layouts 1 and 4 swap the two heights, the same layouts for which
            // getBoltRowsStartDistOffsetToMainBeam measures side 2.
            if (nLayoutMode == 1 || nLayoutMode == 4) {
                double dTemp = m_dfPlateHeight1;
                m_dfPlateHeight1 = m_dfPlateHeight2;
                m_dfPlateHeight2 = dTemp;
            }
        }

        /// <summary>
        /// Returns how far plate 2's bolt edges sit from plate 1's, by LayoutPl2: 0 all zero, 1 the
        /// negated projections, 2 and 3 from plate size differences, edge distances or OffsetPl2,
        /// other values also from the plate's distance to the upper flange. Plate sizes are read
        /// from the fields, so they must be computed before this is called.
        /// </summary>
        void computePlate2OffsetAccordingToPlate1(out double dTopOff, out double dBottomOff, out double dLeftOff, out double dRightOff) {
            dTopOff = 0.0;
            dBottomOff = 0.0;
            dLeftOff = 0.0;
            dRightOff = 0.0;
            int nLayoutPlate2Mode = (int)Utils.getJointParameter(m_joint, "LayoutPl2", (object)0);
            if (nLayoutPlate2Mode == 0) {
                return;
            }
            double dDimDyPl2 = (double)Utils.getJointParameter(m_joint, "HeightPl2", (object)(300.0));
            double dDimDzPl2 = (double)Utils.getJointParameter(m_joint, "WidthPl2", (object)(200.0));
            double dOffsetPl2 = (double)Utils.getJointParameter(m_joint, "OffsetPl2", (object)(0.0));
            double dProjDyPl1 = (double)Utils.getJointParameter(m_joint, "Proj1", (object)(0.0));
            double dProjDyPl2 = (double)Utils.getJointParameter(m_joint, "Proj2", (object)(0.0));
            double dProjDzPl1 = (double)Utils.getJointParameter(m_joint, "Proj3", (object)(0.0));
            double dProjDzPl2 = (double)Utils.getJointParameter(m_joint, "Proj4", (object)(0.0));
            // Mode 1, e.g. Proj1 10 gives a top offset of −10.
            if (nLayoutPlate2Mode == 1) {
                dTopOff = -dProjDyPl1;
                dBottomOff = -dProjDyPl2;
                dLeftOff = -dProjDzPl1;
                dRightOff = -dProjDzPl2;
                return;
            }
            double dYUppderFlange = 0.0;
            // Mode 2 splits the width difference evenly and shifts it by the edge distance
            // difference, e.g. widths 260 and 200 with edge distances 35 and 45 give left 30 − 10
            // = 20 and right 30 + 10 = 40.
            if (nLayoutPlate2Mode == 2) {
                dYUppderFlange = 0.0;
                Utils.getDistPlFromUpperFl_SSEndPLate(m_joint, (IStraightBeam)m_joint.InputObjects[0],
                    (IStraightBeam)m_joint.InputObjects[1], ref dYUppderFlange);
                double dBoltDiameter = (double)Utils.getDefaultDBL("C401_Diameter");
                double dBoltEdgeDist = (double)Utils.getDefaultDBL("C0_MinEdgeDistanceHoles");
                double dEdgeDist1 = (double)Utils.getJointParameter(m_joint, "EdgeDist1", (object)(dBoltDiameter * dBoltEdgeDist));
                double dEdgeDist2 = (double)Utils.getJointParameter(m_joint, "EdgeDist2", (object)(dBoltDiameter * dBoltEdgeDist));
                dTopOff = dYUppderFlange - dProjDyPl1;
                dBottomOff = this.m_dfPlateHeight2 - this.m_dfPlateHeight1 - dProjDyPl1;
                dLeftOff = (this.m_dfPlateWidth2 - this.m_dfPlateWidth1) / 2.0 - (dEdgeDist2 - dEdgeDist1);
                dRightOff = (this.m_dfPlateWidth2 - this.m_dfPlateWidth1) / 2.0 + (dEdgeDist2 - dEdgeDist1);
                return;
            }
            // Mode 3 keeps the tops aligned, puts the height difference at the bottom and splits
            // the width difference shifted by OffsetPl2.
            if (nLayoutPlate2Mode == 3) {
                dTopOff = 0.0;
                dBottomOff = this.m_dfPlateHeight2 - this.m_dfPlateHeight1;
                dLeftOff = (this.m_dfPlateWidth2 - this.m_dfPlateWidth1) / 2.0 + dOffsetPl2;
                dRightOff = (this.m_dfPlateWidth2 - this.m_dfPlateWidth1) / 2.0 - dOffsetPl2;
                return;
            }
            // Remaining modes combine the upper-flange distance, the edge distance difference and
            // OffsetPl2.
            double dDist1 = (double)Utils.getDefaultDBL("C401_Diameter");
            double dEdgeDist11 = (double)Utils.getDefaultDBL("C0_MinEdgeDistanceHoles");
            double dEdgeDist12 = (double)Utils.getJointParameter(m_joint, "EdgeDist1", (object)(dDist1 * dEdgeDist11));
            double dEdgeDist21 = (double)Utils.getJointParameter(m_joint, "EdgeDist2", (object)(dDist1 * dEdgeDist11));
            dYUppderFlange = 0.0;
            Utils.getDistPlFromUpperFl_SSEndPLate(m_joint, (IStraightBeam)m_joint.InputObjects[0],
                (IStraightBeam)m_joint.InputObjects[1], ref dYUppderFlange);
            dTopOff = dYUppderFlange;
            dBottomOff = this.m_dfPlateHeight2 - this.m_dfPlateHeight1 - dYUppderFlange;
            dLeftOff = (this.m_dfPlateWidth2 - this.m_dfPlateWidth1) / 2.0 - (dEdgeDist21 - dEdgeDist12) + dOffsetPl2;
            dRightOff = (this.m_dfPlateWidth2 - this.m_dfPlateWidth1) / 2.0 + (dEdgeDist21 - dEdgeDist12) - dOffsetPl2;
        }

        /// <summary>
        /// Main beam face thickness for the plates: its web thickness when it is rotated against
        /// the given side's beam, its flange thickness otherwise.
        /// </summary>
        double getMainBeamFaceThickness(int nSide) {
            bool bRotatedBeam;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[nSide], out bRotatedBeam, true);
            if (bRotatedBeam) {
                return ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfGeomtw);
            }
            return ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.eProfGeomtf);
        }

        /// <summary>
        /// Writes the gauge values of the given type to the joint: one plate thickness for both
        /// plates, the centre distance, bolts per side and the intermediate distance.
        /// </summary>
        void setGaugeValues(int nGaugeType, bool bColumnBeamSitation) {
            double dPlThk;
            int nNoGaugeLines;
            int nNoBolts;
            double dCenterDistance;
            bool beamType;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out beamType, true);
            double dIntDist;
            Utils.GetGaugeValues4EndPlateJoints(nGaugeType, out dPlThk, out nNoGaugeLines, out dCenterDistance, out nNoBolts, out dIntDist);
            // With a single gauge line, a non-rotated main beam acting as column replaces the
            // centre distance by its web gauge distance when positive and caps the bolt count at
            // its number of gauge lines, or 1 when that number is not positive.
            if (nNoGaugeLines == 1) {
                if (bColumnBeamSitation && !beamType) {
                    double webGaugeLineDist;
                    Utils.GetGaugeLinesDist((IBeam)m_joint.InputObjects[0], out webGaugeLineDist, false);
                    if (webGaugeLineDist > 0 && !Utils.Equals(webGaugeLineDist, 0.0)) {
                        dCenterDistance = webGaugeLineDist;
                    }
                    int selectionMaxNumber = Utils.getNumberOfGaugeLines((IBeam)m_joint.InputObjects[0]);
                    if (nNoBolts > selectionMaxNumber) {
                        if (selectionMaxNumber > 0) {
                            nNoBolts = selectionMaxNumber;
                        } else {
                            nNoBolts = 1;
                        }
                    }
                }
            }
            m_joint.SetJointParam(dPlThk, "PlateThick1");
            m_joint.SetJointParam(dPlThk, "PlateThick2");
            m_joint.SetJointParam(dCenterDistance, "CenterDistance");
            m_joint.SetJointParam(nNoBolts, "NoBoltsPerSide");
            m_joint.SetJointParam(dIntDist, "IntermedDist");
        }

        /// <summary>
        /// Returns false when the chosen gauge cannot fit: the edge extension needed for the bolt
        /// diameter exceeds the largest available extension, or, for a column, a plate is wider
        /// than the column's usable face. It also recomputes plate widths and reloads
        /// m_dfBoltDiameter.
        /// </summary>
        bool verifySituation4Presize(bool bMainBeamIsColumn) {
            bool bIntervalToVerifyForBoltDiameterOK = true;
            computePlateWidth4Presize();
            m_dfBoltDiameter = (double) Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter"));
            bool beamType;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out beamType, true);
            ProfileData PD = new ProfileData();
            Utils.setProfileData((IBeam)m_joint.InputObjects[0], ref PD);
            double dStandardDiameter = Utils.getDefaultDBL("C401_Diameter");
            double dMinEdgeDistance = Utils.roundValueUp((double)Utils.getDefaultDBL("C0_MinEdgeDistanceHoles") * dStandardDiameter, 5);
            double dMinInterDistance = Utils.roundValueUp((double)Utils.getDefaultDBL("C0_MinIntermedDistanceHoles") * dStandardDiameter, 5);
            int nPlateLayout = (int)Utils.getJointParameter(m_joint, "PlateLayout", (object)2);
            double dInput_Horizontal_CenterDistance = (double) Utils.getJointParameter(m_joint, "CenterDistance", (object)75.0);
            int nInput_NumberOfBolts = 2 * (int) Utils.getJointParameter(m_joint, "NoBoltsPerSide", (object)1);
            dMinInterDistance = (double) Utils.getJointParameter(m_joint, "IntermedDist", (object)dMinInterDistance);
            double dProj_1 = (double) Utils.getJointParameter(m_joint, "Proj3", (object)0.0);
            double dProj_2 = (double) Utils.getJointParameter(m_joint, "Proj4", (object)0.0);
            double dInput_Horizontal_EdgeDist1 = (double) Utils.getJointParameter(m_joint, "EdgeDist1", (object)dMinEdgeDistance);
            double dInput_Horizontal_EdgeDist2 = (double) Utils.getJointParameter(m_joint, "EdgeDist2", (object)dMinEdgeDistance);
            // Horizontal bolt spread, e.g. 2 per side, intermediate 70 and centre 75 give 2 × 1 ×
            // 70 + 75 = 215, so a 285 plate leaves (285 − 215) / 2 = 35 each side.
            double dHorizontalRowDistance = 2 * (nInput_NumberOfBolts / 2 - 1) * dMinInterDistance + dInput_Horizontal_CenterDistance;
            double dEdgeDist1_2 = 0.0;
            double dXColextfl1, dXColextfl2;
            // Unequal edge distances shift the two extensions by their difference in opposite
            // directions.
            if (nPlateLayout == 0 || Utils.Equals(dInput_Horizontal_EdgeDist1, dInput_Horizontal_EdgeDist2)) {
                dXColextfl1 = (m_dfPlateWidth1 - dHorizontalRowDistance) / 2.0;
                dXColextfl2 = dXColextfl1;
            } else {
                dEdgeDist1_2 = dInput_Horizontal_EdgeDist1 - dInput_Horizontal_EdgeDist2;
                dXColextfl1 = (m_dfPlateWidth1 - dHorizontalRowDistance) / 2.0 + dEdgeDist1_2;
                dXColextfl2 = (m_dfPlateWidth1 - dHorizontalRowDistance) / 2.0 - dEdgeDist1_2;
            }
            double dEdgeDist2_1 = 0.0;
            int nLayoutMode = (int) Utils.getJointParameter(m_joint, "LayoutPl2", (object)0);
            double dXColextfl3_1 = 0.0;
            double dXColextfl3_2 = 0.0;
            // Plate 2 uses plate 1's extensions in LayoutPl2 0, otherwise its own width shifted by
            // Proj3 − Proj4.
            if (nLayoutMode == 0) {
                dXColextfl3_1 = dXColextfl1;
                dXColextfl3_2 = dXColextfl2;
            } else {
                dEdgeDist2_1 = dProj_1 - dProj_2;
                dXColextfl3_1 = (m_dfPlateWidth2 - dHorizontalRowDistance) / 2.0 + dEdgeDist2_1;
                dXColextfl3_2 = (m_dfPlateWidth2 - dHorizontalRowDistance) / 2.0 - dEdgeDist2_1;
            }
            double dMaxValueExtention = Math.Max(Math.Max(dXColextfl1, dXColextfl2), Math.Max(dXColextfl3_1, dXColextfl3_2));
            double dValueExtentionL;
            // The required extension is 1.75 × diameter through Utils.roundValueUp with step 5
            // when the design system's integer value is 0 and 0.125 × 25.4 = 3.175 otherwise; a 20
            // diameter gives 35 before rounding.
            if ((int) m_DesignSystem == 0) {
                dValueExtentionL = Utils.roundValueUp(1.75 * m_dfBoltDiameter, 5.0);
            } else {
                dValueExtentionL = Utils.roundValueUp(1.75 * m_dfBoltDiameter, (0.125 * 25.4));
            }
            // Only the largest of the four extensions is compared; near-equal values pass.
            if (dValueExtentionL > dMaxValueExtention && !Utils.Equals(dMaxValueExtention, dValueExtentionL)) {
                bIntervalToVerifyForBoltDiameterOK = false;
            }
            if (bMainBeamIsColumn) {
                double dDimForColumn;
                ProfileData PP1 = new ProfileData();
                Utils.setProfileData((IBeam)m_joint.InputObjects[0], ref PP1);
                // A rotated column offers H − 2tf, otherwise W, e.g. H 300 and tf 15 give 270;
                // either plate wider than this fails.
                if (beamType) {
                    // Use H = (d - 2tf) instead of W in a rotated column
                    dDimForColumn = PP1.H - 2.0 * PP1.tf;
                } else {
                    dDimForColumn = PP1.W;
                }
                if (dDimForColumn < m_dfPlateWidth1 && !Utils.Equals(dDimForColumn, m_dfPlateWidth1) ||
                    dDimForColumn < m_dfPlateWidth2 && !Utils.Equals(dDimForColumn, m_dfPlateWidth2)) {
                    bIntervalToVerifyForBoltDiameterOK = false;
                }
            }
            return bIntervalToVerifyForBoltDiameterOK;
        }

        /// <summary>
        /// Makes the listed bolt and clearance parameters take their situation values through
        /// Utils.useSituationParameter.
        /// </summary>
        void setSituationPresizeValues() {
            Utils.useSituationParameter(m_joint, "BoltsStandard");
            Utils.useSituationParameter(m_joint, "BoltsMaterial");
            Utils.useSituationParameter(m_joint, "BoltsSet");
            Utils.useSituationParameter(m_joint, "BoltsDiameter");
            Utils.useSituationParameter(m_joint, "PlateClearance1");
            Utils.useSituationParameter(m_joint, "PlateClearance2");
        }

        /// <summary>
        /// Prepares one side for presizing: applies table values for the beam's mapped nominal
        /// depth when found, then situation parameters, the cope estimate, the remaining web
        /// height, the bolt pattern and both plate sizes.
        /// </summary>
        void SetPresizeValues(out RectangularBoltPattern BoltPattern, int nSide) {
            double dBoltDiameter = 0.0;
            double dBeamSide = ((IBeam)m_joint.InputObjects[nSide]).getProfType().getGeometricalData(eProfCommonData.eProfGeomd);
            double dBeamNomSide;
            double dStartDist;
            int numberOfBolts = 0;
            dBeamNomSide = Utils.getMappedNominalDepth((IBeam)m_joint.InputObjects[nSide], m_DesignSystem);
            // get the bolt diameter, number of bolts
            if (DbUtils.getGeneralPresizeValues(dBeamNomSide, out dBoltDiameter, out numberOfBolts, out dStartDist)) {
                // A table hit sets the diameter and fills group 1 with the remaining bolts, e.g. 4
                // table bolts with groups 2 and 3 holding 1 and 0 give NoBoltsGr1 3; a total not
                // above groups 2 and 3 leaves NoBoltsGr1 as is.
                m_joint.SetJointParam(dBoltDiameter, "BoltsDiameter");
                m_dfBoltDiameter = dBoltDiameter;
                int nNoBoltsGr2 = (int) Utils.getJointParameter(m_joint, "NoBoltsGr2", 0);
                int nNoBoltsGr3 = (int) Utils.getJointParameter(m_joint, "NoBoltsGr3", 0);
                if (numberOfBolts > (nNoBoltsGr2 + nNoBoltsGr3)) {
                    m_joint.SetJointParam((numberOfBolts - nNoBoltsGr2 - nNoBoltsGr3), "NoBoltsGr1");
                }
                double dMinEdgeDistance = Utils.roundValueUp(((double)Utils.getDefaultDBL("C0_MinEdgeDistanceHoles")) * ((double)Utils.getDefaultDBL("C401_Diameter")), 5.0);
                double dEdgeDistanceValue = (double)Utils.getJointParameter(m_joint, "EdgeDistance", dMinEdgeDistance);
                // Forces layout 0 and PlateHeightBy 0 and derives LayoutDist as EdgeDistance −
                // start distance, e.g. 35 − 60 = −25.
                m_joint.SetJointParam(0, "Layout");
                m_joint.SetJointParam(0, "PlateHeightBy");
                m_joint.SetJointParam((-dStartDist + dEdgeDistanceValue), "LayoutDist");
            }
            // Situation parameters apply after the table values, and the diameter is re-read
            // afterwards, so the pattern uses whatever BoltsDiameter holds after both steps.
            setSituationPresizeValues();
            m_dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", m_dfBoltDiameter);
            computeCopeData4Presize(nSide);
            if (nSide == 1) {
                dSecBeamMinHeight1 = dBeamSide - m_dfTopCopeDepth1 - m_dfBottomCopeDepth1;
            } else {
                dSecBeamMinHeight2 = dBeamSide - m_dfTopCopeDepth2 - m_dfBottomCopeDepth2;
            }
            // The pattern is built before the plate sizes are recomputed, so side 2's offsets use
            // the plate sizes left from the previous computation.
            getBoltPattern(out BoltPattern, false, nSide);
            computePlateHeight4Presize();
            computePlateWidth4Presize();
        }

        /// <summary>
        /// Loads everything a pass needs: configuration and per-joint module data, design system,
        /// electrode strength, each side's load cases or automatic shear, projected and combined
        /// forces per case, materials, plate sizes and thicknesses. bShowLoadCaseName reports
        /// whether load-case and side names appear in the report.
        /// </summary>
        void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName) {
            string sInputWeldElectrode;
            int tempNAStandard, tempUFLType, tempBoltThreadCondition;
            int tempReportFormat;
            Utils.getConfigurationData(out sInputWeldElectrode, out tempNAStandard, out m_nDefaultUniformLoad,
                out tempUFLType, out tempReportFormat, out m_nBoltCheckMethod);
            // Per-joint module data overrides each configuration value; the thread condition
            // defaults to 0 rather than a configured value.
            tempNAStandard = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultNAStandard", (object)tempNAStandard);
            m_nDefaultUniformLoad = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultUniformLoad", (object)m_nDefaultUniformLoad);
            tempUFLType = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "UFLType", (object)tempUFLType);
            sInputWeldElectrode = (string)Utils.getJointNSAModuleSpecificData(m_joint, this, "WeldElectrode", (object)sInputWeldElectrode);
            tempBoltThreadCondition = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", (object)0);
            m_nBoltCheckMethod = 0;
            tempReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
            // Each integer setting maps 0 to the first option and any other value to the second:
            // thread N or X, LRFD or ASD, RTF or HTML.
            if (0 == tempBoltThreadCondition) {
                m_BoltThreadCondition = eBoltThreadCondition.N;
            } else {
                m_BoltThreadCondition = eBoltThreadCondition.X;
            }
            if (0 == tempNAStandard) {
                m_NAStandard = NAStandard.LRFD;
            } else {
                m_NAStandard = NAStandard.ASD;
            }
            if (0 == tempReportFormat) {
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
            } else {
                m_DetailedReportFormat = eDetailedReportFormat.HTML;
            }
            // Starts from metric; Utils.getDesignSystem may replace it from the joint.
            m_DesignSystem = DesignSystem.Metric;
            Utils.getDesignSystem(m_joint, ref m_DesignSystem);
            m_dfFEXX = Utils.getFEXXValue(sInputWeldElectrode);
            // determine how to retrieve the data
            int atuomaticLoads = 1;
            // Automatic loads default to on unless the joint uses detailed torsors; the
            // AutomaticValues module data overrides this for side 1.
            if (m_joint.UseDetailedTorsors) {
                atuomaticLoads = 0;
            }
            atuomaticLoads = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "AutomaticValues", (object)atuomaticLoads);
            Utils.getBeamUniformLoadEffort((IStraightBeam)m_joint.InputObjects[0], (IStraightBeam)m_joint.InputObjects[1],
                m_NAStandard, out m_dfTRPlastic, out m_dfTRElastic, out m_dfVR, out m_dfMPlastic, out m_dfMElastic);
            // Automatic side 1: one case with zero axial force and a shear from the uniform-load
            // results chosen by m_nDefaultUniformLoad and UFLType.
            if (1 == atuomaticLoads) {
                bShowLoadCaseName = false;
                m_sCaseName1 = new string[1];
                m_dfV1 = new double[1];
                m_dfP1 = new double[1];
                m_dfV1_proj = new double[1];
                m_dfP1_proj = new double[1];
                if (0 == m_nDefaultUniformLoad) {
                    m_dfV1[0] = m_dfVR;
                } else {
                    if (0 == tempUFLType) {
                        m_dfV1[0] = m_dfTRPlastic;
                    } else {
                        m_dfV1[0] = m_dfTRElastic;
                    }
                }
            } else {
                // Load cases for side 1: forces and names come from Utils.computeTheEfforts for
                // the module's loading cases, and the projected arrays are sized to match.
                bShowLoadCaseName = true;
                double[] pdXbeam;
                Utils.computeTheEfforts(m_joint, m_joint.GetJointNSAModuleLoadingCases(this), m_joint.UseDetailedTorsors, out pdXbeam,
                    out m_dfP1, out m_dfV1, out m_sCaseName1, 1);
                m_dfP1_proj = new double[m_sCaseName1.Length];
                m_dfV1_proj = new double[m_sCaseName1.Length];
                // don't show loadcase name in this particular case
                if (m_sCaseName1.Length == 1) {
                    // A single case whose name starts with "SimpleMax" hides case names.
                    if (m_sCaseName1[0].StartsWith("SimpleMax")) {
                        bShowLoadCaseName = false;
                    }
                }
            }
            // Side 2 repeats the procedure with AutomaticValues2 and its own uniform-load results,
            // and its outcome overwrites bShowLoadCaseName, so the final flag follows side 2.
            atuomaticLoads = 1;
            if (m_joint.UseDetailedTorsors) {
                atuomaticLoads = 0;
            }
            atuomaticLoads = (int) Utils.getJointNSAModuleSpecificData(m_joint, this, "AutomaticValues2", (object)atuomaticLoads);
            Utils.getBeamUniformLoadEffort((IStraightBeam)m_joint.InputObjects[0], (IStraightBeam)m_joint.InputObjects[2],
                m_NAStandard, out m_dfTRPlastic, out m_dfTRElastic, out m_dfVR, out m_dfMPlastic, out m_dfMElastic);
            if (1 == atuomaticLoads) {
                bShowLoadCaseName = false;
                m_sCaseName2 = new string[1];
                m_dfV2 = new double[1];
                m_dfP2 = new double[1];
                m_dfV2_proj = new double[1];
                m_dfP2_proj = new double[1];
                if (0 == m_nDefaultUniformLoad) {
                    m_dfV2[0] = m_dfVR;
                } else {
                    if(0 == tempUFLType) {
                        m_dfV2[0] = m_dfTRPlastic;
                    } else {
                        m_dfV2[0] = m_dfTRElastic;
                    }
                }
            } else {
                bShowLoadCaseName = true;
                double[] pdXbeam;
                Utils.computeTheEfforts(m_joint, m_joint.GetJointNSAModuleLoadingCases(this), m_joint.UseDetailedTorsors, out pdXbeam,
                    out m_dfP2, out m_dfV2, out m_sCaseName2, 2);
                m_dfP2_proj = new double[m_sCaseName2.Length];
                m_dfV2_proj = new double[m_sCaseName2.Length];
                // don't show loadcase name in this particular case
                if (m_sCaseName2.Length == 1) {
                    if (m_sCaseName2[0].StartsWith("SimpleMax")) {
                        bShowLoadCaseName = false;
                    }
                }
            }
            // Combined and projected forces are computed for the common case count only.
            m_dfV_combined = new double[Math.Min(m_sCaseName1.Length, m_sCaseName2.Length)];
            m_dfP_combined = new double[Math.Min(m_sCaseName1.Length, m_sCaseName2.Length)];
            for (int i = 0; i < Math.Min(m_sCaseName1.Length, m_sCaseName2.Length); i++) {
                Utils.getCombinedForcesDataAtMain((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], (IBeam)m_joint.InputObjects[2],
                    m_dfP1[i], m_dfV1[i], m_dfP2[i], m_dfV2[i], out m_dfP1_proj[i], out m_dfV1_proj[i], out m_dfP2_proj[i], out m_dfV2_proj[i],
                    out m_dfP_combined[i], out m_dfV_combined[i]);
            }
            // Beam materials are rebuilt from the input objects' material names on every pass.
            m_MainBeamMaterial = new Material(((IEqualPartObject)m_joint.InputObjects[0]).Material.ToString());
            m_SecBeamMaterial1 = new Material(((IEqualPartObject)m_joint.InputObjects[1]).Material.ToString());
            m_SecBeamMaterial2 = new Material(((IEqualPartObject)m_joint.InputObjects[2]).Material.ToString());
            // Checking reads plate materials from created objects whose role names are Endplate
            // and Endplate#1, stopping after two matches; a plate not found keeps the default
            // material. Presizing always uses the default.
            if (bUsedForChecking) {
                string PlMat1 = Utils.getDefaultSTR("C300_Material");
                string PlMat2 = Utils.getDefaultSTR("C300_Material");
                int nPlatesFound = 0;
                for (int i = 0; i < m_joint.CreatedObjects.Count; i++) {
                    if (((IRole)m_joint.CreatedObjects[i].RoleObject).Name.ToString() == "Endplate") {
                        PlMat1 = ((IEqualPartObject)m_joint.CreatedObjects[i]).Material.ToString();
                        ++nPlatesFound;
                    } else {
                        if (((IRole)m_joint.CreatedObjects[i].RoleObject).Name.ToString() == "Endplate#1") {
                            PlMat2 = ((IEqualPartObject)m_joint.CreatedObjects[i]).Material.ToString();
                            ++nPlatesFound;
                        }
                    }
                    if (2 == nPlatesFound) {
                        break;
                    }
                }
                m_PlateMaterial1 = new Material(PlMat1);
                m_PlateMaterial2 = new Material(PlMat2);
            } else {
                m_PlateMaterial1 = new Material(Utils.getDefaultSTR("C300_Material"));
                m_PlateMaterial2 = new Material(Utils.getDefaultSTR("C300_Material"));
            }
            // Plate sizes are recomputed here, then tolerance, thicknesses and bolt diameter are
            // read from parameters, replacing whatever a previous pass left in the fields.
            computePlateHeight4Presize();
            computePlateWidth4Presize();
            m_dfHoleTolerance = (double)Utils.getDefaultDBL("C401_HoleTolerance");
            m_dfPlateThickness1 = (double)Utils.getJointParameter(m_joint, "PlateThick1", Utils.getDefaultDBL("C300_Thickness"));
            m_dfPlateThickness2 = (double)Utils.getJointParameter(m_joint, "PlateThick2", Utils.getDefaultDBL("C300_Thickness"));
            m_dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltsDiameter", Utils.getDefaultDBL("C401_Diameter"));
        }

        /// <summary>
        /// Opens the report with the standard chapter and one section per beam giving profile name,
        /// identifier and material. This first chapter later receives the connection capacity
        /// section.
        /// </summary>
        void setInputBeamData(JointDesignReport Report) {
            // Created here on every pass; GenericString returns it, so all formatting must follow
            // this call.
            m_UnitFormattableString = new UnitFormattableString(new UnitsManager(m_joint.Units));
            if (NAStandard.LRFD == m_NAStandard) {
                Report.AddChapter(Prompts.Instance["Standard_LRFD"]);
            } else {
                Report.AddChapter(Prompts.Instance["Standard_ASD"]);
            }
            string sBeamName = "";
            string sBeamID = "";
            string sBeamMaterial;
            //Data about main beam.
            sBeamID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[0]);
            sBeamName = ((IBeam)m_joint.InputObjects[0]).getProfType().getRunname();
            sBeamMaterial = m_MainBeamMaterial.MaterialRunName;
            Report.AddSection(GenericString.Format(Prompts.Instance["MainBeam"], sBeamName, sBeamID, sBeamMaterial));
            //Data from secondary beam1.
            sBeamID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[1]);
            sBeamName = ((IBeam)m_joint.InputObjects[1]).getProfType().getRunname();
            sBeamMaterial = m_SecBeamMaterial1.MaterialRunName;
            Report.AddSection(GenericString.Format(Prompts.Instance["SecondaryBeam1"], sBeamName, sBeamID, sBeamMaterial));
            //Data from secondary beam2.
            sBeamID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[2]);
            sBeamName = ((IBeam)m_joint.InputObjects[2]).getProfType().getRunname();
            sBeamMaterial = m_SecBeamMaterial2.MaterialRunName;
            Report.AddSection(GenericString.Format(Prompts.Instance["SecondaryBeam2"], sBeamName, sBeamID, sBeamMaterial));
        }

        /// <summary>
        /// Adds the connection capacity section to the first chapter, then one paragraph for the
        /// maximum axial force and one for the maximum shear, each only when clearly positive,
        /// naming the chapter where it occurred.
        /// </summary>
        void setConnectionCappacity(JointDesignReport Report) {
            Report.Chapter[0].AddSection(Prompts.Instance["ConnectionCapacity_Title"]);
            if (Report.ConnectionCapacity.MaxP > 0 && !Utils.Equals(Report.ConnectionCapacity.MaxP, 0.0)) {
                string s = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxP"], Report.ConnectionCapacity.MaxP, Report.ConnectionCapacity.ChapterNameForMaxP);
                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(s, ParagraphStatus.ePSNormal);
            }
            if (Report.ConnectionCapacity.MaxV > 0 && !Utils.Equals(Report.ConnectionCapacity.MaxV, 0.0)) {
                string s = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxV"], Report.ConnectionCapacity.MaxV, Report.ConnectionCapacity.ChapterNameForMaxV);
                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(s, ParagraphStatus.ePSNormal);
            }
        }
        #endregion
    }
}
