using System;
using System.Runtime.InteropServices;
using AstSTEELAUTOMATIONLib;
using eThreeStateLogical = CyvaBex.CheckState;
using astEccentricCheckResult = CyvaBex.CheckState;

namespace CyvaBex
{
    /// <summary>
    /// COM-visible class with a fixed GUID, so the host can create it by that identifier. It
    /// implements the module, auto-connection and module-extension interfaces the host calls. All
    /// work goes through the single joint stored in m_joint, and intermediate results live in
    /// fields shared between the check, presize and layout helpers.
    /// </summary>
    [GuidAttribute("7030FB4D-3B19-446b-A4D3-8FD360F52ACD"),
    ComVisible(true)]
    /// <summary>
    /// The class that represents the main Moment EndPlate Connection
    /// </summary>
    public class MomentEndPlateDesign : INodeStressAppModule, INodeStressAppAutoConnection, INodeStressAppModuleExtension
    {
        /// <summary>
        /// Imported from kernel32 so AddJointPicture can open the bitmap resource library. With the
        /// LOAD_LIBRARY_AS_DATAFILE flag the file is mapped for resource reading only, and its code
        /// is not run.
        /// </summary>
        [DllImport("kernel32.dll")]
        static extern IntPtr LoadLibraryEx(string lpFileName, IntPtr hFile, uint dwFlags);

        /// <summary>
        /// Releases the handle that LoadLibraryEx returned. AddJointPicture calls it after the
        /// picture has been saved and added.
        /// </summary>
        [DllImport("kernel32.dll")]
        static extern bool FreeLibrary(IntPtr hModule);

        /// <summary>
        /// Windows flag value passed as dwFlags to LoadLibraryEx in AddJointPicture.
        /// </summary>
        const int LOAD_LIBRARY_AS_DATAFILE = 0x00000002;

        /// <summary>
        /// Unit-aware formatter exposed through GenericString. It stays null until setInputBeamData
        /// creates it, so load-case chapter titles can only be formatted after that call.
        /// </summary>
        private UnitFormattableString m_UnitFormattableString;
        /// <summary>
        /// Host joint that supplies the input members, created parts, parameters, units and output
        /// file names. Nearly every method dereferences it, so it must be set through Joint before
        /// any check, presize or page call.
        /// </summary>
        private StressModuleJoint m_joint;
        /// <summary>
        /// Settings dialog created by GetUserSettingsPages and disposed by FreeUserPages.
        /// </summary>
        private NAStandardDlg m_pSettingsPage;
        /// <summary>
        /// Torsors dialog created by GetUserPages with the situation flag, and disposed by
        /// FreeUserPages.
        /// </summary>
        private TorsorsDlg m_pTorsorsPage;
        /// <summary>
        /// Simple torsors dialog created by GetUserTorsorsPage and disposed separately by
        /// FreeUserTorsorsPage.
        /// </summary>
        private SimpleTorsorsDlg m_SimpleTorsorsPage;
        /// <summary>
        /// LRFD or ASD. setDefaultValues sets it from DefaultNAStandard, where 0 gives LRFD and any
        /// other value gives ASD. It selects the factor branch in the weld presize formulas and the
        /// title of the report's first chapter.
        /// </summary>
        private NAStandard m_NAStandard;
        /// <summary>
        /// Unit system. setDefaultValues resets it to Metric and then lets Utils.getDesignSystem
        /// change it. The code below tests its integer value against 0 to choose the presize step
        /// (1 or 1.5875) and the rounding step (5 or 3.175).
        /// </summary>
        private DesignSystem m_DesignSystem;
        /// <summary>
        /// Set to N when the BoltThreadCondition module data is 0 and to X otherwise. Every
        /// beam-to-beam BoltStrengthCheck receives it.
        /// </summary>
        private eBoltThreadCondition m_BoltThreadCondition;
        /// <summary>
        /// RTF or HTML. It decides which detailed report file and which picture format (jpg or bmp)
        /// are written. Both setDefaultValues and GetLastReportFilename update it from the
        /// ReportFormat module data.
        /// </summary>
        private eDetailedReportFormat m_DetailedReportFormat;
        /// <summary>
        /// Read from configuration in setDefaultValues, then forced to 0 there.
        /// </summary>
        private int m_nBoltCheckMethod;
        /// <summary>
        /// This field and the next four receive the outputs of Utils.getBeamUniformLoadEffort. In
        /// automatic mode setDefaultValues copies one of the two moments into m_dfM[0] according to
        /// MomentType, and one of the three shear values into m_dfV[0].
        /// </summary>
        private double m_dfMPlastic;
        private double m_dfMElastic;
        private double m_dfTRPlastic;
        private double m_dfTRElastic;
        private double m_dfVR;
        /// <summary>
        /// Load-case names. The array's length sets how many cases every check loop runs, and all
        /// force arrays below are indexed in step with it. In automatic mode its single entry stays
        /// null and is never printed.
        /// </summary>
        private string[] m_sCaseName;
        /// <summary>
        /// Unprojected shear per load case. Together with m_dfP it forms the resultant weld force
        /// in the beam-to-beam weld checks.
        /// </summary>
        private double[] m_dfV;
        /// <summary>
        /// Unprojected axial force per load case. It is 0 in automatic mode.
        /// </summary>
        private double[] m_dfP;
        /// <summary>
        /// Moment per load case. The column-flange path turns it into a flange force, and its sign
        /// chooses the side measured in getPlateBindingLength.
        /// </summary>
        private double[] m_dfM;
        /// <summary>
        /// Axial force projected by Utils.getCombinedForcesDataAtMain. A value clearly above zero
        /// enables the combined bolt checks and the axial check, while zero or below marks the
        /// bolts as shear only. The column-flange passes overwrite each entry with its absolute
        /// value.
        /// </summary>
        private double[] m_dfP_proj;
        /// <summary>
        /// Shear projected by Utils.getCombinedForcesDataAtMain. The bolt and plate checks of both
        /// paths use it.
        /// </summary>
        private double[] m_dfV_proj;
        /// <summary>
        /// Value passed as FEXX to every weld and column check and to the weld presize formulas.
        /// setDefaultValues replaces the constructor value through Utils.getFEXXValue and the
        /// WeldElectrode setting.
        /// </summary>
        private double m_dfFEXX;
        /// <summary>
        /// Main member material, built from the input object's material name. Its Fu fills slot 1
        /// of the dfFu arrays in the beam-to-beam bolt checks, and checkColumn receives the whole
        /// material.
        /// </summary>
        private Material m_MainBeamMaterial;
        /// <summary>
        /// Secondary member material. Its Fu fills slot 1 of the weld checks' dfFu arrays.
        /// </summary>
        private Material m_SecBeamMaterial;
        /// <summary>
        /// End plate material. Checking takes it from the created part whose role name is Endplate,
        /// and presizing takes it from the C300_Material default.
        /// </summary>
        private Material m_PlateMaterial;
        /// <summary>
        /// Stiffener material, used for both the transverse and the sloped stiffener data in
        /// checkColumn.
        /// </summary>
        private Material m_TraStiffMaterial;
        /// <summary>
        /// Web doubler material used by checkColumn.
        /// </summary>
        private Material m_WebDblMaterial;
        /// <summary>
        /// Backing store for the RecalculateSimpleMaxTorsor property.
        /// </summary>
        private int m_nRecalculateSimpleMaxTorsor;
        /// <summary>
        /// Uniform load option read from configuration and possibly overridden by the
        /// DefaultUniformLoad module data. The value SINGLE_VALUE makes automatic mode use m_dfVR
        /// as the shear.
        /// </summary>
        private int m_nDefaultUniformLoad;
        /// <summary>
        /// Added to the bolt diameter for every round hole, and for the short side of slotted
        /// holes, in getBoltPattern.
        /// </summary>
        private double m_dfHoleTolerance;
        /// <summary>
        /// Set by the plate presizers when they change the thickness. The presize do-while loops
        /// then rebuild the whole report, so the bolt and weld checks see the new thickness.
        /// </summary>
        private bool m_bRedoAllChecking;
        /// <summary>
        /// Fallback size for every weld parameter lookup. setDefaultValues sets it to 4.
        /// </summary>
        private double m_dfDefaultWeldThickness;
        /// <summary>
        /// Plate height that getPlateDimensions4Presize derives from the height layout.
        /// getWeldLengths, getPlateBindingLength and computeJointSituation read it.
        /// </summary>
        private double m_dfPlateHeight;
        /// <summary>
        /// Plate width from getPlateDimensions4Presize. verifySituation4Presize compares it with
        /// the width available on a column main member.
        /// </summary>
        private double m_dfPlateWidth;
        /// <summary>
        /// Current plate thickness used by all checks. The presizePlate methods raise it in place,
        /// so a raised value carries over into the next presize pass.
        /// </summary>
        private double m_dfPlateThickness;
        /// <summary>
        /// Distance between the plate top and the secondary top. It is written as a side effect of
        /// getDistBtwPlateAndSecBeamTop and read by getWeldLengths and getPlateBindingLength, so a
        /// pattern helper must run before those two.
        /// </summary>
        private double m_dTopDistBtwSecBeamAndPlate;
        /// <summary>
        /// Secondary member depth measured at the cut by getSecBeamHeightAtShortening. The bolt
        /// layout, plate height and weld length helpers all read it.
        /// </summary>
        private double m_dSecBeamHeight;
        /// <summary>
        /// Flange thickness that getSecBeamHeightAtShortening writes together with the depth.
        /// </summary>
        private double m_dSecBeamFlangeThick;
        /// <summary>
        /// Set by computeJointSituation to the smaller positive of its top and bottom differences,
        /// then passed to BoltStrengthCheck_MomentEndPlate.
        /// </summary>
        private double m_dfBoltFlangeDist;
        /// <summary>
        /// True when computeJointSituation finds the column-flange layout. It routes CheckJoint,
        /// PresizeJoint and both torsor pages.
        /// </summary>
        private bool m_bColumnFlange_BeamSituation;

        /// <summary>
        /// Construct instance of MomentEndPlateDesign class
        /// </summary>
        public MomentEndPlateDesign()
        {
            // Defaults for a new instance. setDefaultValues replaces the standard, design system,
            // FEXX and report format before any check runs.
            m_dfFEXX = 413.685;
            m_DesignSystem = DesignSystem.Metric;
            m_NAStandard = NAStandard.LRFD;
            m_DetailedReportFormat = eDetailedReportFormat.RTF;
            m_nBoltCheckMethod = 0;
            
            m_nRecalculateSimpleMaxTorsor = 0;
            m_dfFEXX = 413.685;
            m_DesignSystem = DesignSystem.Metric;
            m_NAStandard = NAStandard.LRFD;
            m_nBoltCheckMethod = 0;
            m_nRecalculateSimpleMaxTorsor = 0;

            m_dfMPlastic = 0.0;
            m_dfMElastic = 0.0;
            // Placeholder effort values, replaced through Utils.getBeamUniformLoadEffort in
            // setDefaultValues.
            m_dfTRPlastic = 50;
            m_dfTRElastic = 50;
            m_dfVR = 50;
            m_dfMPlastic = 0;
            m_dfMElastic = 0;
            // One-element arrays, so index 0 exists before setDefaultValues sizes the arrays to
            // the load-case count.
            m_dfV = new double[1];
            m_dfP = new double[1];
            m_dfM = new double[1];
            m_dfP_proj = new double[1];
            m_dfV_proj = new double[1];
            m_sCaseName = new string[1];

            // Geometry stays zero until setDefaultValues or computeJointSituation measures the
            // members.
            m_dfPlateHeight = 0;
            m_dfPlateWidth = 0;
            m_dfPlateThickness = 0;
            m_dSecBeamHeight = 0;
            m_dTopDistBtwSecBeamAndPlate = 0;
            m_dfBoltFlangeDist = 0;
            m_bColumnFlange_BeamSituation = false;
        }

        /// <summary>
        /// Destroy instance of MomentEndPlateDesign class
        /// </summary>
        ~MomentEndPlateDesign()
        {
        }

        #region INodeStressAppModule_Members
        /// <summary>
        /// Gets the joint.
        /// </summary>
        /// <value>The joint.</value>
        public StressModuleJoint Joint
        {
            get
            {
                return m_joint;
            }
            set
            {
                // The assigned joint is stored as given, and every later call uses it without
                // further checks.
                m_joint = value;
            }
        }

        /// <summary>
        /// Gets the name of the module.
        /// </summary>
        /// <value>The name of the module.</value>
        public string ModuleName
        {
            get
            {
                // Fixed module name reported to the host.
                return "NA Design";
            }
        }

        /// <summary>
        /// Gets/Sets the standard.
        /// </summary>
        /// <value>The standard.</value>
        public string Standard
        {
            // Returns fixed text whatever was assigned.
            get
            {
                return "Standard";
            }
            set
            {
            }
        }

        /// <summary>
        /// Indicates whether the Joint Design Engine is available or not.
        /// </summary>
        /// <returns></returns>
        public bool DesignEngineAvailable()
        {
            // Always reports the design engine as present.
            return true;
        }


        /// <summary>
        /// Exports the joint.
        /// </summary>
        /// <returns></returns>
        public eJointStatus ExportJoint()
        {
            // Export is not offered, since GetProcessingModes reports it false, so this returns
            // not calculated.
            return eJointStatus.SG_NOT_CALCULATED;
        }

        /// <summary>
        /// Frees the user pages.
        /// </summary>
        public void FreeUserPages()
        {
            // Each dialog is disposed and its field cleared. A second call therefore does nothing,
            // and a later GetUserPages or GetUserSettingsPages call can create a new dialog.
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
        /// Frees the user dialogs.
        /// </summary>
        public void FreeUserTorsorsPage()
        {
            // The simple torsors page is released on its own path, independently of FreeUserPages.
            if (m_SimpleTorsorsPage != null)
            {
                m_SimpleTorsorsPage.Dispose();
                m_SimpleTorsorsPage = null;
            }

        }

        /// <summary>
        /// Gets the name of the feature.
        /// </summary>
        /// <param name="FeatureName">Name of the feature.</param>
        /// <returns></returns>
        public bool GetFeatureName(ref string FeatureName)
        {
            // Fixed feature key, and the method reports success every time.
            FeatureName = "JOINT_DESIGN_NA";
            return true;
        }

        /// <summary>
        /// Indicates that some features for this module are not installed.
        /// </summary>
        /// <param name="reserved"></param>
        public void InvalidFeature(int reserved)
        { 
            
        }

        /// <summary>
        /// Gets the name of the export.
        /// </summary>
        /// <returns></returns>
        public string GetExportName()
        {
            // Empty, matching the unavailable export mode.
            return "";
        }

        /// <summary>
        /// Gets the name of the import.
        /// </summary>
        /// <returns></returns>
        public string GetImportName()
        {
            // Empty, matching the unavailable import mode.
            return "";
        }

        /// <summary>
        /// Gets the name of the last report file.
        /// </summary>
        /// <param name="bQuickReportFilename">if set to <c>true</c> [bQuickReportFilename].</param>
        /// <returns></returns>
        public string GetLastReportFilename(bool bQuickReportFilename)
        {
            // The quick report name is the module output name plus .txt, the same name
            // GenerateShortReport writes.
            if (bQuickReportFilename)
            {
                return m_joint.GetModuleOutputFileName(this) + ".txt";
            }

            // ReportFormat 0 means RTF and any other value means HTML. The choice is also stored
            // in m_DetailedReportFormat, so this call changes which detailed file the next report
            // writes.
            int nReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));
            if (nReportFormat == 0)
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

        /// <summary>
        /// Gets the processing modes.
        /// </summary>
        /// <param name="bCheckAvailable">if set to <c>true</c> [bCheckAvailable].</param>
        /// <param name="bPresizeAvailable">if set to <c>true</c> [bPresizeAvailable].</param>
        /// <param name="bImportAvailable">if set to <c>true</c> [bImportAvailable].</param>
        /// <param name="bExportAvailable">if set to <c>true</c> [bExportAvailable].</param>
        /// <param name="bUseLoadCasesAvailable"> if set to <c>true</c> [bUseLoadCasesAvailable].</param>
        public void GetProcessingModes(out bool bCheckAvailable, out bool bPresizeAvailable, out bool bImportAvailable, out bool bExportAvailable, out bool bUseLoadCasesAvailable)
        {
            // Check and presize are supported, while import and export are not.
            bCheckAvailable = true;
            bPresizeAvailable = true;
            bImportAvailable = false;
            bExportAvailable = false;
            // Load cases are offered only when the AutomaticValues module data is 0.
            // setDefaultValues reads the same flag to choose between one automatic case and the
            // joint's load cases.
            bUseLoadCasesAvailable = (0 == (int)Joint.GetJointNSAModuleSpecificData(this, "AutomaticValues"));
        }

        /// <summary>
        /// Gets the user pages.
        /// </summary>
        /// <param name="pagesRet">The pages ret.</param>
        /// <param name="pPropSheetData">The p prop sheet data.</param>
        public void GetUserPages(RulePageArray pagesRet, PropertySheetData pPropSheetData)
        {
            // The situation must be known before the dialog is created, because the dialog is
            // constructed with the column-flange flag.
            computeJointSituation();

            if (!m_bColumnFlange_BeamSituation)
            {
                m_pTorsorsPage = new TorsorsDlg(false);
            }
            else
            {
                m_pTorsorsPage = new TorsorsDlg(true);
            }

            // setJoint hands this module to the dialog. The dialog's window handle then goes into
            // a rule page that has a fixed title resource id.
            m_pTorsorsPage.setJoint(this);
            RulePage pPage = m_joint.CreateRulePage();
            pPage.title = 88136;
            pPage.hWnd = m_pTorsorsPage.Handle.ToInt32();
            pagesRet.Add(pPage);
            return;
        }

        /// <summary>
        /// Gets the user settings pages.
        /// </summary>
        /// <param name="pagesSettingsRet">The pages settings ret.</param>
        /// <param name="pPropSheetData">The p prop sheet data.</param>
        public void GetUserSettingsPages(RulePageArray pagesSettingsRet, PropertySheetData pPropSheetData)
        {
            // The prompt and the page title use the same resource id.
            pPropSheetData.SheetPrompt = 88140;

            // The dialog stays referenced in m_pSettingsPage so that FreeUserPages can dispose it.
            m_pSettingsPage = new NAStandardDlg(true);
            m_pSettingsPage.setJoint(this);

            RulePage pPage = m_joint.CreateRulePage();
            pPage.title = 88140;
            pPage.hWnd = m_pSettingsPage.Handle.ToInt32();
            pagesSettingsRet.Add(pPage);
        }

        /// <summary>
        /// Gets the user torsors page.
        /// </summary>
        /// <param name="pageRet">The page ret.</param>
        public void GetUserTorsorsPage(RulePage pageRet)
        {
            // Same situation test as GetUserPages, so both torsor pages agree on the layout.
            computeJointSituation();

            if (!m_bColumnFlange_BeamSituation)
            {
                m_SimpleTorsorsPage = new SimpleTorsorsDlg(false);
            }
            else
            {
                m_SimpleTorsorsPage = new SimpleTorsorsDlg(true);
            }

            m_SimpleTorsorsPage.setJoint(this);
            // Only the window handle of the caller's page is filled in.
            pageRet.hWnd = m_SimpleTorsorsPage.Handle.ToInt32();
            return;
        }

        /// <summary>
        /// Imports the joint.
        /// </summary>
        /// <returns></returns>
        public eJointStatus ImportJoint()
        {
            // Import is not offered.
            return eJointStatus.SG_NOT_CALCULATED;
        }


        /// <summary>
        /// Performs the complete design of the joint.
        /// </summary>
        /// <returns></returns>
        public eJointStatus CheckJoint()
        {
            eJointStatus eRes = eJointStatus.SG_NOT_CALCULATED;

            // Any count other than exactly two input members leaves the status not calculated and
            // writes no report.
            if ((int)m_joint.InputObjects.Count != 2)
            {
                // At the very least we need 2 beams.
                return eRes;
            }

            // Refreshes m_dSecBeamHeight, the bolt pattern, the plate-to-top distance and the
            // plate dimensions, then sets the layout flag that the branch below tests.
            computeJointSituation();

            if (!m_bColumnFlange_BeamSituation)
            {
                eRes = this.checkJoint4Beam_BeamSituation();
            }
            else
            {
                eRes = this.checkJoint4ColumnFlange_BeamSituation();
            }
            return eRes;
        }

        /// <summary>
        /// Performs the presizing of the joint.
        /// </summary>
        /// <returns></returns>
        public eJointStatus PresizeJoint()
        {
            eJointStatus eRes = eJointStatus.SG_NOT_CALCULATED;
            if ((int)m_joint.InputObjects.Count != 2)
            {
                // At the very least we need 2 beams.
                return eRes;
            }

            // The main member counts as a column when its local X axis is parallel to global Z,
            // within the 0.1 tolerance passed to IsParallelTo.
            bool bMainBeamColumn = false;
            DSCGEOMCOMLib.Vector3d VerticalVector = new DSCGEOMCOMLib.Vector3dClass();
            VerticalVector.Create(0, 0, 1);
            bMainBeamColumn = VerticalVector.IsParallelTo((DSCGEOMCOMLib.Vector3d)((IBeam)m_joint.InputObjects[0]).PhysicalCSMid.XAxis, 0.1);

            // Gauge types are tried starting from the one Utils picks for this member orientation.
            // setGaugeValues writes the table values as joint parameters, and
            // verifySituation4Presize tests the edge distances and the column width against them.
            int nGaugeType = Utils.GetGaugeType4EndPlateJoints(bMainBeamColumn);
            bool bGaugeSituationOk = true;
            // The do-while runs at least once. It stops after the first type that passes or after
            // type 1 has been tried. Example: starting at 0, a failing type 0 leads to type 1, and
            // the loop ends whatever type 1 gives; starting at 1 gives a single try. When every
            // try fails, the last type's values stay in the joint.
            do
            {
                setGaugeValues(nGaugeType, bMainBeamColumn);
                bGaugeSituationOk = verifySituation4Presize(bMainBeamColumn);
                nGaugeType++;
            }
            while (bGaugeSituationOk == false && nGaugeType <= 1);

            // Recomputed after the gauge values change, because the pattern and the plate
            // dimensions depend on them.
            computeJointSituation();

            if (!m_bColumnFlange_BeamSituation)
            {
                eRes = this.presizeJoint4Beam_BeamSituation();
            }
            else
            {
                eRes = this.presizeJoint4ColumnFlange_BeamSituation();
            }
            return eRes;
        }

        /// <summary>
        /// Shows the auto-connection parameters in a modal dialog, passing bReadOnly through to it.
        /// </summary>
        public void ShowAutoConnectionSituationPages(bool bReadOnly)
        {
            MomentEndPlateParametersDlg dlg = new MomentEndPlateParametersDlg();
            dlg.setJoint(this, bReadOnly);
            dlg.ShowDialog();
        }

        public int RecalculateSimpleMaxTorsor
        {
            get
            {
                return m_nRecalculateSimpleMaxTorsor;
            }
            // The value is stored as given, without range checks.
            set
            {
                m_nRecalculateSimpleMaxTorsor = value;
            }
        }

        /// <summary>
        /// Hands the host the joint parameter names listed below, in alphabetical order, as a
        /// System.Array of strings.
        /// </summary>
        public void GetUsedParameters(ref Array pUsedParams)
        {
            string[] UsedParameters = new string[]
                {
"AllAround4EndPlate",
"BoltDiameter",
"BoltsDefinedByMainBeam",
"BoltsOnGaugeLine",
"BottomIntermedDist",
"BottomLines",
"BottomStartDistance",
"CenterDistance",
"CornerFinishSize",
"EndPlateAtFlangeBottom",
"EndPlateAtFlangeTop",
"EndPlateAtWeb",
"FromLastBoltBottom",
"FromLastBoltTop",
"Gr1IntermedDist",
"Gr1Lines",
"Gr1StartDistance",
"Gr2IntermedDist",
"Gr2Lines",
"Gr2StartDistance",
"HeightProj1",
"HeightProj2",
"IntermediateDistance",
"LayoutDistance",
"LengthSloped",
"MainBoltLayout",
"NumberOfBoltsPerSide",
"OffsetFromCenter",
"OutsideBolts",
"PlateClearance",
"PlateHeight",
"PlateHeightLayout",
"PlateThickness",
"PlateWidthLayout",
"SlopedStiffenerWeld",
"SlotDirection",
"SlotLength",
"SlotOffset",
"SlottedPart",
"StiffenerAtFlange",
"StiffenerAtFlangeType",
"StiffenerAtWeb",
"StiffenerAtWebType",
"StiffenerBottom",
"StiffenerSloped",
"StiffenerTop",
"ThicknessBottom",
"ThicknessSloped",
"ThicknessTop",
"TopIntermedDist",
"TopLines",
"TopStartDistance",
"TotalStartDistance",
"ValueBottom",
"ValueSloped",
"ValueTop",
"WDHeight",
"WDHeightOffset1",
"WDHeightOffset2",
"WDHeightValue",
"WDLength",
"WDLengthOffset1",
"WDLengthOffset2",
"WDLengthValue",
"WDThickness1",
"WDThickness2",
"WebDoubler",
"WebDoublerWeld",
"Width",
"WidthProj1",
"WidthProj2"
                };
            pUsedParams = (Array)UsedParameters;
        }

        /// <summary>
        /// Writes one gauge table row into the joint parameters that the bolt layout reads, adapted
        /// to the main member's gauge lines when it is a column.
        /// </summary>
        private void setGaugeValues(int nGaugeType, bool bColumnBeamSitation)
        {
            // Only the unrotated case, tested here, adapts the table values to the main member.
            bool bMainBeamRotated = false;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bMainBeamRotated, true);

            double dfPlateThickness = 0.0;
            int nNumberBoltsPerSide = 0;
            double dfCenterDistance = 0.0;
            int nBoltsOnGaugeLine = 0;
            double dfVertDistance = 0.0;
            // Reads the plate thickness, the bolts-on-gauge flag, the center distance, the bolts
            // per side and the vertical distance for this gauge type.
            Utils.GetGaugeValues4EndPlateJoints(nGaugeType, out dfPlateThickness, out nBoltsOnGaugeLine, out dfCenterDistance, out nNumberBoltsPerSide, out dfVertDistance);
            if (nBoltsOnGaugeLine == 1)
            {
                // Applies only to a column main member that is not rotated. A positive gauge line
                // distance from that member replaces the table center distance, and the bolts per
                // side are capped by its gauge line count. Example: the table gives 3 per side and
                // the column has 2 gauge lines, so 2 is written; with 0 gauge lines, 1 is written.
                if (bColumnBeamSitation && !bMainBeamRotated)
                {
                    double dGaugeLinesDist;
                    Utils.GetGaugeLinesDist((IBeam)m_joint.InputObjects[0], out dGaugeLinesDist, false);
                    if (dGaugeLinesDist > 0 && !Utils.Equals(dGaugeLinesDist, 0))
                    {
                        dfCenterDistance = dGaugeLinesDist;
                    }
                    int nGaugeLines = Utils.getNumberOfGaugeLines((IBeam)m_joint.InputObjects[0]);
                    if (nNumberBoltsPerSide > nGaugeLines)
                    {
                        if (nGaugeLines > 0)
                        {
                            nNumberBoltsPerSide = nGaugeLines;
                        }
                        else
                        {
                            nNumberBoltsPerSide = 1;
                        }
                    }
                }
            }

            // Written as joint parameters so that getBoltPattern and verifySituation4Presize read
            // the new gauge through Utils.getJointParameter.
            m_joint.SetJointParam(dfPlateThickness, "PlateThickness");
            m_joint.SetJointParam(dfCenterDistance, "CenterDistance");
            m_joint.SetJointParam(nNumberBoltsPerSide, "NumberOfBoltsPerSide");
            m_joint.SetJointParam(nBoltsOnGaugeLine, "BoltsOnGaugeLine");
            m_joint.SetJointParam(dfVertDistance, "IntermediateDistance");
        }

        /// <summary>
        /// Tests whether the current gauge leaves enough edge distance on the plate and, for a
        /// column main member, whether the plate fits across it. Returns false when either test
        /// fails.
        /// </summary>
        private bool verifySituation4Presize(bool bMainBeamIsColumn)
        {
            // Refreshes m_dfPlateHeight and m_dfPlateWidth from the parameters just written,
            // because the column width test below reads m_dfPlateWidth.
            getPlateDimensions4Presize();

            bool bResult = true;

            bool bMainBeamRotated = false;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bMainBeamRotated, true);

            // Same parameter names and defaults that getBoltPattern reads, so this test sees the
            // layout the check will build.
            double dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltDiameter", 16d);
            int nPlateWidthLayout = (int)Utils.getJointParameter(m_joint, "PlateWidthLayout", 2);
            int nBoltsOnGaugeLine = (int)Utils.getJointParameter(m_joint, "BoltsOnGaugeLine", 1);
            int nBoltsDefinedByMainBeam = (int)Utils.getJointParameter(m_joint, "BoltsDefinedByMainBeam", 0);
            int nNumberOfBoltsPerSide = (int)Utils.getJointParameter(m_joint, "NumberOfBoltsPerSide", 1);
            double dfLayoutDistance = (double)Utils.getJointParameter(m_joint, "CenterDistance", 75d);
            double dfWidth = (double)Utils.getJointParameter(m_joint, "Width", 10d);
            double dfIntermediateDistance = (double)Utils.getJointParameter(m_joint, "IntermediateDistance", 75d);
            double dfWidthProj1 = (double)Utils.getJointParameter(m_joint, "WidthProj1", 50d);
            double dfWidthProj2 = (double)Utils.getJointParameter(m_joint, "WidthProj2", 50d);
            double dfOffsetFromCenter = (double)Utils.getJointParameter(m_joint, "OffsetFromCenter", 0d);

            double dfLeftMinDist = 0;
            double dfRightMinDist = 0;

            // When neither member is rotated and bolts sit on gauge lines, the center distance
            // comes from the main member's gauge lines and no secondary width is added to it
            // later.
            bool bSecMainBeamRotated;
            bool bAdditionalBoltOffset = true;
            Utils.isMainBeamRotated((IStraightBeam)m_joint.InputObjects[1], (IStraightBeam)m_joint.InputObjects[0], out bSecMainBeamRotated, true);
            if (!bMainBeamRotated && !bSecMainBeamRotated && nBoltsOnGaugeLine == 1)
            {
                Utils.GetGaugeLinesDist((IBeam)m_joint.InputObjects[0], out dfLayoutDistance, false);
                bAdditionalBoltOffset = false;
            }

            // Layout 0 uses a fixed width, centers the bolt group and shifts it by
            // OffsetFromCenter. Example: Width 200, CenterDistance 75 and 2 bolts per side at 75
            // give (200 - 150) / 2 = 25 on each side before the offset.
            if (nPlateWidthLayout == 0)
            {
                dfLeftMinDist = (dfWidth - (dfLayoutDistance + ((nNumberOfBoltsPerSide - 1) * dfIntermediateDistance))) / 2 - dfOffsetFromCenter;
                dfRightMinDist = (dfWidth - (dfLayoutDistance + ((nNumberOfBoltsPerSide - 1) * dfIntermediateDistance))) / 2 + dfOffsetFromCenter;
            }
            else if (nPlateWidthLayout == 1)
            {
                // Layout 1 extends the plate WidthProj1 and WidthProj2 beyond the secondary
                // member's PROFCOMMONDATA_W. When bolts are defined by the main member and the
                // gauge did not come from it, that width is added to the center distance.
                double dWebWidth = ((IStraightBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W);

                if (nBoltsDefinedByMainBeam == (int)eYesNoStr.YES)
                {
                    if (bAdditionalBoltOffset)
                    {
                        dfLayoutDistance = dfLayoutDistance + dWebWidth;
                    }
                }
                // Example without the added width: PROFCOMMONDATA_W 150, WidthProj1 50,
                // CenterDistance 75 and 1 bolt per side give 75 + 50 - 37.5 = 87.5, and then the
                // offset is applied.
                dfLeftMinDist = (dWebWidth / 2 + dfWidthProj1) - (dfLayoutDistance / 2 + ((nNumberOfBoltsPerSide - 1) * dfIntermediateDistance)) + dfOffsetFromCenter;
                dfRightMinDist = (dWebWidth / 2 + dfWidthProj2) - (dfLayoutDistance / 2 + ((nNumberOfBoltsPerSide - 1) * dfIntermediateDistance)) - dfOffsetFromCenter;
            }
            else
            {
                // Other layouts use the width projections themselves as edge distances, adjusted
                // by the offset. The center distance update in this branch does not change them.
                double dSecBeamWidth = ((IStraightBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W);
                if (nBoltsDefinedByMainBeam == (int)eYesNoStr.YES)
                {
                    if (bAdditionalBoltOffset)
                    {
                        dfLayoutDistance = dfLayoutDistance + dSecBeamWidth;
                    }
                }
                dfLeftMinDist = (dfWidthProj1) + dfOffsetFromCenter;
                dfRightMinDist = (dfWidthProj2) - dfOffsetFromCenter;
            }

            // The smaller edge distance is compared to the minimum. The rounding step is 5 in
            // metric and 1/8 inch (3.175 mm) otherwise.
            double dfMinWidth = Math.Min(dfRightMinDist, dfLeftMinDist);
            double dfMinDist;

            // The required edge distance is 1.75 times the bolt diameter, rounded with the step
            // noted above. Example: a 16 bolt passes 28 to Utils.roundValueUp.
            if ((int)m_DesignSystem == 0)
            {
                dfMinDist = Utils.roundValueUp(1.75 * dfBoltDiameter, 5);
            }
            else
            {
                dfMinDist = Utils.roundValueUp(1.75 * dfBoltDiameter, 3.175);
            }

            // Fails only when the required distance exceeds the smaller edge distance by more than
            // the Utils.Equals tolerance, so equal values pass.
            if (dfMinDist > dfMinWidth && !Utils.Equals(dfMinWidth, dfMinDist))
            {
                bResult = false;
            }

            // For a column main member the plate must also fit across it. The available width is
            // crsColumn.H minus twice crsColumn.tf when the main member is rotated, and
            // crsColumn.W otherwise.
            if (bMainBeamIsColumn)
            {
                double dfWidthCross;
                ProfileData crsColumn = new ProfileData();

                Utils.setProfileData((IBeam)m_joint.InputObjects[0], ref crsColumn);
                if (bMainBeamRotated)
                {
                    dfWidthCross = crsColumn.H - (2 * crsColumn.tf);
                }
                else
                {
                    dfWidthCross = crsColumn.W;
                }

                if (dfWidthCross < m_dfPlateWidth && !Utils.Equals(dfWidthCross, m_dfPlateWidth))
                {
                    bResult = false;
                }
            }

            // The two tests fail independently, and either one makes this gauge type unacceptable
            // to the PresizeJoint loop.
            return bResult;
        }

        #endregion

        #region Private_Members
        /// <summary>
        /// Unit formatter created by setInputBeamData. It is null before that call.
        /// </summary>
        private UnitFormattableString GenericString
        {
            get
            {
                return m_UnitFormattableString;
            }
        }

        /// <summary>
        /// Runs the beam-to-beam check pass. It loads settings and forces, writes the report header
        /// and picture, checks the secondary profile, then runs the bolt, plate and weld checks,
        /// plus an axial check under tension, for every load case, and finally writes the report
        /// files.
        /// </summary>
        private eJointStatus checkJoint4Beam_BeamSituation()
        {
            eJointStatus eRes = eJointStatus.SG_NOT_CALCULATED;

            bool bShowLoadCaseName;
            // true selects the materials of the created parts. The out flag hides load-case
            // chapter titles in automatic mode and for a single SimpleMax case.
            this.setDefaultValues(true, out bShowLoadCaseName);

            JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));
            Report.Name = Prompts.Instance["MomentEndPlate_ReportTitle"];

            // Must come before any GenericString use, because it creates the unit formatter. It
            // also adds the report's first chapter, which setConnectionCappacity later extends.
            setInputBeamData(Report);
            // Any failure while loading or saving the picture is swallowed, so the report is still
            // produced without it.
            try
            {
                AddJointPicture(Report);
            }
            catch (Exception) { }
            Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
            this.checkSecondaryBeamProfile(Report);

            RectangularBoltPattern BoltPattern;
            // A single pattern, built from the current parameters, is shared by all load cases.
            this.getBoltPattern(out BoltPattern, false);

            // One iteration per load-case name, each index addressing the same position in every
            // force array.
            for (int nTorsorsIndex = 0; nTorsorsIndex < m_sCaseName.Length; nTorsorsIndex++)
            {
                if (bShowLoadCaseName)
                {
                    Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[nTorsorsIndex]));
                }

                // The first case's bolt result starts the status, and every later result can only
                // turn it to failed. The joint therefore passes only if every check of every case
                // passes.
                if (nTorsorsIndex == 0)
                {
                    eRes = this.checkBolts4Beam_BeamSituation(Report, BoltPattern, nTorsorsIndex);
                }
                else
                {
                    if (this.checkBolts4Beam_BeamSituation(Report, BoltPattern, nTorsorsIndex) == eJointStatus.SG_FAILED)
                    {
                        eRes = eJointStatus.SG_FAILED;
                    }
                }
                if (this.checkPlate4Beam_BeamSituation(Report, BoltPattern, nTorsorsIndex) == eJointStatus.SG_FAILED)
                {
                    eRes = eJointStatus.SG_FAILED;
                }
                if (this.checkWeld4Beam_BeamSituation(Report, nTorsorsIndex) == eJointStatus.SG_FAILED)
                {
                    eRes = eJointStatus.SG_FAILED;
                }
                // The axial check runs only for a projected tension clearly above zero, with
                // prying enabled.
                if (m_dfP_proj[nTorsorsIndex] > 0 && !Utils.Equals(m_dfP_proj[nTorsorsIndex], 0) && this.checkAxialLoad(Report, BoltPattern, true, nTorsorsIndex) == eJointStatus.SG_FAILED)
                {
                    eRes = eJointStatus.SG_FAILED;
                }
            }

            // Capacity values collected in the report are written back to the joint, then
            // summarized in the first chapter.
            Utils.SetParametersConnectionCapacity(m_joint, this, Report);

            setConnectionCappacity(Report);

            Report.SetSupportMathMl(true);

            // The text report is always written, and the detailed one follows
            // m_DetailedReportFormat.
            Report.GenerateShortReport(m_joint.GetModuleOutputFileName(this) + ".txt");
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
            {
                Report.GenerateDetailedRTFReport(m_joint.GetModuleOutputFileName(this) + ".rtf");
            }
            else
            {
                Report.GenerateDetailedReport(m_joint.GetModuleOutputFileName(this) + ".html");
            }
            return eRes;
        }

        /// <summary>
        /// Checks the bolts of one load case with the plate and the main member face as the two
        /// connected plies.
        /// </summary>
        private eJointStatus checkBolts4Beam_BeamSituation(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus eRes;

            // Slot 0 holds the plate thickness and Fu. Slot 1 holds the face thickness from
            // getMainBeamFaceThickness and the main material's Fu.
            double[] dfFu = new double[2];
            double[] dfThicknesses = new double[2];

            dfThicknesses[0] = m_dfPlateThickness;
            dfThicknesses[1] = getMainBeamFaceThickness();
            dfFu[0] = m_PlateMaterial.Fu;
            dfFu[1] = m_MainBeamMaterial.Fu;

            Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);

            BoltStrengthCheck boltCheck = new BoltStrengthCheck(NAJoints.MomentEndPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, BoltPattern, dfFu, dfThicknesses, true, 0);

            // Computed before the conditions check but applied to the second ply only after
            // VerifyConditions, so the conditions are verified with both top offsets at zero.
            double dVerticalBoltOffsetOnSecondBeam = getDistBtwPlateAndMainBeamTop(BoltPattern);
            boltCheck.BoltVerticalTopOffset[0] = 0f;
            boltCheck.BoltVerticalTopOffset[1] = 0f;
            boltCheck.ThreadCondition = m_BoltThreadCondition;
            boltCheck.BoltStandard = (string)Utils.getJointParameter(m_joint, "BoltType", "6914");
            boltCheck.SecBeamWidth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W);
            boltCheck.VerfiyConditions = false;

            // A failed conditions check still lets the strength checks run so their chapters
            // appear in the report, but the status stays failed.
            eRes = ((int)boltCheck.VerifyConditions() == (int)astEccentricCheckResult.eAstCheckOK) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;

            boltCheck.BoltVerticalTopOffset[1] = (-1) * dVerticalBoltOffsetOnSecondBeam;
            // A projected axial force that is zero or negative, within the Utils.Equals tolerance,
            // marks the bolts as shear only.
            if (m_dfP_proj[nTorsorsIndex] < 0 || Utils.Equals(m_dfP_proj[nTorsorsIndex], 0))
            {
                boltCheck.OnlyShearForceExists = true;
            }

            // Check receives the projected shear, with the other three effort arguments at zero.
            if (eRes == eJointStatus.SG_OK)
            {
                eRes = ((int)boltCheck.Check(m_dfV_proj[nTorsorsIndex], 0, 0, 0) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;
            }
            else
            {
                boltCheck.Check(m_dfV_proj[nTorsorsIndex], 0, 0, 0);
            }

            // The combined tension and shear check runs only for a clearly positive projected
            // axial force, and its result counts only if everything before it passed.
            if (m_dfP_proj[nTorsorsIndex] > 0 && !Utils.Equals(m_dfP_proj[nTorsorsIndex], 0))
            {
                if (eRes == eJointStatus.SG_OK)
                {
                    eRes = ((int)boltCheck.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;
                }
                else
                {
                    boltCheck.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]);
                }
            }

            return eRes;
        }

        /// <summary>
        /// Checks the end plate for one load case against the projected shear.
        /// </summary>
        private eJointStatus checkPlate4Beam_BeamSituation(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus eRes = eJointStatus.SG_NOT_CALCULATED;

            double dMainBeamThickness = getMainBeamFaceThickness();
            IProfType pProfileSecBeam = ((IBeam)m_joint.InputObjects[1]).getProfType();
            // The secondary member's PROFCOMMONDATA_H is passed as the constructor's last
            // argument.
            double dWidthSecBeam = pProfileSecBeam.getGeometricalData(eProfCommonData.PROFCOMMONDATA_H);

            Report.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);

            // Uses the current m_dfPlateThickness, m_dfPlateHeight and m_dfPlateWidth, with the
            // main member face thickness as the opposite ply.
            EndPlateStrengthCheck plateCheck = new EndPlateStrengthCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPattern, m_DesignSystem, m_dfPlateThickness, dMainBeamThickness, m_dfPlateHeight, m_dfPlateWidth, m_PlateMaterial, dWidthSecBeam);
            eRes = ((int)plateCheck.Check(m_dfV_proj[nTorsorsIndex]) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;

            return eRes;
        }

        /// <summary>
        /// Checks the welds between plate and secondary member for one load case, using the
        /// resultant of the unprojected forces.
        /// </summary>
        private eJointStatus checkWeld4Beam_BeamSituation(JointDesignReport Report, int nTorsorsIndex)
        {

            double dfWeldLengthOnWeb;
            double dfWeldLengthOnFlangeTop;
            double dfWeldLengthOnFlangeBottom;

            // The lengths depend on m_dTopDistBtwSecBeamAndPlate, m_dfPlateHeight and
            // m_dSecBeamHeight, which setDefaultValues and the pattern helpers set earlier.
            getWeldLengths(out dfWeldLengthOnWeb, out dfWeldLengthOnFlangeTop, out dfWeldLengthOnFlangeBottom);

            // All-around welding is checked as one weld: the flange lengths are added to the web
            // length and the flange welds drop out. Example: web 560 and flanges 313 each become
            // one 1186 length.
            int nAllAround = (int)Utils.getJointParameter(m_joint, "AllAround4EndPlate", (int)eYesNoStr.NO);
            if (nAllAround == (int)eYesNoStr.YES)
            {
                dfWeldLengthOnWeb = dfWeldLengthOnWeb + dfWeldLengthOnFlangeTop + dfWeldLengthOnFlangeBottom;
                dfWeldLengthOnFlangeTop = 0;
                dfWeldLengthOnFlangeBottom = 0;
            }

            eJointStatus eRes = eJointStatus.SG_NOT_CALCULATED;
            // Resultant of the unprojected forces, computed as sqrt(P² + V²). P 30 and V 40 give
            // 50.
            double dfResultantForce = Math.Pow(m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex] + m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex], 0.5);

            // Each weld size falls back to m_dfDefaultWeldThickness when its parameter is missing.
            double dfWeldThicknessOnWeb = (double)Utils.getJointParameter(m_joint, "EndPlateAtWeb", m_dfDefaultWeldThickness);
            double dfWeldThicknessOnFlangeTop = (double)Utils.getJointParameter(m_joint, "EndPlateAtFlangeTop", m_dfDefaultWeldThickness);
            double dfWeldThicknessOnFlangeBottom = (double)Utils.getJointParameter(m_joint, "EndPlateAtFlangeBottom", m_dfDefaultWeldThickness);
            int nWeldPoz = 1;
            // Slot 0 holds the plate, and slot 1 holds the secondary member's PROFCOMMONDATA_tw
            // and material.
            double[] dfThicknesses = new double[2];
            double[] dfFu = new double[2];
            dfThicknesses[0] = m_dfPlateThickness;
            dfThicknesses[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_tw);
            dfFu[0] = m_PlateMaterial.Fu;
            dfFu[1] = m_SecBeamMaterial.Fu;

            Report.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);

            WeldStrengthCheck WeldCheck = new WeldStrengthCheck(NAJoints.MomentEndPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, dfWeldLengthOnWeb, dfWeldThicknessOnWeb, m_dfFEXX, nWeldPoz, dfThicknesses, dfFu, true);
            // The top and bottom flange welds are attached to the same check object as its first
            // and second additional welds.
            WeldCheck.WeldLengthAdditional = dfWeldLengthOnFlangeTop;
            WeldCheck.WeldThicknessAdditional = dfWeldThicknessOnFlangeTop;

            WeldCheck.WeldLengthAdditional2 = dfWeldLengthOnFlangeBottom;
            WeldCheck.WeldThicknessAdditional2 = dfWeldThicknessOnFlangeBottom;

            // The maximum weld size is not checked, and StrengthCheck1Obj is set.
            WeldCheck.doCheckMaxWeldSize = false;
            WeldCheck.StrengthCheck1Obj = true;
            
            eRes = ((int)WeldCheck.Check(dfResultantForce) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;

            return eRes;
        }

        /// <summary>
        /// Checks the secondary profile from its PROFCOMMONDATA_W and PROFCOMMONDATA_Tf values. The
        /// result only enters the report and does not change the joint status.
        /// </summary>
        private void checkSecondaryBeamProfile(JointDesignReport Report)
        {
            double dWidth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W);
            double dThickness = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_Tf);
            ProfileStrengthCheck profCheck = new ProfileStrengthCheck(new UnitsManager(m_joint.Units), Report, dWidth, dThickness);
            profCheck.Check();
        }


        /// <summary>
        /// Checks the plate and bolts under the projected axial force of one load case.
        /// </summary>
        private eJointStatus checkAxialLoad(JointDesignReport Report, RectangularBoltPattern BoltPattern, bool bPryingCheck, int nTorsorsIndex)
        {
            eJointStatus eRes = eJointStatus.SG_NOT_CALCULATED;
            // The bolt standard defaults to 6914 when no BoltType parameter exists, as in the bolt
            // checks.
            string sBoltType = (string)Utils.getJointParameter(m_joint, "BoltType", "6914");
            // The secondary member's PROFCOMMONDATA_tw is passed as the bolt head width argument.
            double dfBoltHeadWidth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_tw);
            // No second bolt pattern is passed (null).
            AxialLoadCheck axialLoadcheck = new AxialLoadCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPattern, null, m_DesignSystem, m_dfPlateThickness, m_PlateMaterial, sBoltType, dfBoltHeadWidth);
            // The plate is the checked object, prying follows the caller's flag, and the object's
            // own axial strength check is off.
            axialLoadcheck.PryingCheck = bPryingCheck;
            axialLoadcheck.ObjectStrengthOnAxialLoad = false;
            axialLoadcheck.ObjectIsPlate = true;
            eRes = ((int)axialLoadcheck.Check(m_dfP_proj[nTorsorsIndex]) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;
            return eRes;
        }

        /// <summary>
        /// Runs the beam-to-beam presize. It loads settings with default materials, sets the
        /// starting bolt values, then repeats full report passes until no plate thickness change
        /// requests another one.
        /// </summary>
        private eJointStatus presizeJoint4Beam_BeamSituation()
        {
            eJointStatus eRes = eJointStatus.SG_NOT_CALCULATED;
            bool bShowLoadCaseName;
            this.setDefaultValues(false, out bShowLoadCaseName);

            RectangularBoltPattern BoltPattern;
            // Writes the bolt diameter and row defaults from the nominal depth table and returns
            // the first pattern.
            this.SetPresizeValues(out BoltPattern);
            m_bRedoAllChecking = false;
            do
            {
                // Cleared at the start of each pass, and set by presizePlate4Beam_BeamSituation
                // when the thickness changed. On the next pass the raised m_dfPlateThickness
                // passes at once without changing, so the loop ends.
                m_bRedoAllChecking = false;
                // A fresh report for each pass, so the files left behind come from the last pass.
                JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));
                Report.Name = Prompts.Instance["MomentEndPlate_ReportTitle"];

                setInputBeamData(Report);
                try
                {
                    AddJointPicture(Report);
                }
                catch (Exception) { }
                Report.AddChapter(Prompts.Instance["ProfileStrengthCheck"]);
                this.checkSecondaryBeamProfile(Report);

                for (int nTorsorsIndex = 0; nTorsorsIndex < m_sCaseName.Length; nTorsorsIndex++)
                {
                    if (bShowLoadCaseName)
                    {
                        Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[nTorsorsIndex]));
                    }

                    if (nTorsorsIndex == 0)
                    {
                        // BoltPattern is passed by reference because the bolt presize rebuilds it
                        // with new diameters. The plate and axial checks then use the rebuilt
                        // pattern.
                        eRes = this.presizeBolts4Beam_BeamSituation(Report, ref BoltPattern, nTorsorsIndex);
                    }
                    else
                    {
                        if (this.presizeBolts4Beam_BeamSituation(Report, ref BoltPattern, nTorsorsIndex) == eJointStatus.SG_FAILED)
                        {
                            eRes = eJointStatus.SG_FAILED;
                        }
                    }
                    if (this.presizePlate4Beam_BeamSituation(Report, BoltPattern, nTorsorsIndex) == eJointStatus.SG_FAILED)
                    {
                        eRes = eJointStatus.SG_FAILED;
                    }
                    if (this.presizeWeld4Beam_BeamSituation(Report, nTorsorsIndex) == eJointStatus.SG_FAILED)
                    {
                        eRes = eJointStatus.SG_FAILED;
                    }
                    // The axial check here is a plain check and resizes nothing.
                    if (m_dfP_proj[nTorsorsIndex] > 0 && !Utils.Equals(m_dfP_proj[nTorsorsIndex], 0) && this.checkAxialLoad(Report, BoltPattern, true, nTorsorsIndex) == eJointStatus.SG_FAILED)
                    {
                        eRes = eJointStatus.SG_FAILED;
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

            } while (m_bRedoAllChecking);
            return eRes;
        }

        /// <summary>
        /// Seeds the bolt diameter and row counts from the nominal depth table, marks the bolt and
        /// clearance parameters for the situation, and returns the resulting pattern.
        /// </summary>
        private void SetPresizeValues(out RectangularBoltPattern BoltPattern)
        {
            double dfBoltDiameter = 0;
            double nNominalDepth;

            // The secondary member's nominal depth, mapped for the design system, is the table
            // key.
            nNominalDepth = Utils.getMappedNominalDepth((IBeam)m_joint.InputObjects[1], m_DesignSystem);
            int nBolts = 0;
            double nRowPoz;

            // When the table has no entry, no parameters change and the pattern is built from the
            // existing ones.
            if (DbUtils.getGeneralPresizeValues(nNominalDepth, out dfBoltDiameter, out nBolts, out nRowPoz))
            {
                m_joint.SetJointParam(dfBoltDiameter, "BoltDiameter");

                // Rows outside the gauge groups are counted only for the sides that OutsideBolts
                // enables.
                int nGr2Lines = (int)Utils.getJointParameter(m_joint, "Gr2Lines", 1);
                int nTopLines = (int)Utils.getJointParameter(m_joint, "TopLines", 1);
                int nBottomLines = (int)Utils.getJointParameter(m_joint, "BottomLines", 1);
                int nOutsideBolts = (int)Utils.getJointParameter(m_joint, "OutsideBolts", 0);

                // OutsideBolts 0 ignores both top and bottom rows, 1 keeps only the top rows, and
                // 2 keeps only the bottom rows. Other values keep both.
                switch (nOutsideBolts)
                {
                    case 0:
                        nTopLines = 0;
                        nBottomLines = 0;
                        break;
                    case 1:
                        nBottomLines = 0;
                        break;
                    case 2:
                        nTopLines = 0;
                        break;
                }

                // The table row count minus the fixed groups goes into Gr1Lines. Example: 5 rows,
                // Gr2Lines 1, 1 top line and OutsideBolts 1 give 5 - 1 - 1 - 0 = 3. When the table
                // count is not larger, Gr1Lines keeps its value.
                if (nBolts > nGr2Lines + nTopLines + nBottomLines)
                {
                    m_joint.SetJointParam(nBolts - nGr2Lines - nTopLines - nBottomLines, "Gr1Lines");
                }

                // Reread so that the value just written is used.
                int nGr1Lines = (int)Utils.getJointParameter(m_joint, "Gr1Lines", 1);

                // Main bolt layout 0 is forced. The table row position becomes the start distance
                // of group 1, or of group 2 when group 1 is empty.
                m_joint.SetJointParam(0, "MainBoltLayout");
                if (nGr1Lines > 0)
                {
                    m_joint.SetJointParam(nRowPoz, "Gr1StartDistance");
                }
                else
                {
                    m_joint.SetJointParam(nRowPoz, "Gr2StartDistance");
                }
            }

            // Passes the bolt type, grade, assembly, diameter and plate clearance names to
            // Utils.useSituationParameter before the pattern is built.
            setSituationPresizeValues();
            getBoltPattern(out BoltPattern, false);
        }

        /// <summary>
        /// Finds a bolt diameter that passes for one load case by stepping through the available
        /// diameters. It restores the original when none passes and puts the final attempt's
        /// chapter into the main report.
        /// </summary>
        private eJointStatus presizeBolts4Beam_BeamSituation(JointDesignReport Report, ref RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            // Starts as failed so that the loop runs at least once.
            eJointStatus eRes = eJointStatus.SG_FAILED;

            double[] dfFu = new double[2];
            double[] dfThicknesses = new double[2];
            int nGr1Lines = (int)Utils.getJointParameter(m_joint, "Gr1Lines", 1);
            double dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltDiameter", 16.0);
            // The original diameter and Gr1Lines are kept so they can be restored if no diameter
            // passes.
            double dfOriginalBoltDiameter = dfBoltDiameter;

            string sBoltType = (string)Utils.getJointParameter(m_joint, "BoltType", "6914");
            string sBoltAssembly = (string)Utils.getJointParameter(m_joint, "BoltAssembly", "Mu2S");
            string sBoltGrade = (string)Utils.getJointParameter(m_joint, "BoltGrade", "10.9");

            dfThicknesses[0] = m_dfPlateThickness;
            dfThicknesses[1] = getMainBeamFaceThickness();
            dfFu[0] = m_PlateMaterial.Fu;
            dfFu[1] = m_MainBeamMaterial.Fu;

            bool bNewBoltDiameter = true;

            // Scratch report: each attempt adds a chapter, but only the last one is copied into
            // the main report.
            JointDesignReport BoltReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            BoltReport.Name = Prompts.Instance["CurrentReport"];
            // Tries the current diameter and then each next available one for this bolt type,
            // assembly and grade. It stops when one passes or when Utils reports no further
            // diameter.
            while (eRes != eJointStatus.SG_OK && bNewBoltDiameter != false)
            {
                // Rebuilt on each attempt, because getBoltPattern reads BoltDiameter from the
                // joint, and the previous failure has just updated it.
                getBoltPattern(out BoltPattern, false);

                BoltReport.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
                // Capacity values are reset so that the main report later receives only the last
                // attempt's values.
                BoltReport.ConnectionCapacity.resetValues();

                // Unlike the check path, the constructor flag and UsedForChecking are false. The
                // rest of the setup mirrors checkBolts4Beam_BeamSituation.
                BoltStrengthCheck boltCheck = new BoltStrengthCheck(NAJoints.MomentEndPlate, new UnitsManager(m_joint.Units), BoltReport, m_NAStandard, m_DesignSystem, BoltPattern, dfFu, dfThicknesses, false, 0);
                boltCheck.UsedForChecking = false;


                double dVerticalBoltOffsetOnSecondBeam = getDistBtwPlateAndMainBeamTop(BoltPattern);
                boltCheck.BoltVerticalTopOffset[0] = 0f;
                boltCheck.BoltVerticalTopOffset[1] = 0f;
                boltCheck.ThreadCondition = m_BoltThreadCondition;
                boltCheck.BoltStandard = sBoltType;
                boltCheck.SecBeamWidth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W);
                boltCheck.VerfiyConditions = false;

                eRes = ((int)boltCheck.VerifyConditions() == (int)astEccentricCheckResult.eAstCheckOK) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;


                boltCheck.BoltVerticalTopOffset[1] = (-1) * dVerticalBoltOffsetOnSecondBeam;
                if (m_dfP_proj[nTorsorsIndex] < 0 || Utils.Equals(m_dfP_proj[nTorsorsIndex], 0))
                {
                    boltCheck.OnlyShearForceExists = true;
                }
                if (eRes == eJointStatus.SG_OK)
                {
                    eRes = ((int)boltCheck.Check(m_dfV_proj[nTorsorsIndex], 0, 0, 0) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;
                }
                else
                {
                    boltCheck.Check(m_dfV_proj[nTorsorsIndex], 0, 0, 0);
                }

                if (m_dfP_proj[nTorsorsIndex] > 0 && !Utils.Equals(m_dfP_proj[nTorsorsIndex], 0))
                {
                    if (eRes == eJointStatus.SG_OK)
                    {
                        eRes = ((int)boltCheck.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;
                    }
                    else
                    {
                        boltCheck.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]);
                    }
                }

                if (eRes != eJointStatus.SG_OK)
                {
                    double dfOldBoltDiameter = dfBoltDiameter;

                    // The next diameter goes into the pattern and the joint, and dfBoltDiameter
                    // tracks it as the base for the following lookup.
                    BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(sBoltType, sBoltAssembly, sBoltGrade, dfOldBoltDiameter, out bNewBoltDiameter);
                    m_joint.SetJointParam(BoltPattern.BoltDiameter, "BoltDiameter");
                    dfBoltDiameter = BoltPattern.BoltDiameter;
                }
            }

            // No diameter passed, so the original diameter and Gr1Lines are restored and the check
            // runs once more. The report then shows the original design.
            if (eRes != eJointStatus.SG_OK)
            {
                m_joint.SetJointParam(dfOriginalBoltDiameter, "BoltDiameter");
                dfBoltDiameter = dfOriginalBoltDiameter;
                m_joint.SetJointParam(nGr1Lines, "Gr1Lines");
                BoltPattern.BoltDiameter = dfBoltDiameter;
                getBoltPattern(out BoltPattern, false);

                BoltReport.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
                BoltReport.ConnectionCapacity.resetValues();
                BoltStrengthCheck boltCheck = new BoltStrengthCheck(NAJoints.MomentEndPlate, new UnitsManager(m_joint.Units), BoltReport, m_NAStandard, m_DesignSystem, BoltPattern, dfFu, dfThicknesses, false, 0);
                boltCheck.UsedForChecking = false;

                double dVerticalBoltOffsetOnSecondBeam = getDistBtwPlateAndMainBeamTop(BoltPattern);
                boltCheck.BoltVerticalTopOffset[0] = 0f;
                boltCheck.BoltVerticalTopOffset[1] = 0f;
                boltCheck.ThreadCondition = m_BoltThreadCondition;
                boltCheck.BoltStandard = sBoltType;
                boltCheck.SecBeamWidth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W);
                boltCheck.VerfiyConditions = false;

                eRes = ((int)boltCheck.VerifyConditions() == (int)astEccentricCheckResult.eAstCheckOK) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;

                boltCheck.BoltVerticalTopOffset[1] = (-1) * dVerticalBoltOffsetOnSecondBeam;
                if (m_dfP_proj[nTorsorsIndex] < 0 || Utils.Equals(m_dfP_proj[nTorsorsIndex], 0))
                {
                    boltCheck.OnlyShearForceExists = true;
                }

                if (eRes == eJointStatus.SG_OK)
                {
                    eRes = ((int)boltCheck.Check(m_dfV_proj[nTorsorsIndex], 0, 0, 0) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;
                }
                else
                {
                    boltCheck.Check(m_dfV_proj[nTorsorsIndex], 0, 0, 0);
                }

                if (m_dfP_proj[nTorsorsIndex] > 0 && !Utils.Equals(m_dfP_proj[nTorsorsIndex], 0))
                {
                    if (eRes == eJointStatus.SG_OK)
                    {
                        eRes = ((int)boltCheck.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;
                    }
                    else
                    {
                        boltCheck.BoltStrengthVerificationAtCombinedForces(m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]);
                    }
                }
            }
            else
            {
                // On success the passing diameter is stored in the joint.
                dfBoltDiameter = BoltPattern.BoltDiameter;
                m_joint.SetJointParam(dfBoltDiameter, "BoltDiameter");
            }

            // Only the necessary capacity values from the scratch report are merged.
            Report.ConnectionCapacity.setNecessaryValuesFrom(BoltReport.ConnectionCapacity);

            Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
            // An empty chapter is added and then replaced by the last scratch chapter, so the main
            // report shows only the final attempt.
            Report.Chapter[Report.Chapter.Length - 1] = BoltReport.Chapter[BoltReport.Chapter.Length - 1];

            return eRes;
        }

        /// <summary>
        /// Raises the plate thickness until the plate check passes for one load case, and requests
        /// a new pass when the accepted thickness differs from the starting one.
        /// </summary>
        private eJointStatus presizePlate4Beam_BeamSituation(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus eRes = eJointStatus.SG_NOT_CALCULATED;
            // The original thickness is kept for restoring after the attempts run out.
            double dfOriginalPlateThickness = m_dfPlateThickness;

            double dMainBeamThickness = getMainBeamFaceThickness();
            IProfType pProfileSecBeam = ((IBeam)m_joint.InputObjects[1]).getProfType();
            double dWidthSecBeam = pProfileSecBeam.getGeometricalData(eProfCommonData.PROFCOMMONDATA_H);
            // Up to 10 attempts, each failure raising the thickness. Example in design system 0:
            // starting at 10, the attempts test 10 to 19.
            int iMaxIterations = 10;
            int iAttempts = 0;

            
            JointDesignReport PlateReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            PlateReport.Name = Prompts.Instance["CurrentReport"];

            while (eRes != eJointStatus.SG_OK && iAttempts < iMaxIterations)
            {
                PlateReport.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
                PlateReport.ConnectionCapacity.resetValues();

                EndPlateStrengthCheck plateCheck = new EndPlateStrengthCheck(new UnitsManager(m_joint.Units), PlateReport, m_NAStandard, BoltPattern, m_DesignSystem, m_dfPlateThickness, dMainBeamThickness, m_dfPlateHeight, m_dfPlateWidth, m_PlateMaterial, dWidthSecBeam);
                eRes = ((int)plateCheck.Check(m_dfV_proj[nTorsorsIndex]) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;

                if (eRes != eJointStatus.SG_OK)
                {
                    // The step is 1 in design system 0 and 1.5875 otherwise, which is half the
                    // 3.175 rounding step.
                    if ((int)m_DesignSystem == 0)
                    {
                        m_dfPlateThickness = m_dfPlateThickness + 1;
                    }
                    else
                    {
                        m_dfPlateThickness = m_dfPlateThickness + 1.5875;
                    }
                }
                iAttempts++;
            }
            // All attempts failed, so the thickness is restored in both the joint and the field,
            // and one more check writes the original plate into the report.
            if (eRes != eJointStatus.SG_OK)
            {
                m_joint.SetJointParam(dfOriginalPlateThickness, "PlateThickness");
                m_dfPlateThickness = dfOriginalPlateThickness;

                PlateReport.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
                PlateReport.ConnectionCapacity.resetValues();
                EndPlateStrengthCheck plateCheck = new EndPlateStrengthCheck(new UnitsManager(m_joint.Units), PlateReport, m_NAStandard, BoltPattern, m_DesignSystem, m_dfPlateThickness, dMainBeamThickness, m_dfPlateHeight, m_dfPlateWidth, m_PlateMaterial, dWidthSecBeam);
                eRes = ((int)plateCheck.Check(m_dfV_proj[nTorsorsIndex]) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;
            }
            else
            {
                // The accepted thickness is written to the joint. If it differs from the start,
                // the whole presize pass runs again, because the bolt and weld checks of this pass
                // used the old m_dfPlateThickness.
                m_joint.SetJointParam(m_dfPlateThickness, "PlateThickness");

                if (!Utils.Equals(m_dfPlateThickness, dfOriginalPlateThickness))
                {
                    m_bRedoAllChecking = true;
                }
            }

            Report.ConnectionCapacity.setNecessaryValuesFrom(PlateReport.ConnectionCapacity);

            Report.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
            // The placeholder chapter is replaced by the last scratch chapter.
            Report.Chapter[Report.Chapter.Length - 1] = PlateReport.Chapter[PlateReport.Chapter.Length - 1];

            return eRes;
        }

        /// <summary>
        /// Grows the web and flange weld sizes until the weld check passes for one load case,
        /// starting from a size solved from the strength formula, and writes the accepted sizes to
        /// the joint.
        /// </summary>
        private eJointStatus presizeWeld4Beam_BeamSituation(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus eRes = eJointStatus.SG_NOT_CALCULATED;

            double dfWeldLengthOnWeb;
            double dfWeldLengthOnFlangeTop;
            double dfWeldLengthOnFlangeBottom;

            // The lengths and the all-around merge are the same as in
            // checkWeld4Beam_BeamSituation.
            getWeldLengths(out dfWeldLengthOnWeb, out dfWeldLengthOnFlangeTop, out dfWeldLengthOnFlangeBottom);

            int nAllAround = (int)Utils.getJointParameter(m_joint, "AllAround4EndPlate", (int)eYesNoStr.NO);
            if (nAllAround == (int)eYesNoStr.YES)
            {
                dfWeldLengthOnWeb = dfWeldLengthOnWeb + dfWeldLengthOnFlangeTop + dfWeldLengthOnFlangeBottom;
                dfWeldLengthOnFlangeTop = 0;
                dfWeldLengthOnFlangeBottom = 0;
            }

            double dfResultantForce = Math.Pow(m_dfP[nTorsorsIndex] * m_dfP[nTorsorsIndex] + m_dfV[nTorsorsIndex] * m_dfV[nTorsorsIndex], 0.5);

            double dfWeldThicknessOnWeb = (double)Utils.getJointParameter(m_joint, "EndPlateAtWeb", m_dfDefaultWeldThickness);
            double dfWeldThicknessOnFlangeTop = (double)Utils.getJointParameter(m_joint, "EndPlateAtFlangeTop", m_dfDefaultWeldThickness);
            double dfWeldThicknessOnFlangeBottom = (double)Utils.getJointParameter(m_joint, "EndPlateAtFlangeBottom", m_dfDefaultWeldThickness);

            // The originals are kept for restoring when no size passes.
            double dfOriginalWeldThicknessOnWeb = dfWeldThicknessOnWeb;
            double dfOriginalWeldThicknessOnFlangeTop = dfWeldThicknessOnFlangeTop;
            double dfOriginalWeldThicknessOnFlangeBottom = dfWeldThicknessOnFlangeBottom;
            int nWeldPoz = 1;
            double[] dfThicknesses = new double[2];
            double[] dfFu = new double[2];
            dfThicknesses[0] = m_dfPlateThickness;
            dfThicknesses[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_tw);
            dfFu[0] = m_PlateMaterial.Fu;
            dfFu[1] = m_SecBeamMaterial.Fu;

            double dfAct = 0;
            // The starting size comes from the strength equation solved for size, using the web
            // length only. LRFD example: resultant 100000, length 560, FEXX 413.685 give 0.75 *
            // 0.6 * 413.685 * 0.7071 * 560 ≈ 73716, so the start is about 1.36.
            if (m_NAStandard == NAStandard.LRFD)
            {
                double dfPhi = 0.75;
                // Starting weld size straight from the strength equation. Math.Cos takes radians,
                // so 45° is passed as π/4.
                dfAct = dfResultantForce / (dfPhi * nWeldPoz * 0.6 * m_dfFEXX * Math.Cos(Math.PI / 4) * dfWeldLengthOnWeb);
            }
            else
            {
                // ASD divides the capacity by 2 instead of multiplying it by 0.75, so the start is
                // 1.5 times the LRFD value; the same example gives about 2.03.
                double dfOmega = 2.0;
                dfAct = dfResultantForce / (nWeldPoz * 0.6 * m_dfFEXX * Math.Cos(Math.PI / 4) * dfWeldLengthOnWeb / dfOmega);
            }

            // Each size is raised to the starting size but never lowered.
            if (dfWeldThicknessOnWeb < dfAct)
            {
                dfWeldThicknessOnWeb = dfAct;
            }

            if (dfWeldThicknessOnFlangeTop < dfAct)
            {
                dfWeldThicknessOnFlangeTop = dfAct;
            }

            if (dfWeldThicknessOnFlangeBottom < dfAct)
            {
                dfWeldThicknessOnFlangeBottom = dfAct;
            }

            int iAttempts = 0;

            JointDesignReport WeldReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            WeldReport.Name = Prompts.Instance["CurrentReport"];
            // Up to 10 attempts, and WeldReport collects one chapter per attempt.
            while (eRes != eJointStatus.SG_OK && iAttempts < 10)
            {
                WeldReport.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
                WeldReport.ConnectionCapacity.resetValues();

                WeldStrengthCheck WeldCheck = new WeldStrengthCheck(NAJoints.MomentEndPlate, new UnitsManager(m_joint.Units), WeldReport, m_NAStandard, m_DesignSystem, dfWeldLengthOnWeb, dfWeldThicknessOnWeb, m_dfFEXX, nWeldPoz, dfThicknesses, dfFu, true);
                WeldCheck.WeldLengthAdditional = dfWeldLengthOnFlangeTop;
                WeldCheck.WeldThicknessAdditional = dfWeldThicknessOnFlangeTop;

                WeldCheck.WeldLengthAdditional2 = dfWeldLengthOnFlangeBottom;
                WeldCheck.WeldThicknessAdditional2 = dfWeldThicknessOnFlangeBottom;

                WeldCheck.doCheckMaxWeldSize = false;
                WeldCheck.StrengthCheck1Obj = true;

                eRes = ((int)WeldCheck.Check(dfResultantForce) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;

                if (eRes != eJointStatus.SG_OK)
                {
                    // On odd attempts (1, 3, 5 and so on) the flange sizes grow, provided a flange
                    // weld has positive length. On even attempts, and when no flange weld exists,
                    // the web size grows. With all-around welding the flange lengths are 0, so
                    // only the web grows.
                    if (iAttempts % 2 == 1 && ((dfWeldLengthOnFlangeTop > 0.000001 || dfWeldLengthOnFlangeBottom > 0.000001) &&
                        ((dfWeldLengthOnFlangeTop > 0 && !Utils.Equals(dfWeldLengthOnFlangeTop, 0)) || ((dfWeldLengthOnFlangeBottom > 0) && !Utils.Equals(dfWeldLengthOnFlangeBottom, 0)))))
                    {
                        // The step is 1 in design system 0 and 1.5875 otherwise.
                        if ((int)m_DesignSystem == 0)
                        {
                            dfWeldThicknessOnFlangeTop = dfWeldThicknessOnFlangeTop + 1;
                            dfWeldThicknessOnFlangeBottom = dfWeldThicknessOnFlangeBottom + 1;
                        }
                        else
                        {
                            dfWeldThicknessOnFlangeTop = dfWeldThicknessOnFlangeTop + 1.5875;
                            dfWeldThicknessOnFlangeBottom = dfWeldThicknessOnFlangeBottom + 1.5875;
                        }
                    }
                    else
                    {
                        if ((int)m_DesignSystem == 0)
                        {
                            dfWeldThicknessOnWeb = dfWeldThicknessOnWeb + 1;
                        }
                        else
                        {
                            dfWeldThicknessOnWeb = dfWeldThicknessOnWeb + 1.5875;
                        }
                    }
                }
                iAttempts++;
            }

            // When presizing fails the stored sizes are restored, and the final check runs with
            // the original sizes.
            if (eRes != eJointStatus.SG_OK)
            {
                m_joint.SetJointParam(dfOriginalWeldThicknessOnWeb, "EndPlateAtWeb");
                m_joint.SetJointParam(dfOriginalWeldThicknessOnFlangeTop, "EndPlateAtFlangeTop");
                m_joint.SetJointParam(dfOriginalWeldThicknessOnFlangeBottom, "EndPlateAtFlangeBottom");
                dfWeldThicknessOnWeb = dfOriginalWeldThicknessOnWeb;
                dfWeldThicknessOnFlangeTop = dfOriginalWeldThicknessOnFlangeTop;
                dfWeldThicknessOnFlangeBottom = dfOriginalWeldThicknessOnFlangeBottom;

                WeldReport.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
                WeldReport.ConnectionCapacity.resetValues();
                WeldStrengthCheck WeldCheck = new WeldStrengthCheck(NAJoints.MomentEndPlate, new UnitsManager(m_joint.Units), WeldReport, m_NAStandard, m_DesignSystem, dfWeldLengthOnWeb, dfWeldThicknessOnWeb, m_dfFEXX, nWeldPoz, dfThicknesses, dfFu, true);
                WeldCheck.WeldLengthAdditional = dfWeldLengthOnFlangeTop;
                WeldCheck.WeldThicknessAdditional = dfWeldThicknessOnFlangeTop;

                WeldCheck.WeldLengthAdditional2 = dfWeldLengthOnFlangeBottom;
                WeldCheck.WeldThicknessAdditional2 = dfWeldThicknessOnFlangeBottom;

                WeldCheck.doCheckMaxWeldSize = false;
                WeldCheck.StrengthCheck1Obj = true;

                eRes = ((int)WeldCheck.Check(dfResultantForce) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;
            }
            else
            {
                // The accepted sizes are written back to the joint. Unlike the plate presize, this
                // requests no extra pass.
                m_joint.SetJointParam(dfWeldThicknessOnWeb, "EndPlateAtWeb");
                m_joint.SetJointParam(dfWeldThicknessOnFlangeTop, "EndPlateAtFlangeTop");
                m_joint.SetJointParam(dfWeldThicknessOnFlangeBottom, "EndPlateAtFlangeBottom");
            }

            // Capacity values and the final scratch chapter are moved into the main report.
            Report.ConnectionCapacity.setNecessaryValuesFrom(WeldReport.ConnectionCapacity);

            Report.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
            Report.Chapter[Report.Chapter.Length - 1] = WeldReport.Chapter[WeldReport.Chapter.Length - 1];

            return eRes;


        }

        /// <summary>
        /// Runs the column-flange check pass. Like the beam-to-beam pass it writes the header and
        /// picture, but it has no profile chapter, uses moment-based bolt, plate and weld checks,
        /// and adds a column check for each load case.
        /// </summary>
        private eJointStatus checkJoint4ColumnFlange_BeamSituation()
        {
            eJointStatus eRes = eJointStatus.SG_NOT_CALCULATED;

            bool bShowLoadCaseName;
            this.setDefaultValues(true, out bShowLoadCaseName);

            JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));
            Report.Name = Prompts.Instance["MomentEndPlate_ReportTitle"];

            setInputBeamData(Report);
            try
            {
                AddJointPicture(Report);
            }
            catch (Exception) { }

            RectangularBoltPattern BoltPattern;
            // One pattern is built and used for all load cases.
            this.getBoltPattern(out BoltPattern, false);

            // Do this before all other checks
            double dfWeldLengthFlangeTop;
            double dfWeldLengthFlangeBottom;
            double dfWeldLengthWeb;
            // The lengths are computed once, before the case loop.
            getWeldLengths(out dfWeldLengthWeb, out dfWeldLengthFlangeTop, out dfWeldLengthFlangeBottom);

            for (int nTorsorsIndex = 0; nTorsorsIndex < m_sCaseName.Length; nTorsorsIndex++)
            {
                if (bShowLoadCaseName)
                {
                    Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[nTorsorsIndex]));
                }
                // The projected axial force is made non-negative, which changes the shared array
                // for the rest of this pass.
                m_dfP_proj[nTorsorsIndex] = Math.Abs(m_dfP_proj[nTorsorsIndex]);

                if (nTorsorsIndex == 0)
                {
                    eRes = this.checkBolts4ColumnFlange_BeamSituation(Report, BoltPattern, nTorsorsIndex);
                }
                else
                {
                    if (this.checkBolts4ColumnFlange_BeamSituation(Report, BoltPattern, nTorsorsIndex) == eJointStatus.SG_FAILED)
                    {
                        eRes = eJointStatus.SG_FAILED;
                    }
                }
                if (this.checkPlate4ColumnFlange_BeamSituation(Report, BoltPattern, nTorsorsIndex) == eJointStatus.SG_FAILED)
                {
                    eRes = eJointStatus.SG_FAILED;
                }

                
                // With all-around welding the lengths merge into one weld checked in position 2.
                // The merge repeats for every case, but after the first case the flange lengths
                // are already 0, so the web length stays the same.
                int nAllAround = (int)Utils.getJointParameter(m_joint, "AllAround4EndPlate", (int)eYesNoStr.NO);
                if (nAllAround == (int)eYesNoStr.YES)
                {
                    dfWeldLengthWeb = dfWeldLengthWeb + dfWeldLengthFlangeTop + dfWeldLengthFlangeBottom;
                    dfWeldLengthFlangeTop = 0;
                    dfWeldLengthFlangeBottom = 0;

                    if (this.checkWeld4ColumnFlange_BeamSituation(Report, dfWeldLengthWeb, 0, 2, nTorsorsIndex) == eJointStatus.SG_FAILED)
                    {
                        eRes = eJointStatus.SG_FAILED;
                    }
                }
                else
                {
                    // Otherwise the web weld is checked in position 0, and both flange welds
                    // together in position 1.
                    if (this.checkWeld4ColumnFlange_BeamSituation(Report, dfWeldLengthWeb, 0, 0, nTorsorsIndex) == eJointStatus.SG_FAILED)
                    {
                        eRes = eJointStatus.SG_FAILED;
                    }
                    if (this.checkWeld4ColumnFlange_BeamSituation(Report, dfWeldLengthFlangeTop, dfWeldLengthFlangeBottom, 1, nTorsorsIndex) == eJointStatus.SG_FAILED)
                    {
                        eRes = eJointStatus.SG_FAILED;
                    }
                }
                // The column is checked for every case.
                if (this.checkColumn(Report, nTorsorsIndex) == eJointStatus.SG_FAILED)
                {
                    eRes = eJointStatus.SG_FAILED;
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
            return eRes;
        }

        /// <summary>
        /// Checks the bolts of one load case under moment, projected axial force and projected
        /// shear, splitting the rows into moment and shear groups.
        /// </summary>
        private eJointStatus checkBolts4ColumnFlange_BeamSituation(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus eRes;

            // Plate and main member face thicknesses. Unlike the beam-to-beam bolt check, no Fu
            // values are passed.
            double[] dfThicknesses = new double[2];
            dfThicknesses[0] = m_dfPlateThickness;
            dfThicknesses[1] = getMainBeamFaceThickness();

            bool bMainBeamRotated = false;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bMainBeamRotated, true);
            double dfDistanceBtwWeightCenters = 0;
            int nNumberOfMomentCapableBolts = 0;
            int nNumberOfShearCapableBolts = 0;
            // Splits the rows into moment and shear groups and finds the lever arm between their
            // centers.
            computeBoltData4ColumnFlange_BeamSituation(BoltPattern, out dfDistanceBtwWeightCenters, out nNumberOfMomentCapableBolts, out nNumberOfShearCapableBolts);

            Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);

            // The last argument is true when the main member is not rotated. m_dfBoltFlangeDist
            // from computeJointSituation is passed as well.
            BoltStrengthCheck_MomentEndPlate boltCheck = new BoltStrengthCheck_MomentEndPlate(NAJoints.MomentEndPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, BoltPattern, dfThicknesses, dfDistanceBtwWeightCenters, nNumberOfMomentCapableBolts, nNumberOfShearCapableBolts, m_dfBoltFlangeDist, !bMainBeamRotated);

            double dfBoltOffsetCenterLeft = 0;
            double dfBoltOffsetCenterRight = 0;

            // Offsets of the outer bolt columns from the main member's edges: (main
            // PROFCOMMONDATA_W - BoltPattern.HorizLength) / 2, minus BoltPattern.ehL or
            // BoltPattern.ehR. Example: 300 and 200 give 50 before that subtraction.
            dfBoltOffsetCenterLeft = ((((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W) - BoltPattern.HorizLength) / 2) - BoltPattern.ehL;
            dfBoltOffsetCenterRight = ((((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W) - BoltPattern.HorizLength) / 2) - BoltPattern.ehR;
            boltCheck.BoltStandard = (string)Utils.getJointParameter(m_joint, "BoltType", "6914");
            boltCheck.SecBeamWidth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W);
            boltCheck.BoltHorizontalRightOffset[1] = dfBoltOffsetCenterRight;
            boltCheck.BoltHorizontalLeftOffset[1] = dfBoltOffsetCenterLeft;

            // Moment, projected axial force and projected shear are checked together.
            eRes = ((int)boltCheck.Check(m_dfM[nTorsorsIndex], m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;

            return eRes;
        }

        /// <summary>
        /// Checks the end plate of one load case under the flange force that the moment produces.
        /// </summary>
        private eJointStatus checkPlate4ColumnFlange_BeamSituation(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus eRes = eJointStatus.SG_NOT_CALCULATED;

            double dMainBeamThickness = getMainBeamFaceThickness();
            IProfType pProfileSecBeam = ((IBeam)m_joint.InputObjects[1]).getProfType();
            double dfwSecBeam = pProfileSecBeam.getGeometricalData(eProfCommonData.PROFCOMMONDATA_H);
            // The flange force is the moment divided by (PROFCOMMONDATA_H - PROFCOMMONDATA_Tf) of
            // the secondary member, plus half the projected axial force. Example: M 50, H 300, Tf
            // 10 and P 20 give 50 * 1000 / 290 + 10 ≈ 182.4.
            double dfN = m_dfM[nTorsorsIndex] * 1000 / (dfwSecBeam - pProfileSecBeam.getGeometricalData(eProfCommonData.PROFCOMMONDATA_Tf)) + m_dfP_proj[nTorsorsIndex] / 2;

            Report.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);

            EndPlateStrengthCheck plateCheck = new EndPlateStrengthCheck(new UnitsManager(m_joint.Units), Report, m_NAStandard, BoltPattern, m_DesignSystem, m_dfPlateThickness, dMainBeamThickness, m_dfPlateHeight, m_dfPlateWidth, m_PlateMaterial, dfwSecBeam);
            // Column mode, with the bending length from getPlateBindingLength. That length depends
            // on the moment's sign and on m_dTopDistBtwSecBeamAndPlate.
            plateCheck.ColumnSituation = true;
            plateCheck.PlateBendingLength = getPlateBindingLength(BoltPattern, nTorsorsIndex);

            eRes = ((int)plateCheck.Check(dfN) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;

            return eRes;
        }

        /// <summary>
        /// Checks one weld group of one load case against the flange force. nWeldPoz 0 is the web
        /// weld, 1 the two flange welds and 2 the all-around weld.
        /// </summary>
        private eJointStatus checkWeld4ColumnFlange_BeamSituation(JointDesignReport Report, double dWeldLength, double dWeldLengthAdditional, int nWeldPoz, int nTorsorsIndex)
        {
            eJointStatus eRes = eJointStatus.SG_NOT_CALCULATED;

            IProfType pProfileSecBeam = ((IBeam)m_joint.InputObjects[1]).getProfType();
            double dfWidthSecBeam = pProfileSecBeam.getGeometricalData(eProfCommonData.PROFCOMMONDATA_H);
            // Same flange force as the plate check.
            double dfN = m_dfM[nTorsorsIndex] * 1000 / (dfWidthSecBeam - pProfileSecBeam.getGeometricalData(eProfCommonData.PROFCOMMONDATA_Tf)) + m_dfP_proj[nTorsorsIndex] / 2;

            double dfWeldThickness1 = 0;
            double dfWeldThickness2 = 0;

            // Positions 0 and 2 use the web weld size. Position 1 uses the top flange size for the
            // main weld and the bottom flange size for the additional weld.
            switch (nWeldPoz)
            {
                case 0:
                case 2:
                    dfWeldThickness1 = (double)Utils.getJointParameter(m_joint, "EndPlateAtWeb", m_dfDefaultWeldThickness);
                    break;

                case 1:
                    dfWeldThickness1 = (double)Utils.getJointParameter(m_joint, "EndPlateAtFlangeTop", m_dfDefaultWeldThickness);
                    dfWeldThickness2 = (double)Utils.getJointParameter(m_joint, "EndPlateAtFlangeBottom", m_dfDefaultWeldThickness);
                    break;
            }

            // One seam in every position.
            int nNumberOfSeams = 1;

            double[] dfThicknesses = new double[2];
            double[] dfFu = new double[2];
            dfThicknesses[0] = m_dfPlateThickness;
            // The second ply is the secondary web (PROFCOMMONDATA_tw) in positions 0 and 2, and
            // its PROFCOMMONDATA_Tf in position 1.
            if (nWeldPoz == 0 || nWeldPoz == 2)
            {
                dfThicknesses[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_tw);
            }
            else
            {
                dfThicknesses[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_Tf);
            }
            dfFu[0] = m_PlateMaterial.Fu;
            dfFu[1] = m_SecBeamMaterial.Fu;

            // The chapter title follows the position.
            if (nWeldPoz == 0)
            {
                Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnWeb"]);
            }
            else if (nWeldPoz == 1)
            {
                Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnFlange"]);
            }
            else
            {
                Report.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
            }

            // The additional weld has length dWeldLengthAdditional. In positions 0 and 2 the
            // callers pass 0, and the second size stays 0.
            WeldStrengthCheck WeldCheck = new WeldStrengthCheck(NAJoints.MomentEndPlate, new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, dWeldLength, dfWeldThickness1, m_dfFEXX, nNumberOfSeams, dfThicknesses, dfFu, true);
            WeldCheck.WeldLengthAdditional = dWeldLengthAdditional;
            WeldCheck.WeldThicknessAdditional = dfWeldThickness2;
            WeldCheck.doCheckMaxWeldSize = false;
            WeldCheck.StrengthCheck1Obj = true;
            WeldCheck.ColumnFlangeSituation = true;
            eRes = ((int)WeldCheck.Check(dfN) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;

            return eRes;
        }

        /// <summary>
        /// Checks the column main member under the flange force. It passes the web polygon area,
        /// both profiles, the plate and weld sizes, and the distance to the column end, then adds
        /// whichever stiffeners and doublers the parameters enable.
        /// </summary>
        private eJointStatus checkColumn(JointDesignReport Report, int nTorsorsIndex)
        {
            eJointStatus eRes = eJointStatus.SG_NOT_CALCULATED;

            // Get Pwb Value
            double dWeb = ((IBeam)m_joint.InputObjects[0]).getProfType().getOuterAugPolygon(true, 0, true, true).Area;
            IProfType pProfileSecBeam = ((IBeam)m_joint.InputObjects[1]).getProfType();
            double dfwSecBeam = pProfileSecBeam.getGeometricalData(eProfCommonData.PROFCOMMONDATA_H);
            // Same flange force as the plate and weld checks.
            double dfN = m_dfM[nTorsorsIndex] * 1000 / (dfwSecBeam - pProfileSecBeam.getGeometricalData(eProfCommonData.PROFCOMMONDATA_Tf)) + m_dfP_proj[nTorsorsIndex] / 2;

            // Profile data for both members, passed to the column check.
            ProfileData crsMainProfile = new ProfileData();
            ProfileData crsSecondProfile = new ProfileData();

            Utils.setProfileData((IBeam)m_joint.InputObjects[0], ref crsMainProfile);
            Utils.setProfileData((IBeam)m_joint.InputObjects[1], ref crsSecondProfile);

            // The weld size comes from the web parameter when welding is all around, and from the
            // top flange parameter otherwise.
            int nAllAround = (int)Utils.getJointParameter(m_joint, "AllAround4EndPlate", (int)eYesNoStr.NO);
            double dfWeldThickness;
            if (nAllAround == (int)eYesNoStr.YES)
            {
                dfWeldThickness = (double)Utils.getJointParameter(m_joint, "EndPlateAtWeb", m_dfDefaultWeldThickness);
            }
            else
            {
                dfWeldThickness = (double)Utils.getJointParameter(m_joint, "EndPlateAtFlangeTop", m_dfDefaultWeldThickness);
            }

            // Smallest distance from either end plane of the main member to either end origin of
            // the secondary member.
            double dfK = computeDistBtwSecBeamAndColTop((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1]);

            Report.AddChapter(Prompts.Instance["JCheck_ColumnChecking"]);

            ColumnStrengthCheck_MomentEndPlate ColCheck = new ColumnStrengthCheck_MomentEndPlate(new UnitsManager(m_joint.Units), Report, m_NAStandard, m_DesignSystem, dWeb, m_MainBeamMaterial, crsMainProfile, crsSecondProfile, m_dfPlateThickness, dfWeldThickness, dfK, m_dfPlateWidth);

            // Reinforcement options are read as integers, and any nonzero web doubler or sloped
            // stiffener value enables that element.
            int nWebDbl = (int)Utils.getJointParameter(m_joint, "WebDoubler", 0);
            int nSlopedStiff = (int)Utils.getJointParameter(m_joint, "StiffenerSloped", (int)eYesNo.NO);
            int nTopStiff = (int)Utils.getJointParameter(m_joint, "StiffenerTop", (int)eYesNo.NO);
            int nBottomStiff = (int)Utils.getJointParameter(m_joint, "StiffenerBottom", (int)eYesNo.NO);

            if (nWebDbl == 0)
            {
                ColCheck.bWebDoubler = false;
            }
            else
            {
                ColCheck.bWebDoubler = true;
            }

            if (nSlopedStiff == 0)
            {
                ColCheck.bSlopedStiff = false;
            }
            else
            {
                ColCheck.bSlopedStiff = true;
            }

            // Transverse stiffeners count only when both the top and the bottom one are present.
            if (nTopStiff == 0 || nBottomStiff == 0)
            {
                ColCheck.bTransverseStiff = false;
            }
            else
            {
                ColCheck.bTransverseStiff = true;
            }

            ColCheck.dFEXX = m_dfFEXX;
            // Transverse data comes from getTraStiffData for two stiffeners. The corner size
            // defaults to the main member's PROFCOMMONDATA_M8.
            if (ColCheck.bTransverseStiff == true)
            {
                double dLength = 0;
                double dThickness = 0;
                double dWidth = 0;
                bool bFullLength = true;
                getTraStiffData(out dLength, out dThickness, out dWidth, out bFullLength);

                int nTraStiffAtWeb = (int)Utils.getJointParameter(m_joint, "StiffenerAtWebType", 1011);
                int nTraStiffAtFlange = (int)Utils.getJointParameter(m_joint, "StiffenerAtFlangeType", 1011);

                ColCheck.traStiff.dLength = dLength;
                ColCheck.traStiff.dThick = dThickness;
                ColCheck.traStiff.dWidth = dWidth;
                ColCheck.traStiff.bFullLen = bFullLength;
                ColCheck.traStiff.sMaterial = m_TraStiffMaterial;
                ColCheck.traStiff.nNoStiff = 2;
                ColCheck.traStiff.dCornerSize = (double)Utils.getJointParameter(m_joint, "CornerFinishSize", ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_M8));
                ColCheck.traStiff.dWeldThickFlange = (double)Utils.getJointParameter(m_joint, "StiffenerAtFlange", m_dfDefaultWeldThickness);
                ColCheck.traStiff.dWeldThickWeb = (double)Utils.getJointParameter(m_joint, "StiffenerAtWeb", m_dfDefaultWeldThickness);
                // A type value of 1011 at the web or flange means two seams there, and any other
                // value means one.
                if (nTraStiffAtWeb == 1011)
                {
                    ColCheck.traStiff.nWebWeldNoSeams = 2;
                }
                else
                {
                    ColCheck.traStiff.nWebWeldNoSeams = 1;
                }

                if (nTraStiffAtFlange == 1011)
                {
                    ColCheck.traStiff.nFlangeWeldNoSeams = 2;
                }
                else
                {
                    ColCheck.traStiff.nFlangeWeldNoSeams = 1;
                }
            }

            // Web doubler dimensions come from getWebDblData, welded with one seam.
            if (ColCheck.bWebDoubler == true)
            {
                double dDistToSecBeamTop = 0;
                double dHeight = 0;
                double dLength = 0;
                double dThick = 0;
                int nNoWebDbl = 1;
                getWebDblData(out dDistToSecBeamTop, out dHeight, out dLength, out dThick, out nNoWebDbl);

                ColCheck.webDbl.dLength = dLength;
                ColCheck.webDbl.dHeight = dHeight;
                ColCheck.webDbl.dThick = dThick;
                ColCheck.webDbl.nNoStiff = nNoWebDbl;
                ColCheck.webDbl.dTopOffset = dDistToSecBeamTop;
                ColCheck.webDbl.sMaterial = m_WebDblMaterial;
                ColCheck.webDbl.dWeldThick = (double)Utils.getJointParameter(m_joint, "WebDoublerWeld", m_dfDefaultWeldThickness);
                ColCheck.webDbl.nNoSeams = 1;

            }
            // Sloped stiffener: the angle comes from getSlopedStiffData, the thickness defaults to
            // the secondary flange, and the width is the main member's PROFCOMMONDATA_W minus its
            // PROFCOMMONDATA_tw.
            if (ColCheck.bSlopedStiff == true)
            {
                double dfWT = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_Tf);
                double dfDC = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_tw);
                double dfWC = ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W);

                double dAlpha;
                getSlopedStiffData(out dAlpha);
                ColCheck.slopStiff.dAlpha = dAlpha;
                ColCheck.slopStiff.nNoStiff = 2;
                ColCheck.slopStiff.dThick = (double)Utils.getJointParameter(m_joint, "ThicknessSloped", dfWT);
                ColCheck.slopStiff.dLength = (double)Utils.getJointParameter(m_joint, "ValueSloped", 0.0);
                ColCheck.slopStiff.dWidth = dfWC - dfDC;
                ColCheck.slopStiff.sMaterial = m_TraStiffMaterial;
                ColCheck.slopStiff.dWeldThick = (double)Utils.getJointParameter(m_joint, "SlopedStiffenerWeld", m_dfDefaultWeldThickness);
                ColCheck.slopStiff.nNoSeams = 1;
                ColCheck.slopStiff.dCornerSize = (double)Utils.getJointParameter(m_joint, "CornerFinishSize", ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_M8));

                // Full length applies only when LengthSloped equals LENGTH_FULL, which is also the
                // default.
                if ((int)Utils.getJointParameter(m_joint, "LengthSloped", (int)eLengthOptions.LENGTH_FULL) == (int)eLengthOptions.LENGTH_FULL)
                {
                    ColCheck.slopStiff.bFullLen = true;
                }
                else
                {
                    ColCheck.slopStiff.bFullLen = false;
                }
            }
            eRes = ((int)ColCheck.Check(dfN) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;

            return eRes;
        }

        /// <summary>
        /// Presize pass for the column-flange layout. It uses the same redo loop as the
        /// beam-to-beam presize and rebuilds the pattern and the weld lengths for every load case.
        /// </summary>
        private eJointStatus presizeJoint4ColumnFlange_BeamSituation()
        {
            eJointStatus eRes = eJointStatus.SG_NOT_CALCULATED;
            bool bShowLoadCaseName;
            this.setDefaultValues(false, out bShowLoadCaseName);

            RectangularBoltPattern BoltPattern;
            this.SetPresizeValues(out BoltPattern);
            m_bRedoAllChecking = false;
            do
            {
                m_bRedoAllChecking = false;
                JointDesignReport Report = new JointDesignReport(new UnitsManager(m_joint.Units));
                Report.Name = Prompts.Instance["MomentEndPlate_ReportTitle"];

                setInputBeamData(Report);
                try
                {
                    AddJointPicture(Report);
                }
                catch (Exception) { }

                for (int nTorsorsIndex = 0; nTorsorsIndex < m_sCaseName.Length; nTorsorsIndex++)
                {
                    if (bShowLoadCaseName)
                    {
                        Report.AddChapter(GenericString.Format(Prompts.Instance["LoadingCaseName"], m_sCaseName[nTorsorsIndex]));
                    }

                    // As in the check pass, the projected axial force is made non-negative.
                    m_dfP_proj[nTorsorsIndex] = Math.Abs(m_dfP_proj[nTorsorsIndex]);
                    // Rebuilt for each case, because an earlier case may have changed the bolt
                    // diameter in the joint.
                    getBoltPattern(out BoltPattern, false);

                    if (nTorsorsIndex == 0)
                    {
                        eRes = this.presizeBolts4ColumnFlange_BeamSituation(Report, ref BoltPattern, nTorsorsIndex);
                    }
                    else
                    {
                        if (this.presizeBolts4ColumnFlange_BeamSituation(Report, ref BoltPattern, nTorsorsIndex) == eJointStatus.SG_FAILED)
                        {
                            eRes = eJointStatus.SG_FAILED;
                        }
                    }

                    if (this.presizePlate4ColumnFlange_BeamSituation(Report, BoltPattern, nTorsorsIndex) == eJointStatus.SG_FAILED)
                    {
                        eRes = eJointStatus.SG_FAILED;
                    }

                    double dfWeldLengthFlangeTop;
                    double dfWeldLengthFlangeBottom;
                    double dfWeldLengthWeb;
                    // The weld lengths are recomputed for each case, so the all-around merge
                    // starts from fresh values.
                    getWeldLengths(out dfWeldLengthWeb, out dfWeldLengthFlangeTop, out dfWeldLengthFlangeBottom);

                    
                    int nAllAround = (int)Utils.getJointParameter(m_joint, "AllAround4EndPlate", (int)eYesNoStr.NO);
                    if (nAllAround == (int)eYesNoStr.YES)
                    {
                        dfWeldLengthWeb = dfWeldLengthWeb + dfWeldLengthFlangeTop + dfWeldLengthFlangeBottom;
                        dfWeldLengthFlangeTop = 0;
                        dfWeldLengthFlangeBottom = 0;

                        if (this.presizeWeld4ColumnFlange_BeamSituation(Report, dfWeldLengthWeb, 0, 2, nTorsorsIndex) == eJointStatus.SG_FAILED)
                        {
                            eRes = eJointStatus.SG_FAILED;
                        }
                    }
                    else
                    {
                        if (this.presizeWeld4ColumnFlange_BeamSituation(Report, dfWeldLengthWeb, 0, 0, nTorsorsIndex) == eJointStatus.SG_FAILED)
                        {
                            eRes = eJointStatus.SG_FAILED;
                        }
                        if (this.presizeWeld4ColumnFlange_BeamSituation(Report, dfWeldLengthFlangeTop, dfWeldLengthFlangeBottom, 1, nTorsorsIndex) == eJointStatus.SG_FAILED)
                        {
                            eRes = eJointStatus.SG_FAILED;
                        }
                    }
                    // The column is checked but not presized.
                    if (this.checkColumn(Report, nTorsorsIndex) == eJointStatus.SG_FAILED)
                    {
                        eRes = eJointStatus.SG_FAILED;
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
            } while (m_bRedoAllChecking);
            return eRes;
        }

        /// <summary>
        /// Bolt diameter search for one load case in the column-flange layout. The row split, lever
        /// arm and edge offsets are recomputed for each new pattern.
        /// </summary>
        private eJointStatus presizeBolts4ColumnFlange_BeamSituation(JointDesignReport Report, ref RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            // Starts as failed so that at least one attempt runs.
            eJointStatus eRes = eJointStatus.SG_FAILED;
            int nGr1Lines = (int)Utils.getJointParameter(m_joint, "Gr1Lines", 1);
            double dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltDiameter", 16.0);
            double dfOriginalBoltDiameter = dfBoltDiameter;

            string sBoltType = (string)Utils.getJointParameter(m_joint, "BoltType", "6914");
            string sBoltAssembly = (string)Utils.getJointParameter(m_joint, "BoltAssembly", "Mu2S");
            string sBoltGrade = (string)Utils.getJointParameter(m_joint, "BoltGrade", "10.9");

            bool bNewBoltDiameter = true;

            double[] dfThicknesses = new double[2];
            dfThicknesses[0] = m_dfPlateThickness;
            dfThicknesses[1] = getMainBeamFaceThickness();
            bool bMainBeamRotated = false;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bMainBeamRotated, true);



            JointDesignReport BoltReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            BoltReport.Name = Prompts.Instance["CurrentReport"];
            // Same diameter loop as the beam-to-beam bolt presize, ending on a pass or when no
            // further diameter exists.
            while (eRes != eJointStatus.SG_OK && bNewBoltDiameter != false)
            {
                getBoltPattern(out BoltPattern, false);

                double dfDistanceBtwWeightCenters = 0;
                int nNumberOfMomentCapableBolts = 0;
                int nNumberOfShearCapableBolts = 0;
                computeBoltData4ColumnFlange_BeamSituation(BoltPattern, out dfDistanceBtwWeightCenters, out nNumberOfMomentCapableBolts, out nNumberOfShearCapableBolts);


                double dfBoltOffsetCenterLeft = 0;
                double dfBoltOffsetCenterRight = 0;

                // Same edge offsets as in checkBolts4ColumnFlange_BeamSituation.
                dfBoltOffsetCenterLeft = ((((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W) - BoltPattern.HorizLength) / 2) - BoltPattern.ehL;
                dfBoltOffsetCenterRight = ((((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W) - BoltPattern.HorizLength) / 2) - BoltPattern.ehR;

                BoltReport.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
                BoltReport.ConnectionCapacity.resetValues();
                BoltStrengthCheck_MomentEndPlate boltCheck = new BoltStrengthCheck_MomentEndPlate(NAJoints.MomentEndPlate, new UnitsManager(m_joint.Units), BoltReport, m_NAStandard, m_DesignSystem, BoltPattern, dfThicknesses, dfDistanceBtwWeightCenters, nNumberOfMomentCapableBolts, nNumberOfShearCapableBolts, m_dfBoltFlangeDist, !bMainBeamRotated);

                boltCheck.BoltStandard = (string)Utils.getJointParameter(m_joint, "BoltType", "6914");
                boltCheck.SecBeamWidth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W);
                boltCheck.BoltHorizontalRightOffset[1] = dfBoltOffsetCenterRight;
                boltCheck.BoltHorizontalLeftOffset[1] = dfBoltOffsetCenterLeft;

                eRes = ((int)boltCheck.Check(m_dfM[nTorsorsIndex], m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;

                if (eRes != eJointStatus.SG_OK)
                {
                    double dfOldBoltDiameter = dfBoltDiameter;

                    BoltPattern.BoltDiameter = Utils.getNextAvailableBoltDiameter(sBoltType, sBoltAssembly, sBoltGrade, dfOldBoltDiameter, out bNewBoltDiameter);
                    m_joint.SetJointParam(BoltPattern.BoltDiameter, "BoltDiameter");
                    dfBoltDiameter = BoltPattern.BoltDiameter;
                }
            }

            // No diameter passed, so the original diameter and Gr1Lines are restored and the check
            // runs once more for the report.
            if (eRes != eJointStatus.SG_OK)
            {
                m_joint.SetJointParam(dfOriginalBoltDiameter, "BoltDiameter");
                dfBoltDiameter = dfOriginalBoltDiameter;

                m_joint.SetJointParam(nGr1Lines, "Gr1Lines");
                BoltPattern.BoltDiameter = dfBoltDiameter;
                getBoltPattern(out BoltPattern, false);

                double dfDistanceBtwWeightCenters = 0;
                int nNumberOfMomentCapableBolts = 0;
                int nNumberOfShearCapableBolts = 0;
                computeBoltData4ColumnFlange_BeamSituation(BoltPattern, out dfDistanceBtwWeightCenters, out nNumberOfMomentCapableBolts, out nNumberOfShearCapableBolts);

                double dfBoltOffsetCenterLeft = 0;
                double dfBoltOffsetCenterRight = 0;

                dfBoltOffsetCenterLeft = ((((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W) - BoltPattern.HorizLength) / 2) - BoltPattern.ehL;
                dfBoltOffsetCenterRight = ((((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W) - BoltPattern.HorizLength) / 2) - BoltPattern.ehR;

                BoltReport.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
                BoltReport.ConnectionCapacity.resetValues();
                BoltStrengthCheck_MomentEndPlate boltCheck = new BoltStrengthCheck_MomentEndPlate(NAJoints.MomentEndPlate, new UnitsManager(m_joint.Units), BoltReport, m_NAStandard, m_DesignSystem, BoltPattern, dfThicknesses, dfDistanceBtwWeightCenters, nNumberOfMomentCapableBolts, nNumberOfShearCapableBolts, m_dfBoltFlangeDist, !bMainBeamRotated);

                boltCheck.BoltStandard = (string)Utils.getJointParameter(m_joint, "BoltType", "6914");
                boltCheck.SecBeamWidth = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W);
                boltCheck.BoltHorizontalRightOffset[1] = dfBoltOffsetCenterRight;
                boltCheck.BoltHorizontalLeftOffset[1] = dfBoltOffsetCenterLeft;

                eRes = ((int)boltCheck.Check(m_dfM[nTorsorsIndex], m_dfP_proj[nTorsorsIndex], m_dfV_proj[nTorsorsIndex]) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;
            }
            else
            {
                dfBoltDiameter = BoltPattern.BoltDiameter;
                m_joint.SetJointParam(dfBoltDiameter, "BoltDiameter");
            }

            // Capacity values and the final chapter go into the main report.
            Report.ConnectionCapacity.setNecessaryValuesFrom(BoltReport.ConnectionCapacity);

            Report.AddChapter(Prompts.Instance["JCheck_BoltChecking"]);
            Report.Chapter[Report.Chapter.Length - 1] = BoltReport.Chapter[BoltReport.Chapter.Length - 1];
            return eRes;
        }

        /// <summary>
        /// Grows the plate thickness for one load case under the flange force, using the column
        /// bending length, and flags a new pass when the thickness changes.
        /// </summary>
        private eJointStatus presizePlate4ColumnFlange_BeamSituation(JointDesignReport Report, RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            eJointStatus eRes = eJointStatus.SG_NOT_CALCULATED;
            double dfOriginalPlateThickness = m_dfPlateThickness;

            double dMainBeamThickness = getMainBeamFaceThickness();
            IProfType pProfileSecBeam = ((IBeam)m_joint.InputObjects[1]).getProfType();
            double dfwSecBeam = pProfileSecBeam.getGeometricalData(eProfCommonData.PROFCOMMONDATA_H);
            // The flange force is computed once, because it does not depend on the plate
            // thickness.
            double dfN = m_dfM[nTorsorsIndex] * 1000 / (dfwSecBeam - pProfileSecBeam.getGeometricalData(eProfCommonData.PROFCOMMONDATA_Tf)) + m_dfP_proj[nTorsorsIndex] / 2;

            int iMaxIterations = 10;
            int iAttempts = 0;

            JointDesignReport PlateReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            PlateReport.Name = Prompts.Instance["CurrentReport"];
            // Same 10-attempt growth as the beam-to-beam plate presize, with the steps 1 or
            // 1.5875.
            while (eRes != eJointStatus.SG_OK && iAttempts < iMaxIterations)
            {
                PlateReport.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
                PlateReport.ConnectionCapacity.resetValues();
                EndPlateStrengthCheck plateCheck = new EndPlateStrengthCheck(new UnitsManager(m_joint.Units), PlateReport, m_NAStandard, BoltPattern, m_DesignSystem, m_dfPlateThickness, dMainBeamThickness, m_dfPlateHeight, m_dfPlateWidth, m_PlateMaterial, dfwSecBeam);
                plateCheck.ColumnSituation = true;
                plateCheck.PlateBendingLength = getPlateBindingLength(BoltPattern, nTorsorsIndex);

                eRes = ((int)plateCheck.Check(dfN) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;

                if (eRes != eJointStatus.SG_OK)
                {
                    if ((int)m_DesignSystem == 0)
                    {
                        m_dfPlateThickness = m_dfPlateThickness + 1;
                    }
                    else
                    {
                        m_dfPlateThickness = m_dfPlateThickness + 1.5875;
                    }
                }
                iAttempts++;
            }
            if (eRes != eJointStatus.SG_OK)
            {
                m_joint.SetJointParam(dfOriginalPlateThickness, "PlateThickness");
                m_dfPlateThickness = dfOriginalPlateThickness;

                PlateReport.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
                PlateReport.ConnectionCapacity.resetValues();
                EndPlateStrengthCheck plateCheck = new EndPlateStrengthCheck(new UnitsManager(m_joint.Units), PlateReport, m_NAStandard, BoltPattern, m_DesignSystem, m_dfPlateThickness, dMainBeamThickness, m_dfPlateHeight, m_dfPlateWidth, m_PlateMaterial, dfwSecBeam);
                plateCheck.ColumnSituation = true;
                plateCheck.PlateBendingLength = getPlateBindingLength(BoltPattern, nTorsorsIndex);

                eRes = ((int)plateCheck.Check(dfN) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;
            }
            else
            {
                // A changed thickness triggers another full pass.
                m_joint.SetJointParam(m_dfPlateThickness, "PlateThickness");

                if (!Utils.Equals(m_dfPlateThickness, dfOriginalPlateThickness))
                {
                    m_bRedoAllChecking = true;
                }
            }

            Report.ConnectionCapacity.setNecessaryValuesFrom(PlateReport.ConnectionCapacity);

            Report.AddChapter(Prompts.Instance["JCheck_PlateChecking"]);
            Report.Chapter[Report.Chapter.Length - 1] = PlateReport.Chapter[PlateReport.Chapter.Length - 1];
            return eRes;
        }

        /// <summary>
        /// Grows the weld sizes of one weld group for one load case under the flange force, and
        /// writes the result to the parameters that group reads.
        /// </summary>
        private eJointStatus presizeWeld4ColumnFlange_BeamSituation(JointDesignReport Report, double dWeldLength, double dWeldLengthAdditional, int nWeldPoz, int nTorsorsIndex)
        {
            eJointStatus eRes = eJointStatus.SG_NOT_CALCULATED;
            IProfType pProfileSecBeam = ((IBeam)m_joint.InputObjects[1]).getProfType();
            double dfWidthSecBeam = pProfileSecBeam.getGeometricalData(eProfCommonData.PROFCOMMONDATA_H);
            // Flange force for this weld. Its absolute value sets the starting size.
            double dfN = m_dfM[nTorsorsIndex] * 1000 / (dfWidthSecBeam - pProfileSecBeam.getGeometricalData(eProfCommonData.PROFCOMMONDATA_Tf)) + m_dfP_proj[nTorsorsIndex] / 2;

            double dfWeldThickness1 = 0;
            double dfWeldThickness2 = 0;

            switch (nWeldPoz)
            {
                case 0:
                case 2:
                    dfWeldThickness1 = (double)Utils.getJointParameter(m_joint, "EndPlateAtWeb", m_dfDefaultWeldThickness);
                    break;

                case 1:
                    dfWeldThickness1 = (double)Utils.getJointParameter(m_joint, "EndPlateAtFlangeTop", m_dfDefaultWeldThickness);
                    dfWeldThickness2 = (double)Utils.getJointParameter(m_joint, "EndPlateAtFlangeBottom", m_dfDefaultWeldThickness);
                    break;
            }

            // The originals are kept for restoring.
            double dfOriginalWeldThickness1 = dfWeldThickness1;
            double dfOriginalWeldThickness2 = dfWeldThickness2;

            int nNumberOfSeams = 1;

            double[] dfThicknesses = new double[2];
            double[] dfFu = new double[2];
            dfThicknesses[0] = m_dfPlateThickness;
            if (nWeldPoz == 0 || nWeldPoz == 2)
            {
                dfThicknesses[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_tw);
            }
            else
            {
                dfThicknesses[1] = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_Tf);
            }
            dfFu[0] = m_PlateMaterial.Fu;
            dfFu[1] = m_SecBeamMaterial.Fu;

            // The starting size uses the main weld length of this position. LRFD example: force
            // 18240 and length 300 give 0.75 * 0.6 * 413.685 * 0.7071 * 300 ≈ 39490, so the start
            // is about 0.46.
            double dfAct = 0;
            if (m_NAStandard == NAStandard.LRFD)
            {
                double dfPhi = 0.75;
                dfAct = System.Math.Abs(dfN) / (dfPhi * nNumberOfSeams * 0.6 * m_dfFEXX * Math.Cos(Math.PI / 4) * dWeldLength);
            }
            else
            {
                double dfOmega = 2.0;
                dfAct = System.Math.Abs(dfN) / (nNumberOfSeams * 0.6 * m_dfFEXX * Math.Cos(Math.PI / 4) * dWeldLength / dfOmega);
            }

            // Both sizes are raised to the start. In positions 0 and 2 the check does not use the
            // second size.
            if (dfWeldThickness1 < dfAct)
            {
                dfWeldThickness1 = dfAct;
            }

            if (dfWeldThickness2 < dfAct)
            {
                dfWeldThickness2 = dfAct;
            }

            int iAttempts = 0;

            JointDesignReport WeldReport = new JointDesignReport(new UnitsManager(m_joint.Units));
            WeldReport.Name = Prompts.Instance["CurrentReport"];
            // Up to 10 attempts.
            while (eRes != eJointStatus.SG_OK && iAttempts < 10)
            {
                WeldReport.ConnectionCapacity.resetValues();
                if (nWeldPoz == 0)
                {
                    WeldReport.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnWeb"]);
                }
                else if (nWeldPoz == 1)
                {
                    WeldReport.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnFlange"]);
                }
                else
                {
                    WeldReport.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
                }
                WeldStrengthCheck WeldCheck = new WeldStrengthCheck(NAJoints.MomentEndPlate, new UnitsManager(m_joint.Units), WeldReport, m_NAStandard, m_DesignSystem, dWeldLength, dfWeldThickness1, m_dfFEXX, nNumberOfSeams, dfThicknesses, dfFu, true);
                // The additional weld is attached only in position 1.
                if (nWeldPoz == 1)
                {
                    WeldCheck.WeldLengthAdditional = dWeldLengthAdditional;
                    WeldCheck.WeldThicknessAdditional = dfWeldThickness2;
                }

                WeldCheck.doCheckMaxWeldSize = false;
                WeldCheck.StrengthCheck1Obj = true;
                WeldCheck.ColumnFlangeSituation = true;

                eRes = ((int)WeldCheck.Check(dfN) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;

                if (eRes != eJointStatus.SG_OK)
                {
                    // Position 1 grows both flange sizes together, and the other positions grow
                    // only the main size.
                    if (nWeldPoz != 1)
                    {
                        if ((int)m_DesignSystem == 0)
                        {
                            dfWeldThickness1 += 1;
                        }
                        else
                        {
                            dfWeldThickness1 = dfWeldThickness1 + 1.5875;
                        }
                    }
                    else
                    {
                        if ((int)m_DesignSystem == 0)
                        {
                            dfWeldThickness1 += 1;
                            dfWeldThickness2 += 1;
                        }
                        else
                        {
                            dfWeldThickness1 = dfWeldThickness1 + 1.5875;
                            dfWeldThickness2 = dfWeldThickness2 + 1.5875;
                        }
                    }
                }
                iAttempts++;
            }

            // On failure the parameters of this position are restored and the check runs once more
            // with the originals.
            if (eRes != eJointStatus.SG_OK)
            {
                switch (nWeldPoz)
                {
                    case 0:
                    case 2:
                        m_joint.SetJointParam(dfOriginalWeldThickness1, "EndPlateAtWeb");
                        break;

                    case 1:
                        m_joint.SetJointParam(dfOriginalWeldThickness1, "EndPlateAtFlangeTop");
                        m_joint.SetJointParam(dfOriginalWeldThickness2, "EndPlateAtFlangeBottom");
                        break;
                }
                dfWeldThickness1 = dfOriginalWeldThickness1;
                dfWeldThickness2 = dfOriginalWeldThickness2;
             
                WeldReport.ConnectionCapacity.resetValues();

                WeldReport.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
                if (nWeldPoz == 0)
                {
                    WeldReport.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnWeb"]);
                }
                else if (nWeldPoz == 1)
                {
                    WeldReport.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnFlange"]);
                }
                else
                {
                    WeldReport.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
                }
                WeldStrengthCheck WeldCheck = new WeldStrengthCheck(NAJoints.MomentEndPlate, new UnitsManager(m_joint.Units), WeldReport, m_NAStandard, m_DesignSystem, dWeldLength, dfWeldThickness1, m_dfFEXX, nNumberOfSeams, dfThicknesses, dfFu, true);
                if (nWeldPoz == 1)
                {
                    WeldCheck.WeldLengthAdditional = dWeldLengthAdditional;
                    WeldCheck.WeldThicknessAdditional = dfWeldThickness2;
                }

                WeldCheck.doCheckMaxWeldSize = false;
                WeldCheck.StrengthCheck1Obj = true;
                WeldCheck.ColumnFlangeSituation = true;

                eRes = ((int)WeldCheck.Check(dfN) == (int)eThreeStateLogical.etlYes) ? eJointStatus.SG_OK : eJointStatus.SG_FAILED;
            }
            else
            {
                // The accepted sizes are written to the parameters of this position.
                switch (nWeldPoz)
                {
                    case 0:
                    case 2:
                        m_joint.SetJointParam(dfWeldThickness1, "EndPlateAtWeb");
                        break;
                    case 1:
                        m_joint.SetJointParam(dfWeldThickness1, "EndPlateAtFlangeTop");
                        m_joint.SetJointParam(dfWeldThickness2, "EndPlateAtFlangeBottom");
                        break;
                }
            }

            // The final chapter is copied under a title that matches the position.
            Report.ConnectionCapacity.setNecessaryValuesFrom(WeldReport.ConnectionCapacity);

            if (nWeldPoz == 0)
            {
                Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnWeb"]);
            }
            else if (nWeldPoz == 1)
            {
                Report.AddChapter(Prompts.Instance["JCheck_WeldCheckingOnFlange"]);
            }
            else
            {
                Report.AddChapter(Prompts.Instance["JCheck_WeldChecking"]);
            }
            Report.Chapter[Report.Chapter.Length - 1] = WeldReport.Chapter[WeldReport.Chapter.Length - 1];

            return eRes;
        }
        #endregion

        #region Private_Methods
        /// <summary>
        /// Builds the RectangularBoltPattern from joint parameters: row gaps from the group, top
        /// and bottom settings, end distances from the height layout, column distances from the
        /// width layout, hole sizes from the slot settings, and the minimum and maximum spacing.
        /// </summary>
        private void getBoltPattern(out RectangularBoltPattern BoltPattern, bool bIncreaseNumberOfRows)
        {
            int nPlateHeightLayout = (int)Utils.getJointParameter(m_joint, "PlateHeightLayout", 1);
            int nTotalStartDistance = (int)Utils.getJointParameter(m_joint, "TotalStartDistance", 1);
            double dfLayoutDistance = (double)Utils.getJointParameter(m_joint, "LayoutDistance", 75d);
            double dfProj1 = (double)Utils.getJointParameter(m_joint, "HeightProj1", 50d);
            double dfProj2 = (double)Utils.getJointParameter(m_joint, "HeightProj2", 50d);
            double dfPlateHeight = (double)Utils.getJointParameter(m_joint, "PlateHeight", 10d);
            int nPlateWidthLayout = (int)Utils.getJointParameter(m_joint, "PlateWidthLayout", 2);
            int nBoltsOnGaugeLine = (int)Utils.getJointParameter(m_joint, "BoltsOnGaugeLine", 1);
            int nBoltsDefinedByMainBeam = (int)Utils.getJointParameter(m_joint, "BoltsDefinedByMainBeam", 0);
            int nNumberOfBoltsPerSide = (int)Utils.getJointParameter(m_joint, "NumberOfBoltsPerSide", 1);
            double dfLayoutDistanceWidth = (double)Utils.getJointParameter(m_joint, "CenterDistance", 75d);
            double dfWidth = (double)Utils.getJointParameter(m_joint, "Width", 10d);
            double dfIntermediateDistance = (double)Utils.getJointParameter(m_joint, "IntermediateDistance", 75d);
            double dfWidthProj1 = (double)Utils.getJointParameter(m_joint, "WidthProj1", 50d);
            double dfWidthProj2 = (double)Utils.getJointParameter(m_joint, "WidthProj2", 50d);
            double dfOffsetFromCenter = (double)Utils.getJointParameter(m_joint, "OffsetFromCenter", 0d);
            int nMainBoltLayout = (int)Utils.getJointParameter(m_joint, "MainBoltLayout", 0);
            int nGr1Lines = (int)Utils.getJointParameter(m_joint, "Gr1Lines", 1);
            int nGr2Lines = (int)Utils.getJointParameter(m_joint, "Gr2Lines", 1);
            int nOutsideBolts = (int)Utils.getJointParameter(m_joint, "OutsideBolts", 0);
            int nFromLastBoltTop = (int)Utils.getJointParameter(m_joint, "FromLastBoltTop", 0);
            int nFromLastBoltBottom = (int)Utils.getJointParameter(m_joint, "FromLastBoltBottom", 0);
            int nTopLines = (int)Utils.getJointParameter(m_joint, "TopLines", 1);
            int nBottomLines = (int)Utils.getJointParameter(m_joint, "BottomLines", 1);
            double dfGr1StartDistance = (double)Utils.getJointParameter(m_joint, "Gr1StartDistance", 75d);
            double dfGr2StartDistance = (double)Utils.getJointParameter(m_joint, "Gr2StartDistance", 75d);
            double dfGr1IntermedDist = (double)Utils.getJointParameter(m_joint, "Gr1IntermedDist", 75d);
            double dfGr2IntermedDist = (double)Utils.getJointParameter(m_joint, "Gr2IntermedDist", 75d);
            double dfTopStartDistance = (double)Utils.getJointParameter(m_joint, "TopStartDistance", 75d);
            double dfBottomStartDistance = (double)Utils.getJointParameter(m_joint, "BottomStartDistance", 75d);
            double dfTopIntermedDist = (double)Utils.getJointParameter(m_joint, "TopIntermedDist", 75d);
            double dfBottomIntermedDist = (double)Utils.getJointParameter(m_joint, "BottomIntermedDist", 75d);

            // Row count: both gauge groups, plus the top lines for OutsideBolts 1 or 3 and the
            // bottom lines for 2 or 3.
            int nRows = nGr1Lines + nGr2Lines;
            if (nOutsideBolts == 1 || nOutsideBolts == 3)
            {
                nRows += nTopLines;
            }
            if (nOutsideBolts == 2 || nOutsideBolts == 3)
            {
                nRows += nBottomLines;
            }

            // Gaps between consecutive rows. With at least one gauge row, n rows give n - 1 gaps,
            // so the last slot stays 0 and the loops below read only the first Length - 1 entries.
            // Example: Gr1Lines 2, Gr2Lines 2 and no outside rows give Gr1IntermedDist,
            // Gr2StartDistance, Gr2IntermedDist and a trailing 0.
            double[] dfIntermedDistRows = new double[nRows];

            int i = 0;
            // Span of the gauge groups, used to place the top and bottom rows. Example: 2 and 2
            // rows at 75 give 75 + 75 + 75 = 225.
            double dfGaugeLinesLength = 0f;

            if (nGr1Lines != 0)
            {
                dfGaugeLinesLength = dfGaugeLinesLength + (nGr1Lines - 1) * dfGr1IntermedDist + dfGr2StartDistance;
            }
            dfGaugeLinesLength = dfGaugeLinesLength + (nGr2Lines - 1) * dfGr2IntermedDist;

            // Top rows first add their own gaps, then one gap to the first gauge row. That gap is
            // TopStartDistance alone when FromLastBoltTop is 1. Otherwise it adds the first
            // group's start distance in layout 0, or half the unused secondary depth in other
            // layouts; depth 300 and span 225 give 37.5.
            if (nOutsideBolts == 1 || nOutsideBolts == 3)
            {
                if (nTopLines > 0)
                {
                    for (int k = 1; k < nTopLines; k++)
                    {
                        dfIntermedDistRows[i++] = dfTopIntermedDist;
                    }
                    if (nGr1Lines + nGr2Lines > 0)
                    {
                        if (nFromLastBoltTop == 1)
                        {
                            dfIntermedDistRows[i++] = dfTopStartDistance;
                        }
                        else
                        {
                            if (nMainBoltLayout == 0)
                            {
                                if (nGr1Lines > 0)
                                {
                                    dfIntermedDistRows[i++] = dfTopStartDistance + dfGr1StartDistance;
                                }
                                else if (nGr2Lines > 0)
                                {
                                    dfIntermedDistRows[i++] = dfTopStartDistance + dfGr2StartDistance;
                                }
                            }
                            else
                            {
                                dfIntermedDistRows[i++] = (m_dSecBeamHeight - dfGaugeLinesLength) / 2 + dfTopStartDistance;
                            }

                        }
                    }
                }
            }

            // Gauge rows: the group 1 gaps, Gr2StartDistance between the groups when both exist,
            // then the group 2 gaps.
            if (nGr1Lines + nGr2Lines > 0)
            {
                for (int k = 1; k < nGr1Lines; k++)
                {
                    dfIntermedDistRows[i++] = dfGr1IntermedDist;
                }
                if (nGr1Lines > 0 && nGr2Lines > 0)
                {
                    dfIntermedDistRows[i++] = dfGr2StartDistance;
                }
                for (int k = 1; k < nGr2Lines; k++)
                {
                    dfIntermedDistRows[i++] = dfGr2IntermedDist;
                }
            }

            // Bottom rows: the gap from the last gauge row is BottomStartDistance alone when
            // FromLastBoltBottom is 1, and otherwise also includes the remaining secondary depth.
            // The bottom gaps follow.
            if (nOutsideBolts == 2 || nOutsideBolts == 3)
            {
                if (nBottomLines > 0)
                {
                    // Example for layout 0: depth 300, span 225 and Gr1StartDistance 50 leave 300
                    // - 275 = 25.
                    double dfGaugeAdditionalLength = 0;
                    if (nMainBoltLayout == 0)
                    {
                        if (nGr1Lines > 0)
                        {
                            dfGaugeAdditionalLength = m_dSecBeamHeight - (dfGaugeLinesLength + dfGr1StartDistance);
                        }
                        else
                        {
                            dfGaugeAdditionalLength = m_dSecBeamHeight - (dfGaugeLinesLength + dfGr2StartDistance);
                        }
                    }
                    else
                    {
                        dfGaugeAdditionalLength = (m_dSecBeamHeight - dfGaugeLinesLength) / 2;
                    }

                    if (nFromLastBoltBottom == 1)
                    {
                        dfIntermedDistRows[i++] = dfBottomStartDistance;
                    }
                    else
                    {
                        dfIntermedDistRows[i++] = dfGaugeAdditionalLength + dfBottomStartDistance;
                    }
                    for (int k = 1; k < nBottomLines; k++)
                    {
                        dfIntermedDistRows[i++] = dfBottomIntermedDist;
                    }
                }
            }
            double dfHProj = 0f;
            double dfVProj = 0f;

            // Sum of all real gaps, which is the distance from the first row to the last.
            double dfTotalRowDistances = 0;
            int k2;
            for (k2 = 0; k2 < (dfIntermedDistRows.Length - 1); k2++)
            {
                dfTotalRowDistances += dfIntermedDistRows[k2];
            }

            // The end distances dfHProj and dfVProj go into the first and last entries of the
            // pattern. Height layout 0 uses the given PlateHeight and LayoutDistance, layout 1
            // takes HeightProj1 and HeightProj2 directly, and other layouts set the plate height
            // to the secondary depth plus both projections.
            if (nPlateHeightLayout == 0)
            {
                // Example: PlateHeight 400, gaps 225 and LayoutDistance 75 give dfVProj 75 and
                // dfHProj 400 - 225 - 75 = 100.
                if (nTotalStartDistance == 1)
                {
                    dfVProj = dfLayoutDistance;
                    dfHProj = dfPlateHeight - dfTotalRowDistances - dfLayoutDistance;
                }
                else if (nMainBoltLayout == 0)
                {
                    // Without top rows, the group's start distance is added to LayoutDistance for
                    // dfVProj, and dfHProj takes the rest of the plate height. Example: 150 + 75 =
                    // 225, and 500 - 225 - 225 = 50.
                    if (nOutsideBolts == 0 || nOutsideBolts == 2)
                    {
                        dfVProj = dfLayoutDistance;
                        if (nGr1Lines > 0)
                        {
                            dfVProj += dfGr1StartDistance;
                        }
                        else if (nGr2Lines > 0)
                        {
                            dfVProj += dfGr2StartDistance;
                        }
                        dfHProj = dfPlateHeight - dfTotalRowDistances - dfVProj;
                    }
                    else
                    {
                        // With top rows, dfVProj is LayoutDistance reduced by the top rows'
                        // extent. For FromLastBoltTop 1 that extent is taken relative to the
                        // group's start distance.
                        if (nFromLastBoltTop == 0)
                        {
                            dfVProj = dfLayoutDistance;
                            if (nTopLines > 0)
                            {
                                dfVProj -= dfTopStartDistance + ((nTopLines - 1) * dfTopIntermedDist);
                            }
                            dfHProj = dfPlateHeight - dfTotalRowDistances - dfVProj;
                        }
                        else
                        {
                            dfVProj = dfLayoutDistance;
                            if (nTopLines > 0)
                            {
                                if (nGr1Lines > 0)
                                {
                                    dfVProj -= dfTopStartDistance - dfGr1StartDistance + ((nTopLines - 1) * dfTopIntermedDist);
                                }
                                else if (nGr2Lines > 0)
                                {
                                    dfVProj -= dfTopStartDistance - dfGr2StartDistance + ((nTopLines - 1) * dfTopIntermedDist);
                                }
                            }
                            dfHProj = dfPlateHeight - dfTotalRowDistances - dfVProj;
                        }
                    }
                }
                else
                {
                    // Other main bolt layouts center the gauge rows in the secondary depth, and
                    // dfDistToSecBeam is half the unused depth.
                    double dfGaugeLength = 0;
                    if (nGr1Lines > 0)
                    {
                        dfGaugeLength += (nGr1Lines - 1) * dfGr1IntermedDist;
                    }
                    if (nGr1Lines > 0 && nGr2Lines > 0)
                    {
                        dfGaugeLength += dfGr2StartDistance;
                    }
                    if (nGr2Lines > 0)
                    {
                        dfGaugeLength += (nGr2Lines - 1) * dfGr2IntermedDist;
                    }
                    double dfDistToSecBeam = (m_dSecBeamHeight - dfGaugeLength) / 2;
                    if (nOutsideBolts == 0 || nOutsideBolts == 2)
                    {
                        dfVProj = dfLayoutDistance + dfDistToSecBeam;
                        dfHProj = dfPlateHeight - dfTotalRowDistances - dfVProj;
                    }
                    else
                    {
                        if (nFromLastBoltTop == 0)
                        {
                            dfVProj = dfLayoutDistance;
                            if (nTopLines > 0)
                            {
                                dfVProj -= dfTopStartDistance + ((nTopLines - 1) * dfTopIntermedDist);
                            }
                            dfHProj = dfPlateHeight - dfTotalRowDistances - dfVProj;
                        }
                        else
                        {
                            dfVProj = dfLayoutDistance + dfDistToSecBeam;
                            if (nTopLines > 0)
                            {
                                dfVProj -= dfTopStartDistance + ((nTopLines - 1) * dfTopIntermedDist);
                            }
                            dfHProj = dfPlateHeight - dfTotalRowDistances - dfVProj;
                        }

                    }

                }
            }
            else if (nPlateHeightLayout == 1)
            {
                // The projections serve as end distances directly.
                dfVProj = dfProj1;
                dfHProj = dfProj2;
            }
            else
            {
                // The plate height follows the measured secondary depth, and the end distances are
                // computed as in layout 0 with HeightProj1 in place of LayoutDistance.
                dfPlateHeight = m_dSecBeamHeight + dfProj1 + dfProj2;
                if (nMainBoltLayout == 0)
                {
                    if (nOutsideBolts == 0 || nOutsideBolts == 2)
                    {
                        dfVProj = dfProj1;
                        if (nGr1Lines > 0)
                        {
                            dfVProj += dfGr1StartDistance;
                        }
                        else if (nGr2Lines > 0)
                        {
                            dfVProj += dfGr2StartDistance;
                        }
                        dfHProj = dfPlateHeight - dfTotalRowDistances - dfVProj;
                    }
                    else
                    {
                        if (nFromLastBoltTop == 0)
                        {
                            dfVProj = dfProj1;
                            if (nTopLines > 0)
                            {
                                dfVProj -= dfTopStartDistance + (nTopLines - 1) * dfTopIntermedDist;
                            }
                            dfHProj = dfPlateHeight - dfTotalRowDistances - dfVProj;
                        }
                        else
                        {
                            dfVProj = dfProj1;
                            if (nTopLines > 0)
                            {
                                if (nGr1Lines > 0)
                                {
                                    dfVProj -= (dfTopStartDistance - dfGr1StartDistance) + (nTopLines - 1) * dfTopIntermedDist;
                                }
                                else if (nGr2Lines > 0)
                                {
                                    dfVProj -= (dfTopStartDistance - dfGr2StartDistance) + (nTopLines - 1) * dfTopIntermedDist;
                                }
                            }
                            dfHProj = dfPlateHeight - dfTotalRowDistances - dfVProj;
                        }
                    }
                }
                else
                {
                    double dfGaugeLength = 0;
                    if (nGr1Lines > 0)
                    {
                        dfGaugeLength += (nGr1Lines - 1) * dfGr1IntermedDist;
                    }
                    if (nGr1Lines > 0 && nGr2Lines > 0)
                    {
                        dfGaugeLength += dfGr2StartDistance;
                    }
                    if (nGr2Lines > 0)
                    {
                        dfGaugeLength += (nGr2Lines - 1) * dfGr2IntermedDist;
                    }
                    double dfDistToSecBeam = (m_dSecBeamHeight - dfGaugeLength) / 2;
                    if (nOutsideBolts == 0 || nOutsideBolts == 2)
                    {
                        dfVProj = dfProj1 + dfDistToSecBeam;
                        dfHProj = dfPlateHeight - dfTotalRowDistances - dfVProj;
                    }
                    else
                    {
                        if (nFromLastBoltTop == 0)
                        {
                            dfVProj = dfProj1;
                            if (nTopLines > 0)
                            {
                                dfVProj -= dfTopStartDistance + ((nTopLines - 1) * dfTopIntermedDist);
                            }
                            dfHProj = dfPlateHeight - dfTotalRowDistances - dfVProj;
                        }
                        else
                        {
                            dfVProj = dfProj1 + dfDistToSecBeam;
                            if (nTopLines > 0)
                            {
                                dfVProj -= dfTopStartDistance + ((nTopLines - 1) * dfTopIntermedDist);
                            }

                            dfHProj = dfPlateHeight - dfTotalRowDistances - dfVProj;
                        }

                    }
                }
            }

            double dfBoltDiameter = (double)Utils.getJointParameter(m_joint, "BoltDiameter", 16.0);
            // There are 2 * NumberOfBoltsPerSide columns, one group on each side. The bolt
            // diameter is read from the joint, so a diameter written by a presize loop takes
            // effect here.
            BoltPattern = new RectangularBoltPattern(m_DesignSystem, nRows, 2 * nNumberOfBoltsPerSide, dfBoltDiameter, 2, true, false);

            // Entry 0 and the entry after the last gap hold the end distances, and the entries in
            // between hold the gaps. The helpers below and elsewhere treat Length - 1 of this
            // array as the row count.
            BoltPattern.IntermedDistRows[0] = dfHProj;
            for (i = 0; i < (dfIntermedDistRows.Length - 1); i++)
            {
                BoltPattern.IntermedDistRows[i + 1] = dfIntermedDistRows[i];
            }

            BoltPattern.IntermedDistRows[dfIntermedDistRows.Length] = dfVProj;

            double dfLeftMinDist = 0;
            double dfRightMinDist = 0;

            bool bMainBeamRotated;
            bool bSecMainBeamRotated;
            // Same gauge override as in verifySituation4Presize. When neither member is rotated
            // and bolts sit on gauge lines, the center distance comes from the main member and no
            // secondary width is added.
            bool bAdditionalBoltOffset = true;
            Utils.isMainBeamRotated((IStraightBeam)m_joint.InputObjects[0], (IStraightBeam)m_joint.InputObjects[1], out bMainBeamRotated, true);
            Utils.isMainBeamRotated((IStraightBeam)m_joint.InputObjects[1], (IStraightBeam)m_joint.InputObjects[0], out bSecMainBeamRotated, true);
            if (!bMainBeamRotated && !bSecMainBeamRotated && nBoltsOnGaugeLine == 1)
            {
                Utils.GetGaugeLinesDist((IBeam)m_joint.InputObjects[0], out dfLayoutDistanceWidth, false);
                bAdditionalBoltOffset = false;
            }

            // Edge distances for each width layout. Layout 0 example: Width 200, CenterDistance 75
            // and 2 per side at 75 give 25 on each side before the offset.
            if (nPlateWidthLayout == 0)
            {
                dfLeftMinDist = (dfWidth - (dfLayoutDistanceWidth + ((nNumberOfBoltsPerSide - 1) * dfIntermediateDistance))) / 2 - dfOffsetFromCenter;
                dfRightMinDist = (dfWidth - (dfLayoutDistanceWidth + ((nNumberOfBoltsPerSide - 1) * dfIntermediateDistance))) / 2 + dfOffsetFromCenter;
            }
            else if (nPlateWidthLayout == 1)
            {
                double dSecBeamWidth = ((IStraightBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W);

                if (nBoltsDefinedByMainBeam == (int)eYesNoStr.YES)
                {
                    if (bAdditionalBoltOffset)
                    {
                        dfLayoutDistanceWidth = dfLayoutDistanceWidth + dSecBeamWidth;
                    }
                }
                // Layout 1 subtracts the offset on the left and adds it on the right.
                dfLeftMinDist = dSecBeamWidth / 2 + dfWidthProj1 - (dfLayoutDistanceWidth / 2 + ((nNumberOfBoltsPerSide - 1) * dfIntermediateDistance)) - dfOffsetFromCenter;
                dfRightMinDist = dSecBeamWidth / 2 + dfWidthProj2 - (dfLayoutDistanceWidth / 2 + ((nNumberOfBoltsPerSide - 1) * dfIntermediateDistance)) + dfOffsetFromCenter;
            }
            else
            {
                double dSecBeamWidth = ((IStraightBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W);

                if (nBoltsDefinedByMainBeam == (int)eYesNoStr.YES)
                {
                    if (bAdditionalBoltOffset)
                    {
                        dfLayoutDistanceWidth = dfLayoutDistanceWidth + dSecBeamWidth;
                    }
                }
                // Other layouts use the projections directly as edge distances.
                dfLeftMinDist = dfWidthProj1;
                dfRightMinDist = dfWidthProj2;
            }

            // Column distances from left to right: left edge, gaps within the left group, center
            // distance, gaps within the right group, right edge. Example with 2 per side: 25, 75,
            // 75, 75, 25.
            i = 0;
            BoltPattern.IntermedDistCols[i++] = dfLeftMinDist;
            for (k2 = 0; k2 < nNumberOfBoltsPerSide - 1; k2++)
            {
                BoltPattern.IntermedDistCols[i++] = dfIntermediateDistance;
            }
            BoltPattern.IntermedDistCols[i++] = dfLayoutDistanceWidth;
            for (k2 = 0; k2 < nNumberOfBoltsPerSide - 1; k2++)
            {
                BoltPattern.IntermedDistCols[i++] = dfIntermediateDistance;
            }
            BoltPattern.IntermedDistCols[i++] = dfRightMinDist;

            int nSlottedPart = (int)Utils.getJointParameter(m_joint, "SlottedPart", 0);
            int nSlotDirection = (int)Utils.getJointParameter(m_joint, "SlotDirection", 0);
            double dfSlotOffset = (double)Utils.getJointParameter(m_joint, "SlotOffset", 0d);
            // The slot length defaults to twice the bolt diameter.
            double dfSlotLength = (double)Utils.getJointParameter(m_joint, "SlotLength", 2 * (double)Utils.getJointParameter(m_joint, "BoltDiameter", 16.0));

            // Index 0 is slotted for SECONDARY or BOTH and index 1 for WEB or BOTH. The index that
            // is not slotted gets round holes of bolt diameter plus tolerance.
            for (i = 0; i < 2; i++)
            {
                if ((i == 0 && (nSlottedPart == (int)eSlottedHoleOptions.SECONDARY || nSlottedPart == (int)eSlottedHoleOptions.BOTH)) ||
                    (i == 1 && (nSlottedPart == (int)eSlottedHoleOptions.WEB || nSlottedPart == (int)eSlottedHoleOptions.BOTH)))
                {
                    // Direction 0 makes the slot horizontal and any other value makes it vertical.
                    // The offset applies along the slot.
                    if (nSlotDirection == 0)
                    {
                        BoltPattern.Hole.HorizLength[i] = dfSlotLength;
                        BoltPattern.Hole.VertLength[i] = dfBoltDiameter + m_dfHoleTolerance;
                        BoltPattern.Hole.HorizOffset[i] = dfSlotOffset;
                        BoltPattern.Hole.VertOffset[i] = 0;
                    }
                    else
                    {
                        BoltPattern.Hole.HorizLength[i] = dfBoltDiameter + m_dfHoleTolerance;
                        BoltPattern.Hole.VertLength[i] = dfSlotLength;
                        BoltPattern.Hole.HorizOffset[i] = 0;
                        BoltPattern.Hole.VertOffset[i] = dfSlotOffset;
                    }
                }
                else
                {
                    BoltPattern.Hole.HorizLength[i] = dfBoltDiameter + m_dfHoleTolerance;
                    BoltPattern.Hole.VertLength[i] = dfBoltDiameter + m_dfHoleTolerance;
                    BoltPattern.Hole.HorizOffset[i] = 0;
                    BoltPattern.Hole.VertOffset[i] = 0;
                }
            }

            //  Compute here the effective spacing
            double dMinSpacing = 0f;
            double dMaxSpacing = 0f;
            bool bMinSpacingAvailable = false;
            // Running position of each row relative to the secondary top. It starts at minus the
            // plate-to-top distance, which also refreshes m_dTopDistBtwSecBeamAndPlate, and adds
            // each gap. Rows fall into zone 0 above the secondary top, zone 1 within its depth and
            // zone 2 below it. A gap counts only between two rows in the same zone. Example:
            // distance 50, gaps 75 and 75, depth 300 give rows at -50, 25 and 100, so only the 75
            // between 25 and 100 counts.
            double dVerticalBoltOffsetOnSecondBeam = -1 * getDistBtwPlateAndSecBeamTop(BoltPattern);
            int nRowSituation = -1;
            double dHeightSituationLimit = 0;

            // One iteration per row. A row lying exactly at the secondary depth matches no zone
            // and leaves the previous zone in place.
            for (int j = 0; j < BoltPattern.IntermedDistRows.Length - 1; j++)
            {
                if (j > 0)
                {
                    dVerticalBoltOffsetOnSecondBeam += BoltPattern.IntermedDistRows[j];
                    dHeightSituationLimit = BoltPattern.IntermedDistRows[j];
                }

                if (dVerticalBoltOffsetOnSecondBeam < 0)
                {
                    // row inside upper primary
                    if (nRowSituation == 0)
                    {
                        if (!bMinSpacingAvailable)
                        {
                            dMinSpacing = dHeightSituationLimit;
                            dMaxSpacing = dHeightSituationLimit;
                            bMinSpacingAvailable = true;
                        }
                        else
                        {
                            dMinSpacing = Math.Min(dMinSpacing, dHeightSituationLimit);
                            dMaxSpacing = Math.Max(dMaxSpacing, dHeightSituationLimit);
                        }
                    }
                    nRowSituation = 0;
                }
                else if (dVerticalBoltOffsetOnSecondBeam < m_dSecBeamHeight)
                {
                    if (nRowSituation == 1)
                    {
                        if (!bMinSpacingAvailable)
                        {
                            dMinSpacing = dHeightSituationLimit;
                            dMaxSpacing = dHeightSituationLimit;
                            bMinSpacingAvailable = true;
                        }
                        else
                        {
                            dMinSpacing = Math.Min(dMinSpacing, dHeightSituationLimit);
                            dMaxSpacing = Math.Max(dMaxSpacing, dHeightSituationLimit);
                        }
                    }
                    nRowSituation = 1;
                }
                else if (dVerticalBoltOffsetOnSecondBeam > m_dSecBeamHeight)
                {
                    if (nRowSituation == 2)
                    {
                        if (!bMinSpacingAvailable)
                        {
                            dMinSpacing = dHeightSituationLimit;
                            dMaxSpacing = dHeightSituationLimit;
                            bMinSpacingAvailable = true;
                        }
                        else
                        {
                            dMinSpacing = Math.Min(dMinSpacing, dHeightSituationLimit);
                            dMaxSpacing = Math.Max(dMaxSpacing, dHeightSituationLimit);
                        }
                    }
                    nRowSituation = 2;
                }
            }

            // With more than one bolt per side, the horizontal gap also enters the minimum and
            // maximum.
            if (nNumberOfBoltsPerSide > 1)
            {
                if (!bMinSpacingAvailable)
                {
                    dMinSpacing = dfIntermediateDistance;
                    dMaxSpacing = dfIntermediateDistance;
                    bMinSpacingAvailable = true;
                }
                else
                {
                    dMinSpacing = Math.Min(dMinSpacing, dfIntermediateDistance);
                    dMaxSpacing = Math.Max(dMaxSpacing, dfIntermediateDistance);
                }

            }

            // Both values stay 0 when no gap qualified.
            BoltPattern.MinSpacing = dMinSpacing;
            BoltPattern.MaxSpacing = dMaxSpacing;
        }

        /// <summary>
        /// Measures the secondary member's depth where it meets the cut plane of the main member,
        /// and updates m_dSecBeamFlangeThick. It falls back to the profile values divided by an
        /// angle sine when the body cannot be intersected.
        /// </summary>
        private double getSecBeamHeightAtShortening()
        {
            IStraightBeam pMainBeam = (IStraightBeam)m_joint.InputObjects[0];
            IStraightBeam pSecBeam = (IStraightBeam)m_joint.InputObjects[1];
            // The profile's PROFCOMMONDATA_H and PROFCOMMONDATA_Tf are the starting values, and
            // the Tf value is stored in m_dSecBeamFlangeThick right away.
            double dfWidthSecBeam = pSecBeam.getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_H);
            m_dSecBeamFlangeThick = pSecBeam.getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_Tf);
            ICS3d csMainBeam = null;
            ICS3d csSecBeam = null;
            eBeamEnd unused1 = default(eBeamEnd);
            eBeamEnd unused2 = default(eBeamEnd);
            // Cut coordinate systems. csMainBeam supplies the cut plane for the projections below.
            pSecBeam.getCutOuterCS(false, (IBeam)pMainBeam, ref csMainBeam, ref csSecBeam, ref unused1, ref unused2, true);

            try // Get exact values
            {
                // The secondary body is cut by a line through its mid origin along its local Z.
                // The outermost hits, projected onto the cut plane along the secondary's X axis,
                // give the depth at the cut. Fewer than two hits keep the profile value.
                IAstModeler pSecondBeamModeller = pSecBeam.getAstModeler(eBodyContext.eLocalBody);
                IPlane pMainPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
                pMainPlane.CreateFromPointAndNormal(csMainBeam.Origin, csMainBeam.ZAxis);

                ILine3d pVecLine = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
                pVecLine.CreateFromVectorAndPoint(pSecBeam.PhysicalCSMid.Origin, pSecBeam.PhysicalCSMid.ZAxis);
                IPoint3dArray collPts = pSecondBeamModeller.intersectWithLine(pVecLine);
                if ((int)collPts.Count > 1)
                {
                    Utils.SortPoints(ref collPts, pSecBeam.PhysicalCSMid.ZAxis);
                    IPoint3d pt1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    IPoint3d pt2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();

                    pt1.setFrom(collPts[0]);
                    pt2.setFrom(collPts[(int)collPts.Count - 1]);

                    pt1.Project(pMainPlane, pSecBeam.PhysicalCSMid.XAxis);
                    pt2.Project(pMainPlane, pSecBeam.PhysicalCSMid.XAxis);

                    dfWidthSecBeam = pt1.DistanceTo(pt2);

                    // With more than two hits, the flange thickness is the smaller distance from
                    // an outer hit to its neighbour. With exactly three hits only the first
                    // distance exists, and d2 stays at double.MaxValue and drops out of the
                    // minimum.
                    if ((int)collPts.Count > 2)
                    {
                        IPoint3d ptt1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                        IPoint3d ptt2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();

                        double d1 = double.MaxValue;
                        double d2 = double.MaxValue;

                        ptt1.setFrom(collPts[1]);
                        ptt1.Project(pMainPlane, pSecBeam.PhysicalCSMid.XAxis);
                        d1 = pt1.DistanceTo(ptt1);

                        if ((int)collPts.Count > 3)
                        {
                            ptt2.setFrom(collPts[2]);
                            ptt2.Project(pMainPlane, pSecBeam.PhysicalCSMid.XAxis);
                            d2 = ptt2.DistanceTo(pt2);
                        }

                        m_dSecBeamFlangeThick = Math.Min(d1, d2);
                    }
                }
            }
            catch (System.Exception)// If xyz analysis not possible
            {
                // When the body intersection throws, the profile values are divided by the sine of
                // the angle between the secondary X axis and its projection onto the cut plane. A
                // sine of 0.5 turns 300 into 600. At or below 0.000001 the profile values stay
                // unchanged.
                IPlane pMainPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
                pMainPlane.CreateFromPointAndNormal(csMainBeam.Origin, csMainBeam.ZAxis);
                IVector3d vX = pSecBeam.PhysicalCSMid.XAxis;
                vX.Project(pMainPlane);
                double dfSinAngle = Math.Sin(vX.GetAngle(pSecBeam.PhysicalCSMid.XAxis));
                if (dfSinAngle > 0.000001)
                {
                    dfWidthSecBeam = dfWidthSecBeam / dfSinAngle;
                    m_dSecBeamFlangeThick = m_dSecBeamFlangeThick / dfSinAngle;
                }
            }
            return dfWidthSecBeam;
        }

        /// <summary>
        /// Returns the distance between the plate top edge and the secondary top for each height
        /// layout and bolt arrangement, and stores it in m_dTopDistBtwSecBeamAndPlate.
        /// </summary>
        private double getDistBtwPlateAndSecBeamTop(RectangularBoltPattern BoltPattern)
        {
            double dfDistanceBtwPlateAndSecBeam = 0;

            int nPlateHeightLayout = (int)Utils.getJointParameter(m_joint, "PlateHeightLayout", 1);
            int nTotalStartDistance = (int)Utils.getJointParameter(m_joint, "TotalStartDistance", 1);
            double dfLayoutDistance = (double)Utils.getJointParameter(m_joint, "LayoutDistance", 75d);
            double dfProj1 = (double)Utils.getJointParameter(m_joint, "HeightProj1", 50d);
            _ = (double)Utils.getJointParameter(m_joint, "HeightProj2", 50d);
            _ = (double)Utils.getJointParameter(m_joint, "PlateHeight", 10d);
            int nMainBoltLayout = (int)Utils.getJointParameter(m_joint, "MainBoltLayout", 0);
            int nGr1Lines = (int)Utils.getJointParameter(m_joint, "Gr1Lines", 1);
            int nGr2Lines = (int)Utils.getJointParameter(m_joint, "Gr2Lines", 1);
            int nOutsideBolts = (int)Utils.getJointParameter(m_joint, "OutsideBolts", 0);
            int nFromLastBoltTop = (int)Utils.getJointParameter(m_joint, "FromLastBoltTop", 0);
            _ = (int)Utils.getJointParameter(m_joint, "FromLastBoltBottom", 0);
            int nTopLines = (int)Utils.getJointParameter(m_joint, "TopLines", 1);
            _ = (int)Utils.getJointParameter(m_joint, "BottomLines", 1);
            double dfGr1StartDistance = (double)Utils.getJointParameter(m_joint, "Gr1StartDistance", 75d);
            double dfGr2StartDistance = (double)Utils.getJointParameter(m_joint, "Gr2StartDistance", 75d);
            double dfGr1IntermedDist = (double)Utils.getJointParameter(m_joint, "Gr1IntermedDist", 75d);
            double dfGr2IntermedDist = (double)Utils.getJointParameter(m_joint, "Gr2IntermedDist", 75d);
            double dfTopStartDistance = (double)Utils.getJointParameter(m_joint, "TopStartDistance", 75d);
            _ = (double)Utils.getJointParameter(m_joint, "BottomStartDistance", 75d);
            double dfTopIntermedDist = (double)Utils.getJointParameter(m_joint, "TopIntermedDist", 75d);
            _ = (double)Utils.getJointParameter(m_joint, "BottomIntermedDist", 75d);
            double dGaugeLinesLength = 0;

            // Sum of the pattern's inner entries, meaning all gaps without the two end distances.
            for (int k = 1; k < BoltPattern.IntermedDistRows.Length - 1; k++)
            {
                dGaugeLinesLength += BoltPattern.IntermedDistRows[k];
            }

            // Height layout 0: with TotalStartDistance 0 the layout distance is used as it is.
            // Otherwise, with main bolt layout 0 and no top rows, the first group's start distance
            // is subtracted. Example: LayoutDistance 150 and Gr1StartDistance 75 give 75.
            if (nPlateHeightLayout == 0)
            {
                if (nTotalStartDistance == 0)
                {
                    dfDistanceBtwPlateAndSecBeam = dfLayoutDistance;
                }
                else if (nMainBoltLayout == 0)
                {
                    if (nOutsideBolts == 0 || nOutsideBolts == 2 || nTopLines == 0)
                    {
                        dfDistanceBtwPlateAndSecBeam = dfLayoutDistance;
                        if (nGr1Lines > 0)
                        {
                            dfDistanceBtwPlateAndSecBeam -= dfGr1StartDistance;
                        }
                        else if (nGr2Lines > 0)
                        {
                            dfDistanceBtwPlateAndSecBeam -= dfGr2StartDistance;
                        }
                    }
                    else
                    {
                        // With top rows their extent is added, giving LayoutDistance +
                        // TopStartDistance + (TopLines - 1) * TopIntermedDist. For FromLastBoltTop
                        // 1 the group start distance is then subtracted.
                        if (nFromLastBoltTop == 0)
                        {
                            dfDistanceBtwPlateAndSecBeam = dfLayoutDistance + dfTopStartDistance + ((nTopLines - 1) * dfTopIntermedDist);
                        }
                        else
                        {
                            dfDistanceBtwPlateAndSecBeam = dfLayoutDistance + dfTopStartDistance + ((nTopLines - 1) * dfTopIntermedDist);
                            if (nGr1Lines > 0)
                            {
                                dfDistanceBtwPlateAndSecBeam -= dfGr1StartDistance;
                            }
                            else if (nGr2Lines > 0)
                            {
                                dfDistanceBtwPlateAndSecBeam -= dfGr2StartDistance;
                            }
                        }

                    }
                }
                else
                {
                    // Centered gauge layouts take half the summed gaps plus the layout distance,
                    // minus the secondary depth.
                    if (nOutsideBolts == 0 || nOutsideBolts == 2 || nTopLines == 0)
                    {
                        dfDistanceBtwPlateAndSecBeam = dGaugeLinesLength / 2 + dfLayoutDistance - m_dSecBeamHeight;
                    }
                    else
                    {
                        if (nFromLastBoltTop == 0)
                        {
                            dfDistanceBtwPlateAndSecBeam = dfLayoutDistance + dfTopStartDistance + ((nTopLines - 1) * dfTopIntermedDist);
                        }
                        else
                        {
                            // The gauge span is rebuilt from parameters: the group gaps plus
                            // Gr2StartDistance when both groups exist.
                            double dGaugeLinesLength2 = 0;
                            if (nGr1Lines > 0)
                            {
                                dGaugeLinesLength2 += (nGr1Lines - 1) * dfGr1IntermedDist;
                            }
                            if (nGr1Lines > 0 && nGr2Lines > 0)
                            {
                                dGaugeLinesLength2 += dfGr2StartDistance;
                            }
                            if (nGr2Lines > 0)
                            {
                                dGaugeLinesLength2 += (nGr2Lines - 1) * dfGr2IntermedDist;
                            }
                            dfDistanceBtwPlateAndSecBeam = dGaugeLinesLength2 / 2 + dfLayoutDistance + dfTopStartDistance + ((nTopLines - 1) * dfTopIntermedDist) - m_dSecBeamHeight / 2;
                        }
                    }
                }
            }
            else if (nPlateHeightLayout == 1)
            {
                // Height layout 1 repeats the same cases with HeightProj1 in place of
                // LayoutDistance.
                if (nTotalStartDistance == 0)
                {
                    dfDistanceBtwPlateAndSecBeam = dfProj1;
                }
                else if (nMainBoltLayout == 0)
                {
                    if (nOutsideBolts == 0 || nOutsideBolts == 2 || nTopLines == 0)
                    {
                        dfDistanceBtwPlateAndSecBeam = dfProj1;
                        if (nGr1Lines > 0)
                        {
                            dfDistanceBtwPlateAndSecBeam -= dfGr1StartDistance;
                        }
                        else if (nGr2Lines > 0)
                        {
                            dfDistanceBtwPlateAndSecBeam -= dfGr2StartDistance;
                        }
                    }
                    else
                    {
                        if (nFromLastBoltTop == 0)
                        {
                            dfDistanceBtwPlateAndSecBeam = dfProj1 + dfTopStartDistance + ((nTopLines - 1) * dfTopIntermedDist);
                        }
                        else
                        {
                            dfDistanceBtwPlateAndSecBeam = dfProj1 + dfTopStartDistance + ((nTopLines - 1) * dfTopIntermedDist);
                            if (nGr1Lines > 0)
                            {
                                dfDistanceBtwPlateAndSecBeam -= dfGr1StartDistance;
                            }
                            else if (nGr2Lines > 0)
                            {
                                dfDistanceBtwPlateAndSecBeam -= dfGr2StartDistance;
                            }
                        }

                    }
                }
                else
                {
                    if (nOutsideBolts == 0 || nOutsideBolts == 2 || nTopLines == 0)
                    {
                        dfDistanceBtwPlateAndSecBeam = dGaugeLinesLength / 2 + dfProj1 - m_dSecBeamHeight;
                    }
                    else
                    {
                        if (nFromLastBoltTop == 0)
                        {
                            dfDistanceBtwPlateAndSecBeam = dfProj1 + dfTopStartDistance + ((nTopLines - 1) * dfTopIntermedDist);
                        }
                        else
                        {
                            double dGaugeLinesLength2 = 0;
                            if (nGr1Lines > 0)
                            {
                                dGaugeLinesLength2 += (nGr1Lines - 1) * dfGr1IntermedDist;
                            }
                            if (nGr1Lines > 0 && nGr2Lines > 0)
                            {
                                dGaugeLinesLength2 += dfGr2StartDistance;
                            }
                            if (nGr2Lines > 0)
                            {
                                dGaugeLinesLength2 += (nGr2Lines - 1) * dfGr2IntermedDist;
                            }
                            dfDistanceBtwPlateAndSecBeam = dGaugeLinesLength2 / 2 + dfProj1 + dfTopStartDistance + ((nTopLines - 1) * dfTopIntermedDist) - m_dSecBeamHeight / 2;
                        }
                    }
                }
            }
            else
            {
                // Other height layouts place the plate HeightProj1 from the secondary top.
                dfDistanceBtwPlateAndSecBeam = dfProj1;
            }


            m_dTopDistBtwSecBeamAndPlate = dfDistanceBtwPlateAndSecBeam;

            return dfDistanceBtwPlateAndSecBeam;
        }

        /// <summary>
        /// Adjusts the plate-to-secondary-top distance by the offset between the main member's top
        /// and the secondary reference point along the plate's up direction. Returns 0 when the
        /// plate's up direction runs along the main member.
        /// </summary>
        private double getDistBtwPlateAndMainBeamTop(RectangularBoltPattern BoltPattern)
        {
            // Also refreshes m_dTopDistBtwSecBeamAndPlate.
            double dfDistBetMainBeam = getDistBtwPlateAndSecBeamTop(BoltPattern);
            IBeam pMainBeam = (IBeam)m_joint.InputObjects[0];
            IBeam pSeccBeam = (IBeam)m_joint.InputObjects[1];

            IVector3d vPlTopDir;
            IVector3d vPlNorm;
            IVector3d vPlSideDir;

            getPlateDirections(pMainBeam, pSeccBeam, out vPlTopDir, out vPlNorm, out vPlSideDir);
            // Parallel plate up direction and main member axis end the method with 0.
            bool bMainBeamVertical = vPlTopDir.IsParallelWith(pMainBeam.PhysicalCSMid.XAxis);
            if (bMainBeamVertical)
            {
                return 0;
            }
            else
            {
                ILine3d pLine = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
                IPoint3dArray collPts = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
                // Main member hits along a line through its mid origin in the plate up direction.
                // When the body cannot be intersected, two points at plus and minus half its
                // PROFCOMMONDATA_H along its local Y are used instead.
                try
                {
                    IAstModeler pMainBeamModeler = pMainBeam.getAstModeler(eBodyContext.eLocalClosedBody);
                    pLine.CreateFromVectorAndPoint(pMainBeam.PhysicalCSMid.Origin, vPlTopDir);

                    collPts = pMainBeamModeler.intersectWithLine(pLine);
                }
                catch (System.Exception)// If xyz analysis not possible
                {
                    double dfHeight = pMainBeam.getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_H);
                    IPoint3d pt1 = pMainBeam.PhysicalCSMid.Origin;
                    IPoint3d pt2 = pMainBeam.PhysicalCSMid.Origin;
                    IVector3d vVec = pMainBeam.PhysicalCSMid.YAxis; vVec.Normalize(); vVec.Multiply(dfHeight / 2); pt1.Add(vVec); collPts.Add(pt1);
                    vVec.Normalize(); vVec.Multiply(-dfHeight / 2); pt2.Add(vVec); collPts.Add(pt2);
                }

                double dfOffsetInAddition = 0;
                if ((int)collPts.Count > 0)
                {
                    // After sorting along plate up, the first point becomes the main member
                    // reference pt1.
                    Utils.SortPoints(ref collPts, vPlTopDir);
                    IPoint3d pt1 = collPts[0];

                    IPoint3d pt2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                    ICS3d unused1 = null, unused2 = null;
                    eBeamEnd eBeamEndMain = default(eBeamEnd);
                    eBeamEnd eBeamEndSec = default(eBeamEnd);
                    // Only the secondary end flag from this call is used, to pick the secondary
                    // origin at the cut end.
                    pSeccBeam.getCutOuterCS(true, pMainBeam, ref unused1, ref unused2, ref eBeamEndMain, ref eBeamEndSec, true);
                    // Plate thickness plus clearance shift the secondary reference off its end
                    // face along the plate normal.
                    double dfPlateThickness = (double)Utils.getJointParameter(m_joint, "PlateThickness", Utils.getDefaultDBL("C300_Thickness"));
                    double dfPlateClearance = (double)Utils.getJointParameter(m_joint, "PlateClearance", 0d);

                    if (eBeamEndSec == eBeamEnd.eEnd1)
                    {
                        pt2 = pSeccBeam.PhysicalCSStart.Origin;
                    }
                    else
                    {
                        pt2 = pSeccBeam.PhysicalCSEnd.Origin;
                    }

                    // Secondary reference: the end face point hit along the secondary X axis,
                    // taken first after sorting along the plate normal, is moved by thickness plus
                    // clearance. The secondary body is then hit along plate up from there.
                    try
                    {
                        IAstModeler pSecondaryBeamModeler = pSeccBeam.getAstModeler(eBodyContext.eLocalClosedBody);
                        pLine = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
                        pLine.CreateFromVectorAndPoint(pt2, pSeccBeam.PhysicalCSMid.XAxis);
                        collPts = pSecondaryBeamModeler.intersectWithLine(pLine);

                        Utils.SortPoints(ref collPts, vPlNorm);
                        pt2 = collPts[0];
                        IVector3d vVec = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
                        vVec.setFrom(vPlNorm); vVec.Normalize(); vVec.Multiply(dfPlateThickness + dfPlateClearance);
                        pt2.Add(vVec);

                        IAstModeler pSecodaryBeamModeller = pSeccBeam.getAstModeler(eBodyContext.eLocalBody);
                        pLine = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
                        pLine.CreateFromVectorAndPoint(pt2, vPlTopDir);
                        collPts = pSecodaryBeamModeller.intersectWithLine(pLine);
                    }
                    catch (System.Exception) // If xyz analysis not possible
                    {
                        // Fallback: the bounding box maximum for an unrotated main member,
                        // otherwise a web side point, moved by thickness plus clearance. Then two
                        // points at plus and minus half the secondary PROFCOMMONDATA_W along its Z
                        // axis are projected onto the plane through that point.
                        collPts.Clear(); // make sure old values are deleted
                        bool bMainBeamRotated = false;
                        Utils.isMainBeamRotated(pMainBeam, pSeccBeam, out bMainBeamRotated, true);
                        if (bMainBeamRotated == false)
                        {
                            pt2 = pSeccBeam.BoundingBox.MaxPoint;
                        }
                        else
                        {
                            double dfThickness = pSeccBeam.getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_tw);
                            IPoint3d ptWebSide1 = pSeccBeam.PhysicalCSMid.Origin;
                            IPoint3d ptWebSide2 = pSeccBeam.PhysicalCSMid.Origin;
                            IVector3d vWebVec = pSeccBeam.PhysicalCSMid.YAxis; vWebVec.Normalize(); vWebVec.Multiply(dfThickness / 2); ptWebSide1.Add(vWebVec); collPts.Add(ptWebSide1);
                            vWebVec.Normalize(); vWebVec.Multiply(-dfThickness / 2); ptWebSide2.Add(vWebVec); collPts.Add(ptWebSide2);

                            Utils.SortPoints(ref collPts, vPlTopDir);
                            pt2 = collPts[0];
                        }

                        IVector3d vVec3 = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
                        vVec3.setFrom(vPlNorm); vVec3.Normalize(); vVec3.Multiply(dfPlateThickness + dfPlateClearance);
                        pt2.Add(vVec3);

                        IPlane pMainBeamHeightPlane = (IPlane)new DSCGEOMCOMLib.planeClass();
                        pMainBeamHeightPlane.CreateFromPointAndNormal(pt2, vPlNorm);

                        double dfHeight = pSeccBeam.getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W);
                        IPoint3d pt3 = pSeccBeam.PhysicalCSMid.Origin;
                        IPoint3d pt4 = pSeccBeam.PhysicalCSMid.Origin;
                        IVector3d vVec2 = pSeccBeam.PhysicalCSMid.ZAxis; vVec2.Normalize(); vVec2.Multiply(dfHeight / 2); pt3.Add(vVec2); pt3.Project(pMainBeamHeightPlane, pSeccBeam.PhysicalCSMid.XAxis);
                        vVec2.Normalize(); vVec2.Multiply(-dfHeight / 2); pt4.Add(vVec2); pt4.Project(pMainBeamHeightPlane, pSeccBeam.PhysicalCSMid.XAxis);

                        collPts.Clear();
                        collPts.Add(pt3);
                        collPts.Add(pt4);
                    }

                    // The first point along plate up is projected into the planes through pt1
                    // along the side and normal directions, leaving only the up-direction distance
                    // to pt1.
                    if ((int)collPts.Count > 0)
                    {
                        Utils.SortPoints(ref collPts, vPlTopDir);
                        IPoint3d pt4 = collPts[0];

                        IPlane pPlatePointPoz = (IPlane)new DSCGEOMCOMLib.planeClass();
                        pPlatePointPoz.CreateFromPointAndNormal(pt1, vPlSideDir);
                        pt4.Project(pPlatePointPoz, vPlSideDir);
                        pPlatePointPoz.CreateFromPointAndNormal(pt1, vPlNorm);
                        pt4.Project(pPlatePointPoz, vPlNorm);

                        dfOffsetInAddition = pt1.DistanceTo(pt4);
                        IPoint3d pt5;
                        // The offset is negated when Utils.getHighestPt returns pt4 as the higher
                        // point along plate up.
                        Utils.getHighestPt(pt1, pt4, vPlTopDir, out pt5);
                        if (Utils.Equals(pt5.x, pt4.x) && Utils.Equals(pt5.y, pt4.y) && Utils.Equals(pt5.z, pt4.z))
                        {
                            dfOffsetInAddition = dfOffsetInAddition * -1;
                        }
                    }
                }

                // Example: a plate-to-secondary-top distance of 60 and an offset of 20 give 40,
                // and a negated offset gives 80.
                dfDistBetMainBeam = dfDistBetMainBeam - dfOffsetInAddition;
                return dfDistBetMainBeam;
            }
        }

        /// <summary>
        /// Builds the end plate frame: up as local X, side as local Y and normal as local Z. The
        /// weld, sloped stiffener and offset helpers all use it.
        /// </summary>
        private void getPlateDirections(IBeam mainBeam, IBeam secBeam, out IVector3d vPlTopDir, out IVector3d vPlNorm, out IVector3d vPlSideDir)
        {
            // New vectors are created so the out parameters are always assigned. Their final
            // values are copied in at the end.
            vPlTopDir = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            vPlNorm = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            vPlSideDir = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();

            // Get end plate orientation from beam one and the beam ends context
            DSCGEOMCOMLib.Vector3d vMainBeamVertical = new DSCGEOMCOMLib.Vector3dClass();
            vMainBeamVertical.Create(0, 0, 1);

            ICS3d csMain = (ICS3d)new DSCGEOMCOMLib.CS3dClass();
            IVector3d vSecUp;
            IVector3d vSecNorm = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
            IVector3d vSecSide = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();

            // The end points of the main member decide the branch: different heights mean an
            // inclined or vertical main member.
            IPoint3d pt1 = mainBeam.StartPoint;
            IPoint3d pt2 = mainBeam.EndPoint;
            ICS3d csMe = null;
            ICS3d unused1 = null;
            eBeamEnd unused2 = default(eBeamEnd);
            eBeamEnd unused3 = default(eBeamEnd);

            // Compute the plate direction

            // Create plate orientation from the main beam orientation.
            // Projection algorithm may fail because of the 
            // thickness = gauge situations
            if (Utils.Equals(pt1.z, pt2.z) == false)
            {
                IPoint3d pt1Hightest;
                IPoint3d pt2Hightest;
                // Highest point along +Z and along -Z. Their difference points up along the main
                // member. The vector is flipped back to +Z afterwards, because it is reused below.
                Utils.getHighestPt(pt1, pt2, (IVector3d)vMainBeamVertical, out pt1Hightest);
                vMainBeamVertical.Multiply(-1);
                Utils.getHighestPt(pt1, pt2, (IVector3d)vMainBeamVertical, out pt2Hightest);
                vMainBeamVertical.Multiply(-1);

                vSecUp = vPlTopDir = pt1Hightest.Subtract(pt2Hightest);
                // The plate normal is the Z axis of the cut coordinate system, reversed.
                secBeam.getCutOuterCS(true, mainBeam, ref csMe, ref unused1, ref unused2, ref unused3, true);
                vPlNorm = csMe.ZAxis;
                vPlNorm.Multiply(-1);
            }
            else
            {
                // Level main member: up starts as the main member direction, from start to end.
                vSecUp = pt2.Subtract(pt1);

                bool bMainBeamRotated = false;
                Utils.isMainBeamRotated(mainBeam, secBeam, out bMainBeamRotated, true);
                if (bMainBeamRotated == true)
                {
                    vSecNorm = mainBeam.PhysicalCSStart.YAxis;
                }
                else
                {
                    vSecNorm = mainBeam.PhysicalCSStart.ZAxis;
                }

                secBeam.getCutOuterCS(true, mainBeam, ref csMe, ref unused1, ref unused2, ref unused3, true);
                vPlNorm = csMe.ZAxis;
                vPlNorm.Multiply(-1);

                // Secondary beam and main beam are not orthogonal (connect via a gusset)
                bool bMainBeamVertical2 = ((IVector3d)vMainBeamVertical).IsParallelWith(vPlNorm);
                if (bMainBeamVertical2 == false)
                {
                    // Transform up for a parameterization of the torsors 
                    //(Torsor are parameterized relative to the plane of the column)
                    vSecUp = ((IVector3d)vMainBeamVertical).CrossProduct(vPlNorm);
                }
                // Up is reversed in this branch only.
                vSecUp.Multiply(-1);
            }

            // plate up determined, side determined
            vSecSide = vPlNorm.CrossProduct(vSecUp); // Plate local Y

            // The frame origin comes from the cut system, and csMe is set in both branches.
            csMain.Origin = csMe.Origin;
            csMain.XAxis = vSecUp;
            csMain.YAxis = vSecSide;
            csMain.ZAxis = vPlNorm;
            // Rotate plate CS to conform to the joint design convention
            bool bSecMainBeamRotated = false;
            // When the secondary member is rotated relative to the main one, the frame turns by
            // -90 degrees about the normal, which swaps up and side.
            Utils.isMainBeamRotated(secBeam, mainBeam, out bSecMainBeamRotated, true);
            if (bSecMainBeamRotated)
            {
                csMain.RotateCSAroundZ(-Math.PI / 2);
            }
            // The outputs are copied from the frame, overwriting the values assigned earlier.
            vPlTopDir.setFrom(csMain.XAxis);
            vPlNorm.setFrom(csMain.ZAxis);
            vPlSideDir.setFrom(csMain.YAxis);
        }

        /// <summary>
        /// Loads everything the checks need from configuration, module data and the model:
        /// standard, thread condition, report format, design system, FEXX, per-case forces and
        /// their projections, materials, secondary depth, plate dimensions, default weld size, hole
        /// tolerance and plate thickness.
        /// </summary>
        private void setDefaultValues(bool bUsedForChecking, out bool bShowLoadCaseName)
        {
            string sWeldManualSize;
            int nDefaultNAStandard;
            int nDetailedReportFormat;
            int nWeldElecLowStrength;
            int nMomentType;

            // Configuration defaults come first, and module data stored on the joint overrides
            // each one when present.
            Utils.getConfigurationData(out sWeldManualSize, out nDefaultNAStandard, out m_nDefaultUniformLoad, out nWeldElecLowStrength, out nMomentType, out m_nBoltCheckMethod);
            nDefaultNAStandard = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultNAStandard", nDefaultNAStandard);

            m_nDefaultUniformLoad = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "DefaultUniformLoad", m_nDefaultUniformLoad);

            nWeldElecLowStrength = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "UFLType", nWeldElecLowStrength);
            sWeldManualSize = (string)Utils.getJointNSAModuleSpecificData(m_joint, this, "WeldElectrode", sWeldManualSize);
            // The thread condition has no configuration default, so 0 is used.
            int nThreadCondition = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "BoltThreadCondition", 0);

            nMomentType = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "MomentType", nMomentType);

            // The bolt check method is forced to 0 whatever the configuration says.
            m_nBoltCheckMethod = 0;

            nDetailedReportFormat = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "ReportFormat", Utils.getDefaultINT("C0_JointDesignReportFormat"));

            if (nThreadCondition == 0)
            {
                m_BoltThreadCondition = eBoltThreadCondition.N;
            }
            else
            {
                m_BoltThreadCondition = eBoltThreadCondition.X;
            }
            if (nDefaultNAStandard == 0)
            {
                m_NAStandard = NAStandard.LRFD;
            }
            else
            {
                m_NAStandard = NAStandard.ASD;
            }
            if (nDetailedReportFormat == 0)
            {
                m_DetailedReportFormat = eDetailedReportFormat.RTF;
            }
            else
            {
                m_DetailedReportFormat = eDetailedReportFormat.HTML;
            }

            // Reset to Metric before Utils.getDesignSystem, so a joint without its own setting
            // gets Metric.
            m_DesignSystem = DesignSystem.Metric;
            Utils.getDesignSystem(m_joint, ref m_DesignSystem);
            m_dfFEXX = Utils.getFEXXValue(sWeldManualSize);
            // Automatic values default to 1 unless the joint uses detailed torsors. The
            // AutomaticValues module data overrides either way.
            int nAutomaticVals = 1;
            if (((IStressModuleJoint)m_joint).UseDetailedTorsors == true)
            {
                nAutomaticVals = 0;
            }
            nAutomaticVals = (int)Utils.getJointNSAModuleSpecificData(m_joint, this, "AutomaticValues", nAutomaticVals);

            // Uniform load efforts of the member pair for the chosen standard. Only automatic mode
            // uses them.
            Utils.getBeamUniformLoadEffort((IStraightBeam)m_joint.InputObjects[0], (IStraightBeam)m_joint.InputObjects[1], m_NAStandard, out m_dfTRPlastic, out m_dfTRElastic, out m_dfVR, out m_dfMPlastic, out m_dfMElastic);

            // Automatic mode uses one case. For shear, SINGLE_VALUE takes m_dfVR, otherwise
            // UFLType 0 takes the plastic value and any other UFLType the elastic one. The moment
            // follows MomentType, and the axial force is 0.
            if (1 == nAutomaticVals)
            {
                bShowLoadCaseName = false;
                m_dfV = new double[1];
                m_dfP = new double[1];
                m_dfM = new double[1];
                m_dfP_proj = new double[1];
                m_dfV_proj = new double[1];
                m_sCaseName = new string[1];

                if (m_nDefaultUniformLoad == (int)eUniformEffortType.SINGLE_VALUE)
                {
                    m_dfV[0] = m_dfVR;
                }
                else if (nWeldElecLowStrength == 0)
                {
                    m_dfV[0] = m_dfTRPlastic;
                }
                else
                {
                    m_dfV[0] = m_dfTRElastic;
                }

                if (nMomentType == (int)eMomentIntrinsicCapacity.PLASTIC)
                {
                    m_dfM[0] = m_dfMPlastic;
                }
                else
                {
                    m_dfM[0] = m_dfMElastic;
                }
                m_dfP[0] = 0;
            }
            else
            {
                // Load-case mode: moments, axial forces, shears and names come from the joint's
                // loading cases, and the projected arrays are sized to match. A single case whose
                // name starts with SimpleMax is shown without a title.
                bShowLoadCaseName = true;
                Utils.computeTheEfforts(m_joint, (IJointLoadingCases)((IStressModuleJoint)m_joint).GetJointNSAModuleLoadingCases(this), ((IStressModuleJoint)m_joint).UseDetailedTorsors, out m_dfM, out m_dfP, out m_dfV, out m_sCaseName, 1);
                m_dfP_proj = new double[m_sCaseName.Length];
                m_dfV_proj = new double[m_sCaseName.Length];
                if (m_sCaseName.Length == 1 && m_sCaseName[0].StartsWith("SimpleMax"))
                {
                    bShowLoadCaseName = false;
                }
            }
                // Each case is projected with its axial force and shear and with zero for the
                // other two effort inputs. Only the projected axial and shear outputs are kept.
                double r1, r2, r3, r4;
                for (int i = 0; i < m_sCaseName.Length; i++)
                    Utils.getCombinedForcesDataAtMain((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], null, m_dfP[i], m_dfV[i], 0, 0, out m_dfP_proj[i], out m_dfV_proj[i], out r3, out r4, out r1, out r2);

            // Member materials, built from their material names.
            m_MainBeamMaterial = new Material(((IEqualPartObject)m_joint.InputObjects[0]).Material.ToString());
            m_SecBeamMaterial = new Material(((IEqualPartObject)m_joint.InputObjects[1]).Material.ToString());

            // Checking uses the materials of the created parts, while presizing uses the
            // configured default for all three.
            if (bUsedForChecking)
            {
                string sPltMaterial = "ASTMA36";
                string sTrsMaterial = "ASTMA36";
                string sWDMaterial = "ASTMA36";

                // Each flag marks a material as found. A part that is not present (no web doubler,
                // or a missing top or bottom stiffener) is marked found up front, so the search
                // can stop early and that material keeps the literal default.
                bool bPltMaterialSet = false;
                bool bTrsMaterialSet = false;
                bool bWDMaterialSet = false;

                int nWebDbl = (int)Utils.getJointParameter(m_joint, "WebDoubler", 0);
                _ = (int)Utils.getJointParameter(m_joint, "StiffenerSloped", (int)eYesNo.NO);
                int nTopStiff = (int)Utils.getJointParameter(m_joint, "StiffenerTop", (int)eYesNo.NO);
                int nBottomStiff = (int)Utils.getJointParameter(m_joint, "StiffenerBottom", (int)eYesNo.NO);

                if (nWebDbl == (int)eYesNo.NO)
                {
                    bWDMaterialSet = true;
                }
                if (nTopStiff == (int)eYesNo.NO || nBottomStiff == (int)eYesNo.NO)
                {
                    bTrsMaterialSet = true;
                }

                // The first created part with each role name wins.
                for (int i = 0; i < (int)m_joint.CreatedObjects.Count; i++)
                {
                    string sCreatedObjectName = ((IRole)m_joint.CreatedObjects[i].RoleObject).Name.ToString();
                    if (bPltMaterialSet == false)
                    {
                        if (sCreatedObjectName == "Endplate")
                        {
                            sPltMaterial = ((IEqualPartObject)(m_joint.CreatedObjects[i])).Material.ToString();
                            bPltMaterialSet = true;
                        }
                    }
                    if (bTrsMaterialSet == false)
                    {
                        if (sCreatedObjectName == "Stiffener#1")
                        {
                            sTrsMaterial = ((IEqualPartObject)(m_joint.CreatedObjects[i])).Material.ToString();
                            bTrsMaterialSet = true;
                        }
                    }
                    if (bWDMaterialSet == false)
                    {
                        if (sCreatedObjectName == "WebDoubler#1")
                        {
                            sWDMaterial = ((IEqualPartObject)(m_joint.CreatedObjects[i])).Material.ToString();
                            bWDMaterialSet = true;
                        }
                    }
                    // Scanning stops once all three materials are known.
                    if (bPltMaterialSet && bTrsMaterialSet && bWDMaterialSet)
                    {
                        break;
                    }
                }

                m_PlateMaterial = new Material(sPltMaterial);
                m_TraStiffMaterial = new Material(sTrsMaterial);
                m_WebDblMaterial = new Material(sWDMaterial);
            }
            else
            {
                m_PlateMaterial = new Material(Utils.getDefaultSTR("C300_Material"));
                m_TraStiffMaterial = new Material(Utils.getDefaultSTR("C300_Material"));
                m_WebDblMaterial = new Material(Utils.getDefaultSTR("C300_Material"));
            }
            // The secondary depth at the cut must be known before the plate dimensions, because
            // height layout 2 and the outside rows use it.
            m_dSecBeamHeight = getSecBeamHeightAtShortening();
            getPlateDimensions4Presize();
            // Fallback size for all weld parameter lookups.
            m_dfDefaultWeldThickness = 4;
            m_dfHoleTolerance = Convert.ToDouble(Utils.getDefaultDBL("C401_HoleTolerance"));
            // Current plate thickness parameter, with its default from configuration. Presizing
            // starts from this value.
            m_dfPlateThickness = (double)Utils.getJointParameter(m_joint, "PlateThickness", Utils.getDefaultDBL("C300_Thickness"));
        }

        /// <summary>
        /// Adds the connection capacity summary to the report's first chapter, the standard chapter
        /// created by setInputBeamData.
        /// </summary>
        private void setConnectionCappacity(JointDesignReport Report)
        {
            Report.Chapter[0].AddSection(Prompts.Instance["ConnectionCapacity_Title"]);

            // Each line is written only for a capacity clearly above zero, together with the name
            // of the chapter that produced it.
            if (Report.ConnectionCapacity.MaxP > 0 && !Utils.Equals(Report.ConnectionCapacity.MaxP, 0))
            {
                string str = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxP"], Report.ConnectionCapacity.MaxP, Report.ConnectionCapacity.ChapterNameForMaxP);
                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(str, AstDocReport.ParagraphStatus.EXECUTIVE_BRIEF_RESULT);
            }
            if (Report.ConnectionCapacity.MaxV > 0 && !Utils.Equals(Report.ConnectionCapacity.MaxV, 0))
            {
                string str = GenericString.Format(Prompts.Instance["ConnectionCapacity_MaxV"], Report.ConnectionCapacity.MaxV, Report.ConnectionCapacity.ChapterNameForMaxV);
                Report.Chapter[0].Section[Report.Chapter[0].Section.Length - 1].AddParagraph(str, AstDocReport.ParagraphStatus.EXECUTIVE_BRIEF_RESULT);
            }
        }

        /// <summary>
        /// Creates the unit formatter and adds the report's opening: a chapter naming the standard
        /// and one section for each member.
        /// </summary>
        private void setInputBeamData(JointDesignReport Report)
        {
            // Every later GenericString call depends on this formatter.
            m_UnitFormattableString = new UnitFormattableString(new UnitsManager(m_joint.Units));
            if (m_NAStandard == NAStandard.LRFD)
            {
                Report.AddChapter(Prompts.Instance["Standard_LRFD"]);
            }
            else
            {
                Report.AddChapter(Prompts.Instance["Standard_ASD"]);
            }


            string sBeamName = "";
            string sID = "";

            // Each member section shows the profile run name, its id and the material run name.
            sID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[0]);
            sBeamName = ((IBeam)m_joint.InputObjects[0]).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["MainBeam"], sBeamName, sID, m_MainBeamMaterial.MaterialRunName));

            sID = Utils.GetAstID(m_joint, (IBeam)m_joint.InputObjects[1]);
            sBeamName = ((IBeam)m_joint.InputObjects[1]).getProfType().getRunname();
            Report.AddSection(GenericString.Format(Prompts.Instance["SecondaryBeam"], sBeamName, sID, m_SecBeamMaterial.MaterialRunName));
        }

        /// <summary>
        /// Computes m_dfPlateHeight and m_dfPlateWidth from the height and width layouts. It reads
        /// m_dSecBeamHeight, so that value must be current.
        /// </summary>
        private void getPlateDimensions4Presize()
        {
            int nPlateHeightLayout = (int)Utils.getJointParameter(m_joint, "PlateHeightLayout", 1);
            _ = (int)Utils.getJointParameter(m_joint, "TotalStartDistance", 1);
            _ = (double)Utils.getJointParameter(m_joint, "LayoutDistance", 75d);
            double dfProj1 = (double)Utils.getJointParameter(m_joint, "HeightProj1", 50d);
            double dfProj2 = (double)Utils.getJointParameter(m_joint, "HeightProj2", 50d);
            double dfPlateHeight = (double)Utils.getJointParameter(m_joint, "PlateHeight", 10d);

            // Height layout 0 uses the given height.
            if (nPlateHeightLayout == 0)
            {
                m_dfPlateHeight = dfPlateHeight;
            }
            else if (nPlateHeightLayout == 1)
            {

                // Height layout 1 sets the height to the extent of all rows plus HeightProj1 and
                // HeightProj2.
                int nMainBoltLayout = (int)Utils.getJointParameter(m_joint, "MainBoltLayout", 0);
                int nGr1Lines = (int)Utils.getJointParameter(m_joint, "Gr1Lines", 1);
                int nGr2Lines = (int)Utils.getJointParameter(m_joint, "Gr2Lines", 1);
                int nOutsideBolts = (int)Utils.getJointParameter(m_joint, "OutsideBolts", 0);
                int nFromLastBoltTop = (int)Utils.getJointParameter(m_joint, "FromLastBoltTop", 0);
                int nFromLastBoltBottom = (int)Utils.getJointParameter(m_joint, "FromLastBoltBottom", 0);
                int nTopLines = (int)Utils.getJointParameter(m_joint, "TopLines", 1);
                int nBottomLines = (int)Utils.getJointParameter(m_joint, "BottomLines", 1);
                double dfGr1StartDistance = (double)Utils.getJointParameter(m_joint, "Gr1StartDistance", 75d);
                double dfGr2StartDistance = (double)Utils.getJointParameter(m_joint, "Gr2StartDistance", 75d);
                double dfGr1IntermedDist = (double)Utils.getJointParameter(m_joint, "Gr1IntermedDist", 75d);
                double dfGr2IntermedDist = (double)Utils.getJointParameter(m_joint, "Gr2IntermedDist", 75d);
                double dfTopStartDistance = (double)Utils.getJointParameter(m_joint, "TopStartDistance", 75d);
                double dfBottomStartDistance = (double)Utils.getJointParameter(m_joint, "BottomStartDistance", 75d);
                double dfTopIntermedDist = (double)Utils.getJointParameter(m_joint, "TopIntermedDist", 75d);
                double dfBottomIntermedDist = (double)Utils.getJointParameter(m_joint, "BottomIntermedDist", 75d);

                // Gauge extent: the group gaps plus Gr2StartDistance when both groups exist.
                // Example: 2 and 2 rows at 75 give 225.
                double dfGaugeLines = 0;
                double dfGaugeLinesLength = 0;

                if (nGr1Lines > 1)
                {
                    dfGaugeLines += (nGr1Lines - 1) * dfGr1IntermedDist;
                }
                if (nGr1Lines > 0 && nGr2Lines > 0)
                {
                    dfGaugeLines += dfGr2StartDistance;
                }
                if (nGr2Lines > 1)
                {
                    dfGaugeLines += (nGr2Lines - 1) * dfGr2IntermedDist;
                }
                if (nOutsideBolts == 0)
                {
                    dfGaugeLinesLength = dfGaugeLines;
                }
                else
                {
                    // Top rows add their start distance and their gaps among themselves. Unless
                    // FromLastBoltTop is 1, they also add the gap to the gauge rows: the group's
                    // start distance in layout 0, or half the unused secondary depth otherwise.
                    dfGaugeLinesLength += dfGaugeLines;
                    if (nOutsideBolts == 1 || nOutsideBolts == 3)
                    {
                        if (nTopLines > 0)
                        {
                            if (nMainBoltLayout == 0)
                            {
                                dfGaugeLinesLength += dfTopStartDistance;
                                if (nFromLastBoltTop == 0)
                                {
                                    if (nGr1Lines > 0)
                                    {
                                        dfGaugeLinesLength = dfGaugeLinesLength + dfGr1StartDistance;
                                    }
                                    else if (nGr2Lines > 0)
                                    {
                                        dfGaugeLinesLength = dfGaugeLinesLength + dfGr2StartDistance;
                                    }
                                }
                                dfGaugeLinesLength = dfGaugeLinesLength + (nTopLines - 1) * dfTopIntermedDist;
                            }
                            else
                            {
                                dfGaugeLinesLength = dfGaugeLinesLength + dfTopStartDistance;
                                if (nFromLastBoltTop == 0)
                                {
                                    dfGaugeLinesLength = dfGaugeLinesLength + (m_dSecBeamHeight - dfGaugeLines) / 2;
                                }
                                dfGaugeLinesLength = dfGaugeLinesLength + (nTopLines - 1) * dfTopIntermedDist;
                            }
                        }
                    }
                    // Bottom rows mirror this. In layout 0 the depth remaining below the group is
                    // the secondary depth minus the group start distance and the gauge extent.
                    if (nOutsideBolts == 2 || nOutsideBolts == 3)
                    {
                        if (nBottomLines > 0)
                        {
                            if (nMainBoltLayout == 0)
                            {
                                dfGaugeLinesLength = dfGaugeLinesLength + dfBottomStartDistance;
                                if (nFromLastBoltBottom == 0)
                                {
                                    if (nGr1Lines > 0)
                                    {
                                        dfGaugeLinesLength = dfGaugeLinesLength + m_dSecBeamHeight - dfGr1StartDistance - dfGaugeLines;
                                    }
                                    else if (nGr2Lines > 0)
                                    {
                                        dfGaugeLinesLength = dfGaugeLinesLength + m_dSecBeamHeight - dfGr2StartDistance - dfGaugeLines;
                                    }
                                    else
                                    {
                                        dfGaugeLinesLength = dfGaugeLinesLength + m_dSecBeamHeight - dfGaugeLines;
                                    }
                                }
                                dfGaugeLinesLength = dfGaugeLinesLength + (nBottomLines - 1) * dfBottomIntermedDist;
                            }
                            else
                            {
                                dfGaugeLinesLength = dfGaugeLinesLength + dfBottomStartDistance;
                                if (nFromLastBoltBottom == 0)
                                {
                                    dfGaugeLinesLength = dfGaugeLinesLength + (m_dSecBeamHeight - dfGaugeLines) / 2;
                                }
                                dfGaugeLinesLength = dfGaugeLinesLength + (nBottomLines - 1) * dfBottomIntermedDist;
                            }
                        }
                    }
                }

                // Example: a gauge extent of 225 and projections of 50 and 50 give 325.
                m_dfPlateHeight = dfGaugeLinesLength + dfProj1 + dfProj2;
            }
            else
            {
                // Other height layouts use the secondary depth plus both projections: 300 + 50 +
                // 50 = 400.
                m_dfPlateHeight = m_dSecBeamHeight + dfProj1 + dfProj2;
            }

            int nPlateWidthLayout = (int)Utils.getJointParameter(m_joint, "PlateWidthLayout", 2);
            double dfWidth = (double)Utils.getJointParameter(m_joint, "Width", 10d);
            double dfWidthProj1 = (double)Utils.getJointParameter(m_joint, "WidthProj1", 50d);
            double dfWidthProj2 = (double)Utils.getJointParameter(m_joint, "WidthProj2", 50d);

            // Width layout 0 takes Width as it is. Layout 1 adds both projections to the secondary
            // PROFCOMMONDATA_W, so 150 + 50 + 50 = 250.
            if (nPlateWidthLayout == 0)
            {
                m_dfPlateWidth = dfWidth;
            }
            else if (nPlateWidthLayout == 1)
            {
                double dSecBeamWidth = ((IStraightBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W);
                m_dfPlateWidth = dfWidthProj1 + dfWidthProj2 + dSecBeamWidth;
            }
            else
            {
                // Other width layouts build the width from the bolt columns plus both projections,
                // with the same gauge override as getBoltPattern.
                int nBoltsOnGaugeLine = (int)Utils.getJointParameter(m_joint, "BoltsOnGaugeLine", 1);
                int nBoltsDefinedByMainBeam = (int)Utils.getJointParameter(m_joint, "BoltsDefinedByMainBeam", 0);
                int nNumberOfBoltsPerSide = (int)Utils.getJointParameter(m_joint, "NumberOfBoltsPerSide", 1);
                double dfLayoutDistance = (double)Utils.getJointParameter(m_joint, "CenterDistance", 75d);
                double dfIntermediateDistance = (double)Utils.getJointParameter(m_joint, "IntermediateDistance", 75d);

                bool bMainBeamRotated;
                bool bSecMainBeamRotated;
                Utils.isMainBeamRotated((IStraightBeam)m_joint.InputObjects[0], (IStraightBeam)m_joint.InputObjects[1], out bMainBeamRotated, true);
                Utils.isMainBeamRotated((IStraightBeam)m_joint.InputObjects[1], (IStraightBeam)m_joint.InputObjects[0], out bSecMainBeamRotated, true);
                if (!bMainBeamRotated && !bSecMainBeamRotated && nBoltsOnGaugeLine == 1)
                {
                    Utils.GetGaugeLinesDist((IBeam)m_joint.InputObjects[0], out dfLayoutDistance, false);
                }

                // Example: center distance 75 and 2 per side at 75 with projections of 50 give 75
                // + 75 + 100 = 250. When bolts are defined by the main member, the secondary width
                // is added too. With zero bolts per side, m_dfPlateWidth keeps its previous value.
                if (nNumberOfBoltsPerSide > 0 && nBoltsDefinedByMainBeam == 0)
                {
                    m_dfPlateWidth = dfLayoutDistance + (nNumberOfBoltsPerSide - 1) * dfIntermediateDistance + dfWidthProj1 + dfWidthProj2;
                }
                else if (nNumberOfBoltsPerSide > 0)
                {
                    m_dfPlateWidth = dfLayoutDistance + ((IStraightBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W) + (nNumberOfBoltsPerSide - 1) * dfIntermediateDistance + dfWidthProj1 + dfWidthProj2;
                }

            }
        }

        /// <summary>
        /// Returns the main member's PROFCOMMONDATA_tw when Utils reports it rotated and its
        /// PROFCOMMONDATA_Tf otherwise. This is the second ply thickness in the bolt and plate
        /// checks.
        /// </summary>
        private double getMainBeamFaceThickness()
        {
            bool bIsPureRotated;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bIsPureRotated, true);
            if (bIsPureRotated)
            {
                return ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_tw);
            }
            else
            {
                return ((IBeam)m_joint.InputObjects[0]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_Tf);
            }
        }

        /// <summary>
        /// Computes the weld lengths between plate and secondary member for the web and the top and
        /// bottom flanges, from the plate height, the top distance and the measured depth.
        /// </summary>
        private void getWeldLengths(out double dWeldLengthOnWeb, out double dWeldLengthOnFlangeTop, out double dWeldLengthOnFlangeBottom)
        {
            ICS3d csBeamEnd = null;
            ICS3d csEndPlate = null;
            eBeamEnd unused1 = default(eBeamEnd);
            eBeamEnd unused2 = default(eBeamEnd);

            IBeam pMainBeam = (IBeam)m_joint.InputObjects[0];
            IBeam pSecBeam = (IBeam)m_joint.InputObjects[1];
            // All three lengths start at 0, so profiles of other types report only a web length.
            dWeldLengthOnWeb = 0;
            dWeldLengthOnFlangeTop = 0;
            dWeldLengthOnFlangeBottom = 0;

            string sBeamType = Utils.getBeamType(pSecBeam);

            // The profile types I, U, T, C and W use flange and web formulas. Other types use the
            // perimeter of the projected outline.
            if (sBeamType == "I" || sBeamType == "U" || sBeamType == "T" || sBeamType == "C" || sBeamType == "W")
            {
                // The local names differ from the values read: dfFlangeWidth holds
                // PROFCOMMONDATA_W, dfFlangeThick holds PROFCOMMONDATA_tw, dfthw holds
                // PROFCOMMONDATA_Tf and dfthf holds PROFCOMMONDATA_H.
                double dfFlangeWidth = (double)pSecBeam.getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W);
                double dfFlangeThick = (double)pSecBeam.getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_tw);
                double dfthw = (double)pSecBeam.getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_Tf);
                double dfthf = (double)pSecBeam.getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_H);

                // Tf is scaled by the ratio of the measured depth to the profile depth, and H is
                // replaced by the measured depth. Example: Tf 10, H 300 and a measured depth of
                // 360 give 12 and 360.
                dfthw = dfthw * m_dSecBeamHeight / dfthf;
                dfthf = m_dSecBeamHeight;

                IVector3d vPlTopDir;
                IVector3d vPlNorm;
                IVector3d vPlSideDir;
                // Plate up direction. The test below checks whether the secondary's local Z,
                // projected onto the plate, points the same way within 0.01; for T and W profiles
                // that result removes both flange welds.
                getPlateDirections(pMainBeam, pSecBeam, out vPlTopDir, out vPlNorm, out vPlSideDir);

                pSecBeam.getCutOuterCS(false, pMainBeam, ref csBeamEnd, ref csEndPlate, ref unused1, ref unused2, true);
                IPlane pPlate = (IPlane)new DSCGEOMCOMLib.planeClass();
                pPlate.CreateFromPointAndNormal(csBeamEnd.Origin, csBeamEnd.ZAxis);

                IVector3d vWebPos = pSecBeam.PhysicalCSMid.ZAxis;
                vWebPos.Project(pPlate);
                bool bParallel = vPlTopDir.IsCodirectionalWithTol(vWebPos, 0.01);

                // A top flange weld exists when the top distance is positive, or when its
                // magnitude is below the scaled Tf. Its length is 2 * W + 2 * Tf - tw, so 150, 10
                // and 7 give 313.
                if (m_dTopDistBtwSecBeamAndPlate > 0 || Math.Abs(m_dTopDistBtwSecBeamAndPlate) < dfthw)
                {
                    if ((sBeamType == "T" || sBeamType == "W") && bParallel == true)
                    {
                        dWeldLengthOnFlangeTop = 0;
                    }
                    else
                    {
                        dWeldLengthOnFlangeTop = 2.0 * dfFlangeWidth + 2.0 * dfthw - dfFlangeThick;
                    }
                }

                if (dWeldLengthOnFlangeTop > 0)
                {
                    double dfSpaceUnclearedByFlange = 0;
                    if (m_dTopDistBtwSecBeamAndPlate > 0)
                    {
                        dfSpaceUnclearedByFlange = m_dfPlateHeight - m_dTopDistBtwSecBeamAndPlate - dfthw;
                    }
                    else
                    {
                        dfSpaceUnclearedByFlange = m_dfPlateHeight - (dfthw - Math.Abs(m_dTopDistBtwSecBeamAndPlate));
                    }

                    if (dfSpaceUnclearedByFlange > (dfthf - dfthw))
                    {
                        if (sBeamType == "T" || sBeamType == "W")
                        {
                            dWeldLengthOnWeb = dfthf - dfthw;
                        }
                        else
                        {
                            dWeldLengthOnWeb = dfthf - 2 * dfthw;
                        }
                    }
                    else
                    {
                        dWeldLengthOnWeb = dfSpaceUnclearedByFlange;
                    }
                }
                else
                {
                    // Without a top flange weld, the web length is H minus the magnitude of the
                    // top distance minus Tf, capped at the plate height.
                    double dSpaceUnclearedExcludingMainBeamFlangeThickness = 0;
                    dSpaceUnclearedExcludingMainBeamFlangeThickness = dfthf - Math.Abs(m_dTopDistBtwSecBeamAndPlate) - dfthw;

                    if (dSpaceUnclearedExcludingMainBeamFlangeThickness > m_dfPlateHeight || Math.Abs(dSpaceUnclearedExcludingMainBeamFlangeThickness - m_dfPlateHeight) < 0.000001)
                    {
                        dWeldLengthOnWeb = m_dfPlateHeight;
                    }
                    else
                    {
                        dWeldLengthOnWeb = dSpaceUnclearedExcludingMainBeamFlangeThickness;
                    }
                }

                // A bottom flange weld exists when the plate height minus the top distance minus
                // the depth is positive, or when its magnitude is below Tf. Example: 400 - 50 -
                // 300 = 50 gives 313.
                if ((sBeamType == "T" || sBeamType == "W") && bParallel == true)
                {
                    dWeldLengthOnFlangeBottom = 0;
                }
                else
                {
                    double dfSpaceUnclearedByOppositeFlange = 0;
                    dfSpaceUnclearedByOppositeFlange = m_dfPlateHeight - m_dTopDistBtwSecBeamAndPlate - dfthf;
                    if (dfSpaceUnclearedByOppositeFlange > 0 || Math.Abs(dfSpaceUnclearedByOppositeFlange) < dfthw)
                    {
                        dWeldLengthOnFlangeBottom = 2 * dfFlangeWidth + 2 * dfthw - dfFlangeThick;
                    }
                }

                // The web is welded on both sides, so 280 becomes 560.
                dWeldLengthOnWeb = dWeldLengthOnWeb * 2;
                return;
            }
            else
            {
                // Get End Plate Section Profile
                IProfType pProfile2 = pSecBeam.getProfType();
                // Other profiles: the outer outline is placed at the secondary start position and
                // projected along its X axis onto the cut plane. Its perimeter becomes the web
                // length.
                IAugPolygon3d Secaugpoly = pProfile2.getOuterAugPolygon(false, 0.0001, false, false);
                IMatrix3d convMatrix1 = pSecBeam.getMatSysAsXY2Sys();
                ICS3d pCS;
                pCS = pSecBeam.get_PhysicalCSAt(eBeamEnd.eEnd1);
                IMatrix3d matPos = pCS.Matrix3d;
                Secaugpoly.TransformBy(convMatrix1);
                Secaugpoly.TransformBy(matPos);

                ICS3d csBeamHeightSec = null;
                ICS3d csMainHeightSec = null;
                eBeamEnd unused12 = default(eBeamEnd);
                eBeamEnd unused13 = default(eBeamEnd);

                pSecBeam.getCutOuterCS(false, pMainBeam, ref csBeamHeightSec, ref csMainHeightSec, ref unused12, ref unused13, true);
                IPlane pHeightSec = (IPlane)new DSCGEOMCOMLib.planeClass();
                pHeightSec.CreateFromPointAndNormal(csBeamHeightSec.Origin, csBeamHeightSec.ZAxis);
                Secaugpoly.Project(pHeightSec, pSecBeam.PhysicalCSMid.XAxis);
                dWeldLengthOnWeb = (double)Secaugpoly.Perimeter;
            }
        }

        /// <summary>
        /// Called from SetPresizeValues before the first pattern is built.
        /// </summary>
        private void setSituationPresizeValues()
        {
            Utils.useSituationParameter(m_joint, "BoltType");
            Utils.useSituationParameter(m_joint, "BoltGrade");
            Utils.useSituationParameter(m_joint, "BoltAssembly");
            Utils.useSituationParameter(m_joint, "BoltDiameter");
            Utils.useSituationParameter(m_joint, "PlateClearance");
        }

        /// <summary>
        /// Decides between the beam-to-beam and the column-flange layout and sets
        /// m_dfBoltFlangeDist. Along the way it refreshes the secondary depth, the plate-to-top
        /// distance and the plate dimensions.
        /// </summary>
        private void computeJointSituation()
        {
            // The layout is beam-to-beam unless the test below finds otherwise.
            m_bColumnFlange_BeamSituation = false;
            // Depth, pattern, top distance and plate dimensions are refreshed in that order,
            // because each later step reads the earlier results.
            this.m_dSecBeamHeight = this.getSecBeamHeightAtShortening();

            RectangularBoltPattern BoltPattern;
            getBoltPattern(out BoltPattern, false);
            bool bMainBeamRotated;
            Utils.isMainBeamRotated((IBeam)m_joint.InputObjects[0], (IBeam)m_joint.InputObjects[1], out bMainBeamRotated, true);
            double dfDistBtwPlAndSecBeamTop = getDistBtwPlateAndSecBeamTop(BoltPattern);

            getPlateDimensions4Presize();
            // Only an unrotated main member can give the column-flange layout. It is chosen when
            // the first end distance is shorter than the plate part above the secondary top, or
            // when the plate part below the secondary bottom is longer than the last end distance.
            if (!bMainBeamRotated)
            {
                if (BoltPattern.IntermedDistRows[0] < dfDistBtwPlAndSecBeamTop || m_dfPlateHeight - m_dSecBeamHeight - dfDistBtwPlAndSecBeamTop > BoltPattern.IntermedDistRows[BoltPattern.IntermedDistRows.Length - 1])
                {
                    // m_dfBoltFlangeDist takes the smaller positive difference. Example: top part
                    // 100 and first entry 40 give 60; bottom part 400 - 250 - 100 = 50 and last
                    // entry 40 give 10; both are positive, so 10 is used.
                    double dDistToTop = dfDistBtwPlAndSecBeamTop - BoltPattern.IntermedDistRows[0];
                    double dDistToBottom = m_dfPlateHeight - m_dSecBeamHeight - dfDistBtwPlAndSecBeamTop - BoltPattern.IntermedDistRows[BoltPattern.IntermedDistRows.Length - 1];
                    m_bColumnFlange_BeamSituation = true;
                    if (dDistToTop > 0 && dDistToBottom > 0)
                    {
                        m_dfBoltFlangeDist = Math.Min(dDistToTop, dDistToBottom);
                    }
                    else if (dDistToTop > 0)
                    {
                        m_dfBoltFlangeDist = dDistToTop;
                    }
                    else
                    {
                        m_dfBoltFlangeDist = dDistToBottom;
                    }
                }
            }
        }

        /// <summary>
        /// Splits the bolt rows into a moment group at the top and a shear group at the bottom, and
        /// returns the lever arm between their centers and the bolt count of each group.
        /// </summary>
        private void computeBoltData4ColumnFlange_BeamSituation(RectangularBoltPattern BoltPattern, out double dfDistanceBtwWeightCenters, out int nNumberOfMomentCapableBolts, out int nNumberOfShearCapableBolts)
        {
            dfDistanceBtwWeightCenters = 0;
            nNumberOfMomentCapableBolts = 0;
            nNumberOfShearCapableBolts = 0;

            // Row gaps are copied into a 20-entry buffer, and the positions follow from cumulative
            // sums.
            double[] pdfBoltDistances = new double[20];

            // The row count is the pattern's row array length minus 1.
            int nRows = BoltPattern.IntermedDistRows.Length - 1;

            double dfTotalDist = 0;
            int i;
            for (i = 1; i < BoltPattern.IntermedDistRows.Length - 1; i++)
            {
                pdfBoltDistances[i - 1] = BoltPattern.IntermedDistRows[i];
                dfTotalDist += BoltPattern.IntermedDistRows[i];
            }

            // Compute how many bolts are required for Max moment check
            double dfBoltPatternWeightCenter2 = 0;
            // Mean row position measured from the first row. Example: 4 rows at 75 sit at 0, 75,
            // 150 and 225, so the mean is 450 / 4 = 112.5.
            double dfTotalDist2 = 0;
            for (int j = 0; j < nRows - 1; j++)
            {
                dfBoltPatternWeightCenter2 += pdfBoltDistances[j] + dfTotalDist2;
                dfTotalDist2 += pdfBoltDistances[j];
            }

            dfBoltPatternWeightCenter2 = dfBoltPatternWeightCenter2 / nRows;

            double dfBoltPatternWeightCenter = 0;
            double dfActBoltPatternWeightCenter = 0f;
            bool bCenterRowExists = false;
            dfTotalDist2 = 0;
            // Rows up to the mean form the moment group, and the scan stops at the first row at or
            // past the mean. Example: the third row at 150 passes 112.5, so the top 2 rows are
            // moment rows with a mean position of 75 / 2 = 37.5. A row exactly at the mean is set
            // aside as a center row.
            for (int j = 0; j < nRows - 1; j++)
            {
                dfActBoltPatternWeightCenter = dfBoltPatternWeightCenter;
                dfBoltPatternWeightCenter += pdfBoltDistances[j] + dfTotalDist2;
                dfTotalDist2 += pdfBoltDistances[j];

                if (dfTotalDist2 > dfBoltPatternWeightCenter2 || Utils.Equals(dfTotalDist2, dfBoltPatternWeightCenter2))
                {
                    dfBoltPatternWeightCenter = dfActBoltPatternWeightCenter;
                    nNumberOfMomentCapableBolts = j + 1;
                    if (Utils.Equals(dfTotalDist2, dfBoltPatternWeightCenter2))
                    {
                        bCenterRowExists = true;
                    }
                    break;
                }
            }

            // If no row reaches the mean (for example a single row), the count stays zero and the
            // division is skipped.
            if (nNumberOfMomentCapableBolts > 0)
                dfBoltPatternWeightCenter = dfBoltPatternWeightCenter / nNumberOfMomentCapableBolts;

            // Compute how many bolts are allow for maximum shear check
            double dfBoltPatternWeightCenter3 = 0;
            dfTotalDist2 = 0;
            // The remaining rows, less a center row, form the shear group. Their mean distance
            // from the last row is summed from the bottom up: rows at 0 and 75 give 37.5.
            nNumberOfShearCapableBolts = nRows - nNumberOfMomentCapableBolts;
            if (bCenterRowExists)
            {
                nNumberOfShearCapableBolts = nNumberOfShearCapableBolts - 1;
            }
            for (int j = nRows - 2; j >= nRows - nNumberOfShearCapableBolts; --j)
            {
                dfBoltPatternWeightCenter3 += pdfBoltDistances[j] + dfTotalDist2;
                dfTotalDist2 += pdfBoltDistances[j];
            }
            dfBoltPatternWeightCenter3 = dfBoltPatternWeightCenter3 / nNumberOfShearCapableBolts;

            // Lever arm: the total extent minus both group offsets, 225 - 37.5 - 37.5 = 150.
            dfDistanceBtwWeightCenters = dfTotalDist - dfBoltPatternWeightCenter - dfBoltPatternWeightCenter3;

            // Row counts become bolt counts, with NumberOfBoltsPerSide on each of two sides per
            // row. Example: 1 per side turns 2 rows into 4 bolts.
            int nBoltsOnGaugeLine = (int)Utils.getJointParameter(m_joint, "NumberOfBoltsPerSide", 1);

            nNumberOfMomentCapableBolts = nNumberOfMomentCapableBolts * nBoltsOnGaugeLine * 2;
            nNumberOfShearCapableBolts = nNumberOfShearCapableBolts * nBoltsOnGaugeLine * 2;
        }

        /// <summary>
        /// Returns the plate bending length for one load case. A positive moment measures from the
        /// top and any other moment from the bottom.
        /// </summary>
        private double getPlateBindingLength(RectangularBoltPattern BoltPattern, int nTorsorsIndex)
        {
            double dBinding = 0;
            if (m_dfM[nTorsorsIndex] > 0)
            {
                // A negative overhang returns 0. Otherwise gaps are added from the top until the
                // sum exceeds the overhang, and that sum is returned. Example: top distance 100
                // and first entry 40 give 60, and the first gap of 75 exceeds it, so 75 is
                // returned. If no sum exceeds it, 0 is returned.
                double dBindingFromTop = m_dTopDistBtwSecBeamAndPlate - BoltPattern.IntermedDistRows[0];
                if (dBindingFromTop < 0)
                {
                    return 0;
                }

                double dSum = 0;
                for (int i = 1; i < BoltPattern.IntermedDistRows.Length - 1; i++)
                {
                    dSum += BoltPattern.IntermedDistRows[i];
                    if (dSum > dBindingFromTop)
                    {
                        dBinding = dSum;
                        break;
                    }
                }
            }
            else
            {
                // Bottom side: plate height minus secondary depth minus top distance minus the
                // last end distance, with gaps added from the bottom up.
                double dBindingFromBottom = m_dfPlateHeight - m_dSecBeamHeight - m_dTopDistBtwSecBeamAndPlate - BoltPattern.IntermedDistRows[BoltPattern.IntermedDistRows.Length - 1];
                if (dBindingFromBottom < 0)
                {
                    return 0;
                }

                double dSum = 0;
                for (int i = BoltPattern.IntermedDistRows.Length - 2; i > 0; i--)
                {
                    dSum += BoltPattern.IntermedDistRows[i];
                    if (dSum > dBindingFromBottom)
                    {
                        dBinding = dSum;
                        break;
                    }
                }
            }
            return dBinding;
        }

        /// <summary>
        /// Returns the smallest distance from the main member's end planes to the secondary
        /// member's end origins. checkColumn passes it to the column check.
        /// </summary>
        private double computeDistBtwSecBeamAndColTop(IBeam mainBeam, IBeam secBeam)
        {
            // Planes through both end origins of the main member, normal to their local X.
            DSCGEOMCOMLib.plane plStart = new DSCGEOMCOMLib.planeClass();
            DSCGEOMCOMLib.plane plEnd = new DSCGEOMCOMLib.planeClass();

            plStart.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)mainBeam.PhysicalCSStart.Origin, (DSCGEOMCOMLib.Vector3d)mainBeam.PhysicalCSStart.XAxis);
            plEnd.CreateFromPointAndNormal((DSCGEOMCOMLib.Point3d)mainBeam.PhysicalCSEnd.Origin, (DSCGEOMCOMLib.Vector3d)mainBeam.PhysicalCSEnd.XAxis);

            // Four distances. The smallest is returned, so 500, 4500, 3500 and 7500 give 500.
            double dSSS = plStart.get_DistanceTo((DSCGEOMCOMLib.Point3d)secBeam.PhysicalCSStart.Origin);
            double dSSE = plStart.get_DistanceTo((DSCGEOMCOMLib.Point3d)secBeam.PhysicalCSEnd.Origin);
            double dSES = plEnd.get_DistanceTo((DSCGEOMCOMLib.Point3d)secBeam.PhysicalCSStart.Origin);
            double dSEE = plEnd.get_DistanceTo((DSCGEOMCOMLib.Point3d)secBeam.PhysicalCSEnd.Origin);
            return Math.Min(Math.Min(dSSS, dSSE), Math.Min(dSES, dSEE));
        }

        /// <summary>
        /// Derives the transverse stiffener length, thickness, width and full-length flag from the
        /// stiffener options and the main member geometry.
        /// </summary>
        private void getTraStiffData(out double dTraStiffLen, out double dTraStiffThick, out double dTraStiffWidth, out bool bFullLength)
        {
            bFullLength = true;
            dTraStiffLen = 0;
            dTraStiffThick = 0;
            dTraStiffWidth = 0;

            IBeam pMainBeam = (IBeam)m_joint.InputObjects[0];
            IBeam pSecBeam = (IBeam)m_joint.InputObjects[1];

            // The width is half of the main member's PROFCOMMONDATA_W minus PROFCOMMONDATA_tw:
            // (300 - 10) / 2 = 145.
            double dWeb = pMainBeam.getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_W);
            double dFlange = pMainBeam.getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_tw);

            dTraStiffWidth = (dWeb - dFlange) / 2;

            double dValue = 0;

            double dLenD;
            double dTraStifFluage = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_Tf);

            // The top and bottom thicknesses default to the secondary PROFCOMMONDATA_Tf.
            double dThickU = (double)Utils.getJointParameter(m_joint, "ThicknessTop", dTraStifFluage);
            double dThickD = (double)Utils.getJointParameter(m_joint, "ThicknessBottom", dTraStifFluage);

            double dOffsetU = (double)Utils.getJointParameter(m_joint, "ValueTop", 0.0);
            double dOffsetD = (double)Utils.getJointParameter(m_joint, "ValueBottom", 0.0);

            int nStiffU = (int)Utils.getJointParameter(m_joint, "StiffenerTop", (int)eYesNo.NO);
            int nStiffD = (int)Utils.getJointParameter(m_joint, "StiffenerBottom", (int)eYesNo.NO);

            // ValueTop and ValueBottom are used as the lengths unless one of them is near zero.
            dValue = dOffsetU;
            dLenD = dOffsetD;
            if (dOffsetU < 0.00001 || dOffsetD < 0.00001)
            {
                // Options other than 4 on either side derive the lengths from the main member's
                // depth between flanges.
                if (nStiffU != 4 || nStiffD != 4)
                {
                    double dfGap = Utils.getDefaultDBL("C0_StiffenerFlangeGap");
                    double dHeight = pMainBeam.getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_H);
                    double dThicknessTw = pMainBeam.getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_Tf);
                    // The bottom side uses these copies, taken before the angle scaling below.
                    double dWidth = dHeight;
                    double dThickness = dThicknessTw;

                    // When the members' Y axes are aligned (angle near 0 or 2π), depth and flange
                    // thickness are divided by the sine of the angle between the X axes, folded to
                    // at most π/2. A sine near zero counts as 1. Example: 30 degrees gives a
                    // factor of 2.
                    double dfAngleAlpha = pMainBeam.PhysicalCSMid.XAxis.GetAngle(pSecBeam.PhysicalCSMid.XAxis);
                    double dfAngleTheta = pMainBeam.PhysicalCSMid.YAxis.GetAngle(pSecBeam.PhysicalCSMid.YAxis);

                    if (Math.Abs(dfAngleTheta) < 0.0001 || Math.Abs(2 * Math.PI - dfAngleTheta) < 0.0001)
                    {
                        dfAngleAlpha = Math.Min(Math.Abs(dfAngleAlpha), Math.Abs(Math.PI - dfAngleAlpha));
                        double dfSinAlpha = Math.Sin(dfAngleAlpha);

                        if (Math.Abs(dfSinAlpha) < 0.000001)
                        {
                            dfSinAlpha = 1;
                        }

                        dHeight = dHeight * (1 / dfSinAlpha);
                        dThicknessTw = dThicknessTw * (1 / dfSinAlpha);
                    }

                    // Top length by option: 1 gives H - 2 * Tf, 2 gives half of it and 3 gives
                    // three quarters; other options keep the given value. Example: 300 and 10 give
                    // 280, 140 and 210.
                    if (dOffsetU < 0.00001)
                    {
                        switch (nStiffU)
                        {
                            case 1: dValue = dHeight - 2 * dThicknessTw; break;
                            case 2: dValue = (dHeight - 2 * dThicknessTw) / 2; break;
                            case 3: dValue = (dHeight - 2 * dThicknessTw) * 3 / 4; break;
                        }
                    }
                    if (dOffsetD < 0.00001)
                    {
                        switch (nStiffD)
                        {
                            case 1: dLenD = dWidth - 2 * dThickness; break;
                            case 2: dLenD = (dWidth - 2 * dThickness) / 2; break;
                            case 3: dLenD = (dWidth - 2 * dThickness) * 3 / 4; break;
                        }
                    }
                    // Gaps from configuration are subtracted: two for option 1, one for every
                    // other option except 4.
                    if (nStiffU == 1)
                    {
                        dValue = dValue - 2 * dfGap;
                    }
                    else if (nStiffU != 4)
                    {
                        dValue = dValue - dfGap;
                    }
                    if (nStiffD == 1)
                    {
                        dLenD = dLenD - 2 * dfGap;
                    }
                    else if (nStiffD != 4)
                    {
                        dLenD = dLenD - dfGap;
                    }
                }
            }

            // The length is the smaller of the two sides. Thickness and the full flag come from
            // the top side, unless the top length is the smaller, in which case they come from the
            // bottom side. The flag is true only for option 1 on the side chosen.
            dTraStiffLen = Math.Min(dValue, dLenD);
            dTraStiffThick = dThickU;

            if (nStiffU != 1)
            {
                bFullLength = false;
            }
            if (dValue < dLenD)
            {
                bFullLength = true;
                dTraStiffThick = dThickD;

                if (nStiffD != 1)
                {
                    bFullLength = false;
                }
            }
        }

        /// <summary>
        /// Derives the web doubler's height, length, thickness, count and top offset from the
        /// doubler options and both member profiles.
        /// </summary>
        private void getWebDblData(out double dDistToSecBeamTop, out double dHeight, out double dLength, out double dThick, out int nNoWebDbl)
        {
            // The top offset stays -1 unless a height option sets it.
            dDistToSecBeamTop = -1;
            dHeight = 0;
            dLength = 0;
            dThick = 0;
            nNoWebDbl = 1;

            IProfType pMainBeamProfile = ((IBeam)m_joint.InputObjects[0]).getProfType();
            double dMainBeamFilletRadius = pMainBeamProfile.getGeometricalData(eProfCommonData.PROFCOMMONDATA_M8);
            double dMainBeamHeight = pMainBeamProfile.getGeometricalData(eProfCommonData.PROFCOMMONDATA_H);
            double dMainBeamFlangeThick = pMainBeamProfile.getGeometricalData(eProfCommonData.PROFCOMMONDATA_Tf);
            // Clear web depth of the main member: PROFCOMMONDATA_H minus two PROFCOMMONDATA_Tf
            // minus two PROFCOMMONDATA_M8. Example: 300, 10 and 15 give 250.
            double dMainBeamWebHeight = dMainBeamHeight - 2 * dMainBeamFlangeThick - 2 * dMainBeamFilletRadius;
            double dfthf = ((IBeam)m_joint.InputObjects[1]).getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_Tf);
            double dWebDTopDist = (double)Utils.getJointParameter(m_joint, "ThicknessTop", dfthf);
            double dWebDBottomDist = (double)Utils.getJointParameter(m_joint, "ThicknessBottom", dfthf);
            int nWebDbl = (int)Utils.getJointParameter(m_joint, "WebDoubler", 0);
            int nWDLengthType = (int)Utils.getJointParameter(m_joint, "WDLength", 0);
            double dWDOffsetU = (double)Utils.getJointParameter(m_joint, "WDLengthOffset1", 0d);
            double dWDOffsetD = (double)Utils.getJointParameter(m_joint, "WDLengthOffset2", 0d);
            double dWDLengthValue = (double)Utils.getJointParameter(m_joint, "WDLengthValue", dMainBeamWebHeight);
            // The default height is the secondary depth less the top and bottom thickness
            // parameters: 300 - 10 - 10 = 280.
            double dDefaultHeight = m_dSecBeamHeight - dWebDBottomDist - dWebDTopDist;
            int nWDHeightType = (int)Utils.getJointParameter(m_joint, "WDHeight", 0);
            double dWDHeiOffU = (double)Utils.getJointParameter(m_joint, "WDHeightOffset1", 0d);
            double dWDHeiOffD = (double)Utils.getJointParameter(m_joint, "WDHeightOffset2", 0d);
            double dWDHeightValue = (double)Utils.getJointParameter(m_joint, "WDHeightValue", dDefaultHeight);
            double dThickW1 = (double)Utils.getJointParameter(m_joint, "WDThickness1", 8d);
            double dThickW2 = (double)Utils.getJointParameter(m_joint, "WDThickness2", 8d);

            //Get WD Height Data
            if (nWDHeightType == 0)
            {
                dHeight = dDefaultHeight;
            }
            else if (nWDHeightType == 1)
            {
                // Option 1 subtracts both offsets. A negative top offset larger than the top
                // thickness sets the top offset to the excess.
                dHeight = dDefaultHeight - dWDHeiOffU - dWDHeiOffD;
                if (dWDHeiOffU < 0 && Math.Abs(dWDHeiOffU) > dWebDTopDist)
                {
                    dDistToSecBeamTop = Math.Abs(dWDHeiOffU) - dWebDTopDist;
                }
            }
            else
            {
                // Other options take the given height and center it on the secondary depth: (320 -
                // 300) / 2 = 10.
                dHeight = dWDHeightValue;
                dDistToSecBeamTop = (dWDHeightValue - m_dSecBeamHeight) / 2;
            }

            //Get WD Horizontal dimension
            if (nWDLengthType == 0)
            {
                // Length: option 0 uses the full clear web, option 1 subtracts both offsets, and
                // other options use the given value.
                dLength = dMainBeamWebHeight;
            }
            else if (nWDLengthType == 1)
            {
                dLength = dMainBeamWebHeight - dWDOffsetU - dWDOffsetD;
            }
            else
            {
                dLength = dWDLengthValue;
            }
            // WebDoubler 1 and 2 each select one thickness. Value 3 takes the smaller one and
            // counts two doublers. Other values leave the thickness at 0.
            if (nWebDbl == 1)
            {
                dThick = dThickW1;
            }
            else if (nWebDbl == 2)
            {
                dThick = dThickW2;
            }
            else if (nWebDbl == 3)
            {
                dThick = Math.Min(dThickW1, dThickW2);
                nNoWebDbl = 2;
            }
        }

        /// <summary>
        /// Computes the sloped stiffener angle in the plate plane. It returns 0 when fewer than two
        /// section points of the secondary member are found.
        /// </summary>
        private void getSlopedStiffData(out double dAngle)
        {
            dAngle = 0;

            IBeam pMainBeam = (IBeam)m_joint.InputObjects[0];
            IBeam pSecBeam = (IBeam)m_joint.InputObjects[1];

            ICS3d csMain = null;
            ICS3d csSec = null;
            eBeamEnd eEndBeam = default(eBeamEnd);
            eBeamEnd eEndMainBeam = default(eBeamEnd);
            IVector3d vNormMain;
            // The secondary axis direction is reversed when its cut end is end 1.
            vNormMain = pSecBeam.PhysicalCSMid.XAxis;
            pSecBeam.getCutOuterCS(true, pMainBeam, ref csMain, ref csSec, ref eEndBeam, ref eEndMainBeam, true);
            if (eEndBeam == eBeamEnd.eEnd1)
            {
                vNormMain.Multiply(-1);
            }
            IVector3d vPlTopDir;
            IVector3d vPlNorm;
            IVector3d vPlSide;
            getPlateDirections(pMainBeam, pSecBeam, out vPlTopDir, out vPlNorm, out vPlSide);

            IPlane pPlate = (IPlane)new DSCGEOMCOMLib.planeClass();
            pPlate.CreateFromPointAndNormal(csMain.Origin, csMain.ZAxis);

            IPoint3dArray collPts = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass();
            // Top and bottom points of the secondary member along its local Z. If the body cannot
            // be intersected, points at half its PROFCOMMONDATA_H either way are used.
            try
            {
                ILine3d pLine = (ILine3d)new DSCGEOMCOMLib.Line3dClass();
                pLine.CreateFromVectorAndPoint(pSecBeam.PhysicalCSMid.Origin, pSecBeam.PhysicalCSMid.ZAxis);
                IAstModeler pSecondBeamModeler = pSecBeam.getAstModeler(eBodyContext.eLocalBody);

                collPts = pSecondBeamModeler.intersectWithLine(pLine);
            }
            catch (System.Exception)// If xyz analysis not possible
            {
                collPts = (IPoint3dArray)new DSCGEOMCOMLib.Point3dArrayClass(); // make sure old value are deleted
                double dfWidth = pSecBeam.getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_H);
                IPoint3d pt1 = pSecBeam.PhysicalCSMid.Origin;
                IVector3d vVec = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
                vVec = pSecBeam.PhysicalCSMid.ZAxis;
                vVec.Normalize();
                vVec.Multiply(dfWidth / 2);
                pt1.Add(vVec);
                collPts.Add(pt1);

                pt1 = pSecBeam.PhysicalCSMid.Origin;
                vVec.Normalize();
                vVec.Multiply(-dfWidth / 2);
                pt1.Add(vVec);
                collPts.Add(pt1);
            }

            if ((int)collPts.Count > 1)
            {
                Utils.SortPoints(ref collPts, vPlTopDir);

                IPoint3d pt0 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                IPoint3d pt1 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                // The extreme points are projected onto the plate plane along the secondary X
                // axis, then moved half the bottom and top thickness against plate up.
                pt1.setFrom(collPts[0]);
                pt0.setFrom(collPts[(int)collPts.Count - 1]);
                pt0.Project(pPlate, pSecBeam.PhysicalCSMid.XAxis);
                pt1.Project(pPlate, pSecBeam.PhysicalCSMid.XAxis);

                double dThickU = pSecBeam.getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_Tf);
                double dThickU1 = (double)Utils.getJointParameter(m_joint, "ThicknessTop", dThickU);
                double dThickD1 = (double)Utils.getJointParameter(m_joint, "ThicknessBottom", dThickU);

                // The stiffener length across the main member is its depth between flanges divided
                // by the sine of the angle between plate up and the secondary axis. A near-zero
                // sine counts as 1.
                double dSinAlpha = Math.Sin(vPlTopDir.GetAngle(vNormMain));
                if (Math.Abs(dSinAlpha) < 0.000001)
                {
                    dSinAlpha = 1;
                }

                vPlTopDir.Normalize();
                vPlTopDir.Multiply(-dThickD1 / 2);
                pt1.Add(vPlTopDir);
                vPlTopDir.Normalize();
                vPlTopDir.Multiply(-dThickU1 / 2);
                pt0.Add(vPlTopDir);

                IPoint3d pt3 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                IPoint3d pt2 = (IPoint3d)new DSCGEOMCOMLib.Point3dClass();
                pt3.setFrom(pt0);
                pt2.setFrom(pt1);

                double dHeight = pMainBeam.getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_H);
                double dFlangeThickness = pMainBeam.getProfType().getGeometricalData(eProfCommonData.PROFCOMMONDATA_Tf);
                double dLenFull = (dHeight - 2 * dFlangeThickness) * (1 / dSinAlpha);

                vNormMain.Normalize();
                vNormMain.Multiply(dLenFull);
                pt3.Add(vNormMain);
                pt2.Add(vNormMain);

                // The angle lies between the stiffener's end edge and either the edge on the other
                // side (ADD_SAME_PLACE) or the diagonal. Results above π/2 are folded back.
                IVector3d vVec2 = pt0.Subtract(pt3);
                IVector3d vVec3 = (IVector3d)new DSCGEOMCOMLib.Vector3dClass();
                int nStiffSlopOptions = (int)Utils.getJointParameter(m_joint, "StiffenerSloped", (int)eAddElimStiffeners.ADD_TRANS_STIFF);
                if (nStiffSlopOptions == (int)eAddElimStiffeners.ADD_SAME_PLACE)
                {
                    vVec3 = pt3.Subtract(pt2);
                }
                else
                {
                    vVec3 = pt0.Subtract(pt2);
                }
                dAngle = vVec3.GetAngle(vVec2);

                if (dAngle > Math.PI / 2)
                {
                    dAngle = Math.PI - dAngle;
                }
            }
        }

        /// <summary>
        /// Saves the joint picture from the resource library next to the report output and adds it
        /// to the report by file name. Callers catch any exception, so a failure here only leaves
        /// out the picture.
        /// </summary>
        private void AddJointPicture(JointDesignReport Report)
        {
            //Load the resource dll.
            IntPtr hLib = LoadLibraryEx("AstJointsAS51Bitmaps.dll", IntPtr.Zero, LOAD_LIBRARY_AS_DATAFILE);
            // The bitmap resource named MOMENTENDPLATE is read from the library handle.
            System.Drawing.Bitmap bitmap = System.Drawing.Bitmap.FromResource(hLib, "MOMENTENDPLATE");

            string sReportPictureName = m_joint.GetModuleOutputFileName(this);
            // The picture is saved under the module output name, as jpg for RTF reports and as bmp
            // for HTML.
            if (m_DetailedReportFormat == eDetailedReportFormat.RTF)
            {
                sReportPictureName += ".jpg";
                bitmap.Save(sReportPictureName, System.Drawing.Imaging.ImageFormat.Jpeg);
            }
            else
            {

                sReportPictureName += ".bmp";
                bitmap.Save(sReportPictureName, System.Drawing.Imaging.ImageFormat.Bmp);
            }

            string sReportPictureNameToInsert = "";
            // Only the file name after the last backslash is inserted, so the report refers to the
            // picture by name rather than by full path.
            string[] array = sReportPictureName.Split('\\');
            if (array.Length - 1 > -1)
            {
                sReportPictureNameToInsert = array[array.Length - 1];
            }

            if (sReportPictureNameToInsert != null)
            {
                Report.AddPicture(sReportPictureNameToInsert);
            }
            // Releases the library handle after the picture has been added.
            FreeLibrary(hLib);
        }
        #endregion
    }
}
